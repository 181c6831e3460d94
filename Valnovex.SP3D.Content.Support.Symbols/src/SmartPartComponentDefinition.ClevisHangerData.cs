using System;
using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Content.Support.Symbols;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {

        #region Obdazo's ClevisHanger Input Handlers

        /// <summary>
        /// Registers the clevis hanger parameters as optional doubles defaulting to 0.0 in
        /// additionalInputs, and gives back through endIndex the index of the last one added.
        /// </summary>
        public void AddClevisHangerInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // The first input takes startIndex itself, and each later line increments
                // startIndex inside the argument before the constructor runs, so indices run
                // consecutively. For example, a start of 10 puts Angle1 at 10, ClevisTopShp at 11
                // and Diameter2 at 36.
                additionalInputs.Add(new InputDouble(startIndex, "Angle1", "Angle1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "ClevisTopShp", "ClevisTopShp", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "ClevisBotShp", "ClevisBotShp", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "RodTakeOut", "RodTakeOut", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height1", "Height1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Diameter1", "Diameter1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Width1", "Width1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness1", "Thickness1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Width2", "Width2", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness2", "Thickness2", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin1Diameter", "Pin1Diameter", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin1Length", "Pin1Length", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height2", "Height2", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height3", "Height3", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height4", "Height4", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Length1", "Length1", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Length2", "Length2", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Length3", "Length3", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height5", "Height5", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height6", "Height6", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height7", "Height7", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness3", "Thickness3", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Height8", "Height8", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness4", "Thickness4", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin2Diameter", "Pin2Diameter", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin2Length", "Pin2Length", 0.0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Diameter2", "Diameter2", 0.0, false));
            }
            catch
            {
                // An earlier message is kept, so only the first error raised during setup is
                // reported.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(244, "Error in adding ClevisHanger inputs"));
            }
            // Assigned after the try/catch so the out parameter is set even on failure, reflecting
            // how far the increments got. With a start of 10 this yields 36, the last used index,
            // so the next free index is endIndex + 1.
            endIndex = startIndex;
        }

        /// <summary>
        /// Declares the eight graphic outputs by name, and the same string is used for each
        /// output's name and description.
        /// </summary>
        public void AddClevisHangerOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("ClevisHangerTopShp", "ClevisHangerTopShp"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerBOLT", "ClevisHangerBOLT"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerBotShp", "ClevisHangerBotShp"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerWRAP", "ClevisHangerWRAP"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerLINER", "ClevisHangerLINER"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerSPACER", "ClevisHangerSPACER"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerR_ROLL", "ClevisHangerR_ROLL"));
                additionalOutputs.Add(new OutputDefinition("ClevisHangerL_ROLL", "ClevisHangerL_ROLL"));
            }
            catch
            {
                // Unlike the input handler, this replaces any message already set.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(245, "Error in adding ClevisHanger outputs"));
            }
        }

        /// <summary>
        /// Holds the values read by LoadClevisHangerData, with fields in the same order as the
        /// inputs registered above. The two shape selectors are stored as int although they are
        /// registered and read as doubles.
        /// </summary>
        public struct ClevisHangerInputs
        {
            public double Angle1;
            public int ClevisTopShp;
            public int ClevisBotShp;
            public double RodTakeOut;
            public double Height1;
            public double Diameter1;
            public double Width1;
            public double Thickness1;
            public double Width2;
            public double Thickness2;
            public double Pin1Diameter;
            public double Pin1Length;
            public double Height2;
            public double Height3;
            public double Height4;
            public double Length1;
            public double Length2;
            public double Length3;
            public double Height5;
            public double Height6;
            public double Height7;
            public double Thickness3;
            public double Height8;
            public double Thickness4;
            public double Pin2Diameter;
            public double Pin2Length;
            public double Diameter2;
        }

        /// <summary>
        /// Reads the clevis hanger inputs by position starting at startIndex, which must be the
        /// start passed to AddClevisHangerInputs, or every field shifts onto the wrong parameter.
        /// </summary>
        public ClevisHangerInputs LoadClevisHangerData(int startIndex)
        {
            // A new struct starts with every field at zero, so fields not reached after an early
            // return or exception read as 0.
            ClevisHangerInputs retVal = new ClevisHangerInputs();
            try
            {
                retVal.Angle1 = GetDoubleInputValue(startIndex);
                // Convert.ToInt32 on a double rounds to the nearest integer, with halves going to
                // the even value, so 2.5 gives 2 and 3.5 gives 4. A value outside the int range
                // throws OverflowException, which the catch below handles.
                retVal.ClevisTopShp = Convert.ToInt32(GetDoubleInputValue(startIndex = startIndex + 1));
                retVal.ClevisBotShp = Convert.ToInt32(GetDoubleInputValue(startIndex = startIndex + 1));
                retVal.RodTakeOut = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height1 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Diameter1 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Width1 = GetDoubleInputValue(startIndex = startIndex + 1);
                // Width1 is checked before the remaining values are read. A zero width sets an
                // error that replaces any earlier message and returns at once, leaving Thickness1
                // through Diameter2 at zero while Angle1 through Width1 keep their read values.
                if (retVal.Width1 == 0)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(104, "Width1 value should not be zero"));
                    return retVal;
                }
                retVal.Thickness1 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Width2 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Thickness2 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Pin1Diameter = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Pin1Length = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height2 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height3 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height4 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Length1 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Length2 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Length3 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height5 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height6 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height7 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Thickness3 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Height8 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Thickness4 = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Pin2Diameter = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Pin2Length = GetDoubleInputValue(startIndex = startIndex + 1);
                retVal.Diameter2 = GetDoubleInputValue(startIndex = startIndex + 1);
            }
            catch
            {
                // Only the first error is kept, so a message set earlier by another handler
                // survives a failed read here.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(76, "Error in LoadClevisHangerData"));
            }
            return retVal;
        }

        #endregion
    }
}
