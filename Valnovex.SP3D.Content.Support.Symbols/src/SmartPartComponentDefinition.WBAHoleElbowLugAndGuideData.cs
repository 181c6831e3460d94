namespace Valnovex.SP3D.Content.Support.Symbols
{
    using System.Collections.Generic;
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Support.Middle;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Common.Middle.Services;

    /// <summary>
    /// Represent the Symbol class.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds a WBA Hole input definition to the primary list of input definition. If the input definitions already exist in the list, that entry will be updated.
        /// </summary>
        /// <param name="startIndex">Start index for the InputDefinitions added</param>
        /// <param name="endIndex"> end index for the inputDefinitions added</param>
        /// <param name="additionalInputs">List of inputs, WBA Hole input definitions will be added to this list</param>
        public void AddWBAHoleInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Each input gets the next consecutive index: the first takes startIndex itself
                // and every later one pre-increments it, so the 21 inputs occupy startIndex
                // through startIndex + 20. LoadWBAHoleData reads them by these positions, so
                // inserting, removing or moving an entry here must be mirrored by its offsets
                // there.
                additionalInputs.Add(new InputDouble(startIndex, "WBAHoleConfig", "WBAHoleConfig", 1));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset2", "Offset2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length3", "Length3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness4", "Thickness4", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset3", "Offset3", 0));
                // SimpShapeType and ShapeType default to 1, like WBAHoleConfig; every other
                // WBAHole input defaults to 0.
                additionalInputs.Add(new InputDouble(++startIndex, "SimpShapeType", "SimpShapeType", 1));
                additionalInputs.Add(new InputDouble(++startIndex, "Width5", "Width5", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness5", "Thickness5", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "ShapeType", "ShapeType", 1));
                // The extra increment makes endIndex one past the last index used, unlike the
                // ElbowLug and Guide adders, which report the last index itself. For example,
                // startIndex 10 fills indexes 10 to 30 and returns endIndex 31, so the next block
                // can start directly at endIndex.
                startIndex++;
                endIndex = startIndex;
            }
            catch
            {
                // A failure, such as a null list making the first Add throw, is recorded instead
                // of rethrown. endIndex then holds the index reached when the exception occurred,
                // so a failure on the first Add returns the incoming startIndex unchanged.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(84, "Error in adding WBAHole inputs"));
                endIndex = startIndex;
            }
        }

        /// <summary>
        /// Add new WBA Hole outputs
        /// </summary>
        /// <param name="aspectName">Aspect Name</param>
        /// <param name="additionalOutputs">Reference of list of outputs.</param>
        public void AddWBAHoleOutputs(string aspectName, List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Eight outputs are appended in a fixed order. Each first argument carries a
                // WBAHole prefix and the second is the bare name, whereas the ElbowLug and Guide
                // outputs pass the same string twice.
                additionalOutputs.Add(new OutputDefinition("WBAHoleTOP", "TOP"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleTOP2", "TOP2"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleSIDE1", "SIDE1"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleSIDE2", "SIDE2"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleBOTTOM", "BOTTOM"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleEXTRARODCONN", "EXTRARODCONN"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleTOPCONCRETE", "TOPCONCRETE"));
                additionalOutputs.Add(new OutputDefinition("WBAHoleSTRAP", "STRAP"));
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(85, "Error in adding WBAHole outputs"));
            }
        }

        /// <summary>
        /// Loads the WBA Hole data from the inputs.
        /// </summary>
        /// <param name="startIndex">start index of inputs</param>
        /// <returns>WBA Hole data will be filled with all the inputs, to be used for calculation</returns>
        public WBAHoleInputs LoadWBAHoleData(int startIndex)
        {
            // The result is created before the try so that every exit path, including the catch,
            // can return it. On an early return, fields not yet read keep whatever the new object
            // holds.
            WBAHoleInputs inputs = new WBAHoleInputs();
            try
            {
                // The double is cast to int, which truncates toward zero. For example, 1.9 becomes
                // 1 and passes, 2.7 becomes 2 and passes, and 0.5 becomes 0 and is rejected below.
                inputs.WBAHoleConfig = (int)this.GetDoubleInputValue(startIndex);
                if (inputs.WBAHoleConfig < 1 || inputs.WBAHoleConfig > 2)
                {
                    // An out-of-range config stops loading before any other field is read, so the
                    // caller receives an object in which only WBAHoleConfig has been set.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(42, "WBAHoleConfig code list value should be 1 and 2"));
                    return inputs;
                }

                // Offsets +1 to +20 follow the order in AddWBAHoleInputs exactly. Values are
                // matched by position, not by name, so a mismatch puts a value into the wrong
                // field without any error.
                inputs.Offset1 = this.GetDoubleInputValue(startIndex + 1);
                inputs.Gap1 = this.GetDoubleInputValue(startIndex + 2);
                inputs.Thickness1 = this.GetDoubleInputValue(startIndex + 3);
                inputs.Height1 = this.GetDoubleInputValue(startIndex + 4);
                inputs.Width1 = this.GetDoubleInputValue(startIndex + 5);
                inputs.Offset2 = this.GetDoubleInputValue(startIndex + 6);
                inputs.Width2 = this.GetDoubleInputValue(startIndex + 7);
                inputs.Length1 = this.GetDoubleInputValue(startIndex + 8);
                inputs.Thickness2 = this.GetDoubleInputValue(startIndex + 9);
                inputs.Width3 = this.GetDoubleInputValue(startIndex + 10);
                inputs.Length2 = this.GetDoubleInputValue(startIndex + 11);
                inputs.Thickness3 = this.GetDoubleInputValue(startIndex + 12);
                inputs.Width4 = this.GetDoubleInputValue(startIndex + 13);
                inputs.Length3 = this.GetDoubleInputValue(startIndex + 14);
                inputs.Thickness4 = this.GetDoubleInputValue(startIndex + 15);
                if (inputs.Thickness4 < 0)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(44, "Thickness4 value should not be less than zero"));
                inputs.Offset3 = this.GetDoubleInputValue(startIndex + 16);
                // SimpShapeType is truncated to int like the config, but it is not range-checked
                // here.
                inputs.SimpShapeType = (int)this.GetDoubleInputValue(startIndex + 17);

                inputs.Width5 = this.GetDoubleInputValue(startIndex + 18);
                inputs.Thickness5 = this.GetDoubleInputValue(startIndex + 19);
                inputs.ShapeType = (int)this.GetDoubleInputValue(startIndex + 20);
                // A ShapeType of -1 is mapped to 0 before the range check, so -1 is accepted while
                // -2 is rejected. A value such as -0.5 truncates to 0 and also passes, and 3.9
                // truncates to 3 and passes.
                if (inputs.ShapeType == -1) inputs.ShapeType = 0;
                if (inputs.ShapeType < 0 || inputs.ShapeType > 3)
                {
                    // This branch and the normal path return the same fully read object, so a
                    // rejected ShapeType can be told apart only by the message.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(14, "ShapeType code list value should be between 0 and 3"));
                    return inputs;
                }

                return inputs;
            }
            catch
            {
                // A failure, for example inside GetDoubleInputValue, overwrites any earlier
                // message. The object is returned with the fields read so far.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(32, "Error in loading WBAHole Data"));
                return inputs;
            }
        }

        /// <summary>
        /// Adds a ElbowLug input definition to the primary list of input definition. If the input definitions already exist in the list, that entry will be updated.
        /// </summary>
        /// <param name="startIndex">Start index for the InputDefinitions added</param>
        /// <param name="endIndex"> end index for the inputDefinitions added</param>
        /// <param name="additionalInputs">List of inputs, ElbowLug input definitions will be added to this list</param>
        public void AddElbowLugInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // The 20 ElbowLug inputs take indexes startIndex through startIndex + 19, in the
                // order LoadElbowLugData reads them. TopShape defaults to 1 and every other input
                // defaults to 0.
                additionalInputs.Add(new InputDouble(startIndex, "ElbowRadius", "ElbowRadius", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "FaceToCenter", "FaceToCenter", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "TopShape", "TopShape", 1));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle1", "Angle1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "RodTakeOut", "RodTakeOut", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle2", "Angle2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle3", "Angle3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle4", "Angle4", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "StiffenerOffset", "StiffenerOffset", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "StiffenerHeight", "StiffenerHeight", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "StiffenerLength", "StiffenerLength", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "ChamfLength", "ChamfLength", 0));
                // This input is named RadiusActual, but the loader stores offset +17 in
                // ActualRadius. The two are linked by position, not by name.
                additionalInputs.Add(new InputDouble(++startIndex, "RadiusActual", "RadiusActual", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Diameter", "Pin1Diameter", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length", 0));
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(258, "Error in adding ElbowLug inputs"));
                }
            }

            // endIndex is assigned after the try/catch, so both paths set the out parameter. It is
            // the last index used, not one past it: startIndex 50 yields inputs 50 to 69 and
            // endIndex 69. After a failure, it is the index reached when the exception occurred.
            endIndex = startIndex;
        }

        /// <summary>
        /// Add new ElbowLug outputs
        /// </summary>
        /// <param name="additionalOutputs">Reference of list of outputs.</param>
        public void AddElbowLugOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Four outputs are appended, each using the same string for both constructor
                // arguments.
                additionalOutputs.Add(new OutputDefinition("ElbowLugShape1","ElbowLugShape1"));
                additionalOutputs.Add(new OutputDefinition("ElbowLugShape2", "ElbowLugShape2"));
                additionalOutputs.Add(new OutputDefinition("ElbowLugStiffener", "ElbowLugStiffener"));
                additionalOutputs.Add(new OutputDefinition("ElbowLugPin", "ElbowLugPin"));
            }
            catch
            {
                // As in AddElbowLugInputs, an existing message takes precedence over this one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(259, "Error in adding ElbowLug outputs"));
                }
            }
        }

        /// <summary>
        /// Loads the ElbowLug data from the inputs.
        /// </summary>
        /// <param name="startIndex">start index of inputs</param>
        /// <returns>ElbowLug data will be filled with all the inputs, to be used for calculation</returns>
        public ElbowLugInputs LoadElbowLugData(int startIndex)
        {
            // As with the WBAHole loader, the object is returned from every path, and it is only
            // partly filled when a check stops loading.
            ElbowLugInputs inputs = new ElbowLugInputs();
            try
            {
                inputs.ElbowRadius = this.GetDoubleInputValue(startIndex);
                // Each check in this method rejects only negative values and returns at once,
                // leaving every later field unread. Zero passes every check, including the Gap1
                // check.
                if (inputs.ElbowRadius < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(372, "Elbow Radius should be Positive Value"));
                    return inputs;
                }
                inputs.FaceToCenter = this.GetDoubleInputValue(startIndex + 1);
                if (inputs.FaceToCenter < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(373, "FaceToCenter should be Positive Value"));
                    return inputs;
                }               
                // TopShape is truncated to int. Like the angles and widths that follow, it is not
                // validated here.
                inputs.TopShape = (int)this.GetDoubleInputValue(startIndex + 2);               
                inputs.Angle1 = this.GetDoubleInputValue(startIndex + 3);               
                inputs.RodTakeOut = this.GetDoubleInputValue(startIndex + 4);               
                inputs.Width1 = this.GetDoubleInputValue(startIndex + 5);               
                inputs.Width2 = this.GetDoubleInputValue(startIndex + 6);
                inputs.Thickness1 = this.GetDoubleInputValue(startIndex + 7);
                inputs.Angle2 = this.GetDoubleInputValue(startIndex + 8);
                inputs.Angle3 = this.GetDoubleInputValue(startIndex + 9);
                inputs.Angle4 = this.GetDoubleInputValue(startIndex + 10);
                inputs.Gap1 = this.GetDoubleInputValue(startIndex + 11);
                if (inputs.Gap1 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(34, "Gap1 value should not be less than or equal to zero"));
                    return inputs;
                }
                // StiffenerOffset is read without a check, while StiffenerHeight and
                // StiffenerLength must not be negative.
                inputs.StiffenerOffset = this.GetDoubleInputValue(startIndex + 12);
                inputs.StiffenerHeight = this.GetDoubleInputValue(startIndex + 13);
                if (inputs.StiffenerHeight < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(140, "Height value should not be less than zero"));
                    return inputs;
                }
                inputs.StiffenerLength = this.GetDoubleInputValue(startIndex + 14);
                if (inputs.StiffenerLength < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(143, "Length value should not be less than zero"));
                    return inputs;
                }
                inputs.Offset1 = this.GetDoubleInputValue(startIndex + 15);
                // ChamfLength and ActualRadius are taken as read, with no range check.
                inputs.ChamfLength = this.GetDoubleInputValue(startIndex + 16);                
                inputs.ActualRadius = this.GetDoubleInputValue(startIndex + 17);               
                inputs.Pin1Diameter = this.GetDoubleInputValue(startIndex + 18);
                // Pin1Diameter is the last value checked. If it is negative, Pin1Length at offset
                // +19 is never read.
                if (inputs.Pin1Diameter < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(142, "Pin1Diameter value should not be less than zero"));
                    return inputs;
                }
                inputs.Pin1Length = this.GetDoubleInputValue(startIndex + 19);
            }
            catch
            {
                // Only the first error is kept: an exception leaves any message set earlier and
                // otherwise records a generic load error. The object is still returned after the
                // catch.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(257, "Error in LoadElbowLugData"));
                }
            }
            return inputs;
        }

        /// <summary>
        /// Adds a Guide input definition to the primary list of input definition. If the input definitions already exist in the list, that entry will be updated.
        /// </summary>
        /// <param name="startIndex">Start index for the InputDefinitions added</param>
        /// <param name="endIndex"> end index for the inputDefinitions added</param>
        /// <param name="additionalInputs">List of inputs, Guide input definitions will be added to this list</param>
        public void AddGuideInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
         
                try
                {
                    // The Guide block mixes 25 double inputs with six string inputs that default
                    // to "No Value", 31 inputs in all, at indexes startIndex through startIndex +
                    // 30.
                    additionalInputs.Add(new InputDouble(startIndex, "Width1", "Width1", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0));
                    // The VerPl string trio sits at offsets +7 to +9, and the matching HorPl trio
                    // sits at +21 to +23.
                    additionalInputs.Add(new InputString(++startIndex, "VerPlSecStand", "VerPlSecStand", "No Value"));
                    additionalInputs.Add(new InputString(++startIndex, "VerPlSecSize", "VerPlSecSize", "No Value"));
                    additionalInputs.Add(new InputString(++startIndex, "VerPlSecType", "VerPlSecType", "No Value"));
                    additionalInputs.Add(new InputDouble(++startIndex, "Angle1", "Angle1", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Angle2", "Angle2", 0));
                    // Connection1 through Connection4, Mirrored1, Mirrored2 and SecConfig all
                    // default to 1.
                    additionalInputs.Add(new InputDouble(++startIndex, "Connection1", "Connection1", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Connection2", "Connection2", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Mirrored1", "Mirrored1", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Mirrored2", "Mirrored2", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "SecConfig", "SecConfig", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Length3", "Length3", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3", 0));
                    // Offset1 defaults to 1, while Offset2 at offset +28 defaults to 0.
                    additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 1));
                    additionalInputs.Add(new InputString(++startIndex, "HorPlSecStand", "HorPlSecStand", "No Value"));
                    additionalInputs.Add(new InputString(++startIndex, "HorPlSecSize", "HorPlSecSize", "No Value"));
                    additionalInputs.Add(new InputString(++startIndex, "HorPlSecType", "HorPlSecType", "No Value"));

                    additionalInputs.Add(new InputDouble(++startIndex, "Angle3", "Angle3", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Angle4", "Angle4", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Connection3", "Connection3", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Connection4", "Connection4", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Offset2", "Offset2", 0));

                    // SolidBaseVerPl and SolidVerHorPl, at offsets +29 and +30, are the last
                    // entries and both default to 1.
                    additionalInputs.Add(new InputDouble(++startIndex, "SolidBaseVerPl", "SolidBaseVerPl", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "SolidVerHorPl", "SolidVerHorPl", 1));
                    // endIndex is the last index used, so startIndex 0 gives endIndex 30. A
                    // following block must start at endIndex + 1 to avoid sharing index 30.
                    endIndex = startIndex;
                }
                catch
                {
                    // The failure replaces any existing message. endIndex receives the index
                    // reached when the exception occurred, so the caller still gets a value for
                    // the out parameter.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(155, "Error in adding Guide inputs"));
                    endIndex = startIndex;
                }
        }

        /// <summary>
        /// Add new Guide outputs
        /// </summary>
        /// <param name="additionalOutputs">Reference of list of outputs.</param>
        public void AddGuideOutputs(List<OutputDefinition> additionalOutputs)
        {
           
                try
                {
                    // Ten outputs are appended in a fixed order, each named identically in both
                    // constructor arguments.
                    additionalOutputs.Add(new OutputDefinition("GuideBplate", "GuideBplate"));
                    additionalOutputs.Add(new OutputDefinition("GuideVPlate1", "GuideVPlate1"));
                    additionalOutputs.Add(new OutputDefinition("GuideVPlate2", "GuideVPlate2"));
                    additionalOutputs.Add(new OutputDefinition("GuideHPlate1", "GuideHPlate1"));
                    additionalOutputs.Add(new OutputDefinition("GuideHPlate2", "GuideHPlate2"));
                    additionalOutputs.Add(new OutputDefinition("GuideSection1", "GuideSection1"));
                    additionalOutputs.Add(new OutputDefinition("GuideSection2", "GuideSection2"));

                    additionalOutputs.Add(new OutputDefinition("GuideSection1Hor", "GuideSection1Hor"));
                    additionalOutputs.Add(new OutputDefinition("GuideSection2Hor", "GuideSection2Hor"));
                    additionalOutputs.Add(new OutputDefinition("Guideguide", "Guideguide"));
                }
                catch
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(156, "Error in adding Guide outputs"));
                }
            
        }   
    }
}
