using System.Collections.Generic;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using StructEssentials = Valnovex.SP3D.Structure.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Represents SmartPartComponent class
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
       
        /// <summary>
        /// Reads 13 consecutive inputs: two shape strings, eight doubles, the repad shape string,
        /// then minimum and maximum length. For example, startIndex 5 reads indices 5 through 17
        /// and returns endIndex 17.
        /// </summary>
        public DummyLegInputs LoadDummyLegData(int startIndex, out int endIndex)
        {
            DummyLegInputs dummyLegData = new DummyLegInputs();
            try
            {
                // Each later read pre-increments startIndex, so startIndex always holds the index
                // of the input just read or being read.
                dummyLegData.botShape = GetStringInputValue(startIndex);
                dummyLegData.topShape = GetStringInputValue(++startIndex);
                dummyLegData.length   = GetDoubleInputValue(++startIndex);
                dummyLegData.stanGap = GetDoubleInputValue(++startIndex);
                dummyLegData.diameter1 = GetDoubleInputValue(++startIndex);
                dummyLegData.offset1 = GetDoubleInputValue(++startIndex);
                dummyLegData.offset2 = GetDoubleInputValue(++startIndex);
                dummyLegData.elbowRadius = GetDoubleInputValue(++startIndex);
                dummyLegData.faceToCenter = GetDoubleInputValue(++startIndex);
                dummyLegData.isStanchion = GetDoubleInputValue(++startIndex);
                // A failed repad read becomes an empty string without stopping the load, and the
                // index has already advanced, so minLen and maxLen are still read from the next
                // two slots.
                try
                {
                    dummyLegData.repadShape = GetStringInputValue(++startIndex);
                }
                catch
                {
                    dummyLegData.repadShape = "";
                }
                dummyLegData.minLen = GetDoubleInputValue(++startIndex);
                dummyLegData.maxLen = GetDoubleInputValue(++startIndex);
            }
            catch
            {
                // Any earlier message is kept, so the first error recorded is the one reported.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(342, "Error in LoadDummyLegData"));
                }
            }

            // After a failure this is the index whose read threw, and the fields from there on
            // keep their defaults.
            endIndex = startIndex;
            return dummyLegData;
        }

        /// <summary>
        /// Registers twelve double inputs at startIndex through startIndex + 11, with defaults of 3
        /// for StretchShape, 2 for RodEnd1Type and 0 for the rest. It then appends the inputs for
        /// six nuts.
        /// </summary>
        public void AddStrutAInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Length", "Length", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "StretchShape", "StretchShape", 3, false));
                additionalInputs.Add(new InputDouble(++startIndex, "RodEnd1Type", "RodEnd1Type", 2, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1", 0, false));

                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle1", "Angle1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Loc1X", "Loc1X", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Loc1Y", "Loc1Y", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Loc1Z", "Loc1Z", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Direction1", "Direction1", 0, false));

                // Passes the index of Direction1, the last slot added here, and a count of six,
                // which matches the six LoadNutData calls in LoadStrutAData.
                AddNutInputs(startIndex, 6, out endIndex, additionalInputs);
            }
            catch
            {
                // Unlike LoadDummyLegData, this replaces any existing message.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(100, "Error in adding StrutA inputs."));
                endIndex = startIndex;
            }

        }

        /// <summary>
        /// Adds eight outputs: the two strut ends, then StrutShape1 through StrutShape6.
        /// </summary>
        public void AddStrutAOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("StrutEnd1", "StrutEnd1"));
                additionalOutputs.Add(new OutputDefinition("StrutEnd2", "StrutEnd2"));
                for (int i = 1; i <= 6; i++)
                    additionalOutputs.Add(new OutputDefinition("StrutShape" + i, "StrutShape" + i));

            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(101, "Error in adding StrutA outputs."));
            }

        }

        /// <summary>
        /// Reads inputs in the order AddStrutAInputs registers them. For startIndex 10, length is
        /// at 10, rodEndType at 12, diameter1 at 15 and direction1 at 21, and the first nut block
        /// starts at 22.
        /// </summary>
        public StrutAInputs LoadStrutAData(int startIndex, out int endIndex)
        {
            StrutAInputs strutAData = new StrutAInputs();

            try
            {
                strutAData.length = GetDoubleInputValue(startIndex);
                // The double input is truncated toward zero, so 3.7 becomes 3.
                strutAData.stretchShape = (int)GetDoubleInputValue(++startIndex);
                strutAData.rodEndType = (int)GetDoubleInputValue(++startIndex);
                // An invalid code stops the load with endIndex at the rodEndType slot. Every field
                // after it keeps its default value.
                if (strutAData.rodEndType < 1 || strutAData.rodEndType > 5)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(3, "RodEndType code list value should be between 1 and 5"));
                    endIndex = startIndex;
                    return strutAData;
                }
                strutAData.thickness1 = GetDoubleInputValue(++startIndex);
                strutAData.length1    = GetDoubleInputValue(++startIndex);
                strutAData.diameter1 = GetDoubleInputValue(++startIndex);

                // After the range check, this applies to every rod end type except 1. Type 1 skips
                // the thickness and diameter checks.
                if(strutAData.rodEndType==2 || strutAData.rodEndType==3 || strutAData.rodEndType==4 || strutAData.rodEndType==5)
                {
                    if (strutAData.thickness1 == 0)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(103, "Thickness1 value should not be equal to zero"));
                        // The early return reports the diameter1 slot as endIndex, even though the
                        // remaining slots have not been read.
                        endIndex = startIndex;
                        return strutAData;
                    }
                    if (strutAData.diameter1 <= 0)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(375, "Diameter1 value should be greater than zero"));
                        endIndex = startIndex;
                        return strutAData;
                    }
                }

                strutAData.gap1 = GetDoubleInputValue(++startIndex);
                strutAData.angle1 = GetDoubleInputValue(++startIndex);
                strutAData.loc1X = GetDoubleInputValue(++startIndex);
                strutAData.loc1Y = GetDoubleInputValue(++startIndex);
                strutAData.loc1Z = GetDoubleInputValue(++startIndex);
                strutAData.direction1 = GetDoubleInputValue(++startIndex);
                // Each nut block starts one past the previous block's endIndex, which is the last
                // index that block consumed.
                strutAData.shape1 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                strutAData.shape2 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                strutAData.shape3 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                strutAData.shape4 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                strutAData.shape5 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                strutAData.shape6 = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(387, "Error in loading StrutA data"));
            }

            // On success this equals the sixth nut block's endIndex. After an exception it is the
            // index reached when the read failed.
            endIndex = startIndex;
            return strutAData;
        }
    }
}
