using System.Collections.Generic;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Add PipeClamp specific inputs
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <param name="additionalInputs"></param>
        public void AddPipeClampInputs(int startIndex, out int endIndex, List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
        {
            // If any Add throws, the list keeps the inputs added before the failure, and the
            // method still goes on to compute endIndex and add the bolt rows after the catch.
            try 
            {
                //Pipe OD
                additionalInputs.Add(new InputDouble(startIndex, "Diameter1", "Diameter1", 0, false));
                //Pipe Thickness
                additionalInputs.Add(new InputDouble(startIndex+1, "Thickness1", "Thickness1", 0, false));
                // Like the other inputs, these pipe clamp inputs default to 0 and pass false as
                // the last argument.
                additionalInputs.Add(new InputDouble(startIndex+2, "Width1", "Width1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+3, "Width2", "Width2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+4, "Height1", "Height1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+5, "Height2", "Height2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+6, "Gap1", "Gap1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+7, "Gap2", "Gap2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex+8, "Angle1", "Angle1", 0, false));
                //pin1 Diameter
                additionalInputs.Add(new InputDouble(startIndex+9, "Pin1Diameter", "Pin1Diameter", 0, false));
                // pin1 Length
                additionalInputs.Add(new InputDouble(startIndex+10, "Pin1Length", "Pin1Length", 0, false));
                // Clamp Cfg
                additionalInputs.Add(new InputDouble(startIndex+11, "ClampCfg", "ClampCfg", 0, false));
                // Angle3
                additionalInputs.Add(new InputDouble(startIndex + 12, "Angle3", "Angle3", 0, false));
                //width3
                additionalInputs.Add(new InputDouble(startIndex + 13, "Width3", "Width3", 0, false));
                //height3
                additionalInputs.Add(new InputDouble(startIndex + 14, "Height3", "Height3", 0, false));
                //length
                additionalInputs.Add(new InputDouble(startIndex + 15, "Length", "Length", 0, false));
                //Dim1
                additionalInputs.Add(new InputDouble(startIndex + 16, "Dim1", "Dim1", 0, false));
                //Dim2
                additionalInputs.Add(new InputDouble(startIndex + 17, "Dim2", "Dim2", 0, false));
                //thickness2
                additionalInputs.Add(new InputDouble(startIndex + 18, "Thickness2", "Thickness2", 0, false));
                //Diameter4
                additionalInputs.Add(new InputDouble(startIndex + 19, "Diameter4", "Diameter4", 0, false));
                //Width4
                additionalInputs.Add(new InputDouble(startIndex + 20, "Width4", "Width4", 0, false));
                //ShapeType
                additionalInputs.Add(new InputDouble(startIndex + 21, "ShapeType", "ShapeType", 0, false));
                //Thickness3
                additionalInputs.Add(new InputDouble(startIndex + 22, "Thickness3", "Thickness3", 0, false));
                //Width5
                additionalInputs.Add(new InputDouble(startIndex + 23, "Width5", "Width5", 0, false));
                //Width6
                additionalInputs.Add(new InputDouble(startIndex + 24, "Width6", "Width6", 0, false));
                //Angle2
                additionalInputs.Add(new InputDouble(startIndex + 25, "Angle2", "Angle2", 0, false));
            }
            catch
            {
                // Only the first error is kept: a message that is already set is not replaced.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION_ERROR, SmartPartLocalizer.GetString(133, "Error in adding PipeClamp inputs"));
                }
            }
            // This is set after the try/catch, so the bolt rows always start 26 past startIndex,
            // even when adding failed part way. For example, with startIndex 5, the pipe clamp
            // values take indices 5 to 30 and the first bolt row starts at 31.
            endIndex = startIndex + 26;
            // Rows are numbered 1 to 6, matching BoltRow1 to BoltRow6 in LoadPipeClampData.
            for(int i = 1; i <= 6; i++)
            {
                // endIndex is passed by value as the row's start index and written back as an out
                // argument, so each row begins where the previous one ended.
                AddBoltRowInputs(endIndex, out endIndex, additionalInputs, i);
            }
        }

        /// <summary>
        /// Add PipeClamp specific outputs
        /// </summary>
        /// <param name="aspectName"></param>
        /// <param name="additionalOutputs"></param>
        /// <param name="output"></param>
        public void AddPipeClampOutputs(string aspectName, List<OutputDefinition> additionalOutputs, string output)
        {
            // Every output name starts with the caller's output prefix, so the same set can be
            // added under different prefixes.
            try
            {
                //sides of brackets
                additionalOutputs.Add(new OutputDefinition(output + "side1", output + "side1"));
                // These two sides are the only outputs before the bolt grid.
                additionalOutputs.Add(new OutputDefinition(output + "side2", output + "side2"));
                // The grid has six rows with columns 0 to 5, giving 36 bolt outputs.
                for (int rowNumber = 1; rowNumber <= 6; rowNumber++)
                {
                    for (int colNumber = 0; colNumber <= 5; colNumber++)
                    {
                        // The name joins the row and column digits. For example, prefix "X" with
                        // row 2 and column 3 gives "Xbolt23", while all 36 share the second
                        // argument prefix + "bolt".
                        additionalOutputs.Add(new OutputDefinition(output + "bolt" + rowNumber + colNumber, output + "bolt"));
                    }
                }
                // The gusset, nut and liner outputs are added after all bolt outputs, so they are
                // lost if a bolt Add throws.
                additionalOutputs.Add(new OutputDefinition(output + "Gusset", output + "Gusset"));
                additionalOutputs.Add(new OutputDefinition(output + "Gusset1", output + "Gusset1"));
                additionalOutputs.Add(new OutputDefinition(output + "Gusset2", output + "Gusset2"));
                additionalOutputs.Add(new OutputDefinition(output + "Gusset3", output + "Gusset3"));
                additionalOutputs.Add(new OutputDefinition(output + "Nut", output + "Nut"));
                additionalOutputs.Add(new OutputDefinition(output + "Liner", output + "Liner"));
            }
            catch
            {
                // As with the inputs, an earlier message is left as it is.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION_ERROR, SmartPartLocalizer.GetString(134, "Error in adding PipeClamp outputs"));
                }
            }
        }

        /// <summary>
        /// Method to check PipeClamp input data
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        public PipeClampInputs LoadPipeClampData(int startIndex, out int endIndex)
        {
            // The object is created before the try so it can be returned on every path, possibly
            // with only some fields read.
            PipeClampInputs pipeClampInputs = new PipeClampInputs();
            // Early returns and exceptions leave endIndex at the start index; only a full read
            // moves it past the sixth bolt row.
            endIndex = startIndex;
            try
            {
                // The local startIndex moves forward by one after each read, following the order
                // in which AddPipeClampInputs registered the values.
                pipeClampInputs.Diameter1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Thickness1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Width1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // A Width1 of exactly zero stops the load. The fields after Width1 keep their
                // defaults and the bolt rows are not read.
                if (pipeClampInputs.Width1 == 0)
                {
                    // Unlike the catch handlers, this replaces any message that was already set.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION_ERROR, SmartPartLocalizer.GetString(104, "Width1 value should not be zero"));
                    // The caller gets the partly filled object, and endIndex is still the original
                    // start.
                    return pipeClampInputs;
                }
                pipeClampInputs.Width2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Height1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Height2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Gap1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Gap2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // Angle1 sits at offset 8 here, matching startIndex+8 in AddPipeClampInputs.
                pipeClampInputs.Angle1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Pin1Diameter = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // Pin1Diameter is checked more strictly than Width1: zero and negative values are
                // both rejected.
                if (pipeClampInputs.Pin1Diameter <= 0)
                {
                    // This also replaces any earlier message before returning early.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION_ERROR, SmartPartLocalizer.GetString(107, "Pin1Diameter value should not be 0 or negative"));
                    return pipeClampInputs;
                }
                pipeClampInputs.Pin1Length = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.ClampCfg = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Angle3 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Width3 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Height3 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Length = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Dim1 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Dim2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Thickness2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Diameter4 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Width4 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // ShapeType is read as a double like the others, because it was registered as an
                // InputDouble.
                pipeClampInputs.ShapeType = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Thickness3 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Width5 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                pipeClampInputs.Width6 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // Angle2 is the last value at offset 25; after this, startIndex is 26 past its
                // original value, where the bolt rows begin.
                pipeClampInputs.Angle2 = GetDoubleInputValue(startIndex);
                startIndex = startIndex + 1;
                // This receives each row's end index, which becomes the start of the next row.
                int boltRowEndIndex;
                // The six calls chain in row order 1 to 6, the same order AddBoltRowInputs used.
                pipeClampInputs.BoltRow1 = LoadBoltRowData(startIndex, out boltRowEndIndex);
                pipeClampInputs.BoltRow2 = LoadBoltRowData(boltRowEndIndex, out boltRowEndIndex);
                pipeClampInputs.BoltRow3 = LoadBoltRowData(boltRowEndIndex, out boltRowEndIndex);
                pipeClampInputs.BoltRow4 = LoadBoltRowData(boltRowEndIndex, out boltRowEndIndex);
                pipeClampInputs.BoltRow5 = LoadBoltRowData(boltRowEndIndex, out boltRowEndIndex);
                pipeClampInputs.BoltRow6 = LoadBoltRowData(boltRowEndIndex, out boltRowEndIndex);
                // endIndex reports where the sixth bolt row ended, so the caller can go on reading
                // further inputs from there.
                endIndex = boltRowEndIndex;
                // This is the only return that moves endIndex forward.
                return pipeClampInputs;
            }
            catch
            {
                // Errors are caught here, including any thrown by GetDoubleInputValue or
                // LoadBoltRowData, and a message is set only if none exists yet.
                if (ToDoListMessage == null)
                {
                    // Index 135 here, like 133 and 134 above, is paired with default text passed
                    // to SmartPartLocalizer.GetString.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION_ERROR, SmartPartLocalizer.GetString(135, "Error in LoadPipeClampData"));
                }
                // Any fields read before the exception keep their values, and endIndex stays at
                // the start index.
                return pipeClampInputs;
            }
        }
    }
}
