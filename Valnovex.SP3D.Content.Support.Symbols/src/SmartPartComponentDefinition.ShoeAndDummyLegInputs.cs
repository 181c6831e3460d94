namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.Support.Middle;
    using System.Collections.Generic;
    using System.Text;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds 73 inputs in a fixed order, the first at startIndex and each later one at the next
        /// index, so indices run from startIndex to startIndex + 72. Strings default to an empty
        /// text and numbers to 0. Counts such as ShoeQty, EndPlateNum and RibQty are numbers too,
        /// since they are declared as doubles.
        /// </summary>
        public void AddShoeInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            // If additionalInputs is null the first Add throws and the catch runs, so endIndex
            // comes back equal to the start index and nothing is added.
            try
            {
                // There is no increment here, so the first input takes startIndex itself, while
                // every following line pre-increments before constructing its input.
                additionalInputs.Add(new InputString(startIndex, "ShoeShape", "ShoeShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeHeight", "ShoeHeight", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeWidth", "ShoeWidth", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeLength", "ShoeLength", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeGap", "ShoeGap", 0, false));
                // Diameter1, like RepadShape below, is also declared by AddDummyLegInputs under
                // the same name.
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "SlopeAngle", "SlopeAngle", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeQty", "ShoeQty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "EndPlateNum", "EndPlateNum", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "EndPlateHeight", "EndPlateHeight", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "EndPlateShape", "EndPlateShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "EndPlateOffset", "EndPlateOffset", 0, false));
                // From here on, most shape strings are followed by a MultiN Qty, LocateBy and
                // Location triplet, with N counting up from 1 at RepadShape to 11 at Clamp2Shape;
                // AdditionalPlateShape and RibShape carry their own parameters instead.
                additionalInputs.Add(new InputString(++startIndex, "RepadShape", "RepadShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Qty", "Multi1Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1LocateBy", "Multi1LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Location", "Multi1Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "RepadOffset1", "RepadOffset1", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "ClampShape", "ClampShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Qty", "Multi2Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2LocateBy", "Multi2LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Location", "Multi2Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ClampOffset1", "ClampOffset1", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "UboltShape", "UboltShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi3Qty", "Multi3Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi3LocateBy", "Multi3LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi3Location", "Multi3Location", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "StrapShape", "StrapShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi4Qty", "Multi4Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi4LocateBy", "Multi4LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi4Location", "Multi4Location", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "GussetShape", "GussetShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi5Qty", "Multi5Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi5LocateBy", "Multi5LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi5Location", "Multi5Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "GussetGap", "GussetGap", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "GussetHeight", "GussetHeight", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "GuideShape", "GuideShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi6Qty", "Multi6Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi6LocateBy", "Multi6LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi6Location", "Multi6Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "GuideVerticalOffset", "GuideVerticalOffset", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "ShieldShape", "ShieldShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi7Qty", "Multi7Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi7LocateBy", "Multi7LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi7Location", "Multi7Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ShieldOffset1", "ShieldOffset1", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "StiffenerShape", "StiffenerShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi8Qty", "Multi8Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi8LocateBy", "Multi8LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi8Location", "Multi8Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "StiffVerticalOffset", "StiffVerticalOffset", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "SlidePlateShape", "SlidePlateShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi9Qty", "Multi9Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi9LocateBy", "Multi9LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi9Location", "Multi9Location", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "Shield2Shape", "Shield2Shape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi10Qty", "Multi10Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi10LocateBy", "Multi10LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi10Location", "Multi10Location", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Shield2Offset1", "Shield2Offset1", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "AdditionalPlateShape", "AdditionalPlateShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "PlateNumber", "PlateNumber", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "CenterDiameter", "CenterDiameter", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "PlateRotAngle", "PlateRotAngle", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "PlateAngle", "PlateAngle", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "AddPlateOffset1", "AddPlateOffset1", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "Clamp2Shape", "Clamp2Shape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi11Qty", "Multi11Qty", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi11LocateBy", "Multi11LocateBy", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi11Location", "Multi11Location", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "RibShape", "RibShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "RibHeight", "RibHeight", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "RibQty", "RibQty", 0, false));
                // The pre-increment makes endIndex one past the last used index: with startIndex 5
                // the inputs take 5 through 77 and endIndex is 78.
                endIndex = ++startIndex;
            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(355, "Error in adding Shoe Inputs"));
                // startIndex holds the index reached when the exception struck. Each pre-increment
                // runs before its constructor and Add, so this is the index of the input that
                // failed, not one past the last one that succeeded.
                endIndex = startIndex;
            }
        }
        /// <summary>
        /// Adds 13 inputs numbered from startIndex to startIndex + 12 in the same way as
        /// AddShoeInputs, but it sets endIndex differently, as traced at the assignment after the
        /// catch.
        /// </summary>
        public void AddDummyLegInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // As in AddShoeInputs, the first input takes startIndex without incrementing it.
                additionalInputs.Add(new InputString(startIndex, "BotShape", "BotShape", "", false));
                additionalInputs.Add(new InputString(++startIndex, "TopShape", "TopShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Length", "Length", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "StanGap", "StanGap", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset2", "Offset2", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "ElbowRadius", "ElbowRadius", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "FaceToCenter", "FaceToCenter", 0, false));
                // IsStanchion is declared as a double defaulting to 0, like the other numeric
                // inputs.
                additionalInputs.Add(new InputDouble(++startIndex, "IsStanchion", "IsStanchion", 0, false));
                additionalInputs.Add(new InputString(++startIndex, "RepadShape", "RepadShape", "", false));
                additionalInputs.Add(new InputDouble(++startIndex, "MinLen", "MinLen", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "MaxLen", "MaxLen", 0, false));
            }
            catch
            {
                // The exception is swallowed and replaced by an error to-do message, so inputs
                // added before the failure remain in the list.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(354, "Error in AddDummyLegInputs"));
            }
            // This runs after both the try and the catch, with no final increment. endIndex is
            // therefore the last index reached rather than one past it: with startIndex 5 the
            // inputs take 5 through 17 and endIndex is 17. After an early failure it is the index
            // of the input that failed.
            endIndex = startIndex;
        }
        /// <summary>
        /// Adds eight output definitions, each given the same text for both constructor arguments.
        /// Unlike the input methods, no index is taken, assigned or returned.
        /// </summary>
        public void AddDummyLegOutpus(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Bottom and top entries alternate in pairs: first the shapes, then the first and
                // second plates, then one bolt row each.
                additionalOutputs.Add(new OutputDefinition("DummyLegBotShape", "DummyLegBotShape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegTopShape", "DummyLegTopShape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegBotPlate1Shape", "DummyLegBotPlate1Shape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegTopPlate1Shape", "DummyLegTopPlate1Shape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegBotPlate2Shape", "DummyLegBotPlate2Shape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegTopPlate2Shape", "DummyLegTopPlate2Shape"));
                additionalOutputs.Add(new OutputDefinition("DummyLegBotBoltRow1", "DummyLegBotBoltRow1"));
                additionalOutputs.Add(new OutputDefinition("DummyLegTopBoltRow1", "DummyLegTopBoltRow1"));
            }
            catch
            {
                // Swallows the exception as the input methods do, so outputs added before the
                // failure stay in the list and the caller gets a normal return.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(355, "Error in AddDummyLegOutputs"));
            }
        }
    }
}
