namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System;
    using System.Collections.Generic;
    using System.Linq;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region "Public methods"

        /// <summary>
        /// Add Yoke Clamp outputs
        /// </summary>
        /// <param name="additionalOutputs">The ouput definitions to be added to the list </param>
        public void AddYokeClampOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Each output uses the same string for both constructor arguments. In all, the
                // method adds 5 fixed outputs, 4 nut outputs, 80 U-bolt outputs (8 for each of 10
                // U-bolts) and 22 strap outputs, for 111 entries.
                additionalOutputs.Add(new OutputDefinition("YokeClampTopShp", "YokeClampTopShp"));
                additionalOutputs.Add(new OutputDefinition("YokeClampPinBoxLeft", "YokeClampPinBoxLeft"));
                additionalOutputs.Add(new OutputDefinition("YokeClampPinBoxRight", "YokeClampPinBoxRight"));
                additionalOutputs.Add(new OutputDefinition("YokeClampPinCylinder", "YokeClampPinCylinder"));
                additionalOutputs.Add(new OutputDefinition("YokeClampBlocks", "YokeClampBlocks"));

                // Four numbered nut outputs, the same count as the Nut1 to Nut4 loads in
                // LoadYokeClampData.
                for (int i = 1; i <= 4; i++)
                {
                    additionalOutputs.Add(new OutputDefinition("YokeClampNut" + i, "YokeClampNut" + i));
                }

                // Ten numbered U-bolt groups of eight named outputs each. For example, i = 3
                // yields YokeClampUBolt3StraightDia1Left through YokeClampUBolt3FlatSpot.
                for (int i = 1; i <= 10; i++)
                {
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "StraightDia1Left", "YokeClampUBolt" + i + "StraightDia1Left"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "StraightDia1Right", "YokeClampUBolt" + i + "StraightDia1Right"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "StraightDia2Left", "YokeClampUBolt" + i + "StraightDia2Left"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "StraightDia2Right", "YokeClampUBolt" + i + "StraightDia2Right"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "Elbow", "YokeClampUBolt" + i + "Elbow"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "FlatElbowLeft", "YokeClampUBolt" + i + "FlatElbowLeft"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "FlatElbowRight", "YokeClampUBolt" + i + "FlatElbowRight"));
                    additionalOutputs.Add(new OutputDefinition("YokeClampUBolt" + i + "FlatSpot", "YokeClampUBolt" + i + "FlatSpot"));
                }

                // Starts at 0, not 1, so eleven strap numbers (0 to 10) each get a plain output
                // and a Left output.
                for (int i = 0; i <= 10; i++)
                {
                    additionalOutputs.Add(new OutputDefinition("YokeClampStrap" + i, "YokeClampStrap" + i));
                    additionalOutputs.Add(new OutputDefinition("YokeClampStrap" + i + "Left", "YokeClampStrap" + i + "Left"));
                }
            }
            catch
            {
                // Sets the message only when none is pending, so an earlier error is kept. Outputs
                // added before the failure stay in the list.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(198, "Error in adding YokeClamp outputs"));
                }
            }
        }

        /// <summary>
        /// Add Yoke Clamp Nut inputs
        /// </summary>
        /// <param name="startIndex">The index from where the Nut input will be added</param>
        /// <param name="numberOfNuts">The number of Nut to added</param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <param name="additionalInputs">Inputs to be added in this list</param>
        public void AddNutInputs(int startIndex, int numberOfNuts, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Each nut takes four consecutive indices. startIndex is incremented before the
                // first one, so the first nut input lands at startIndex + 1. For example,
                // startIndex 10 with numberOfNuts 2 gives indices 11 to 18 and endIndex 18. A
                // count of 0 or less adds nothing and returns endIndex 10.
                for (int i = 1; i <= numberOfNuts; i++)
                {
                    startIndex++;
                    // Shape type defaults to 1 and the three sizes default to 0. The order type,
                    // Width1, Width2, Length is the order LoadNutData reads.
                    additionalInputs.Add(new InputDouble(startIndex, "Shape" + i + "Type", "Shape" + i + "Type", 1));
                    additionalInputs.Add(new InputDouble(++startIndex, "Shape" + i + "Width1", "Shape" + i + "Width1", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Shape" + i + "Width2", "Shape" + i + "Width2", 0));
                    additionalInputs.Add(new InputDouble(++startIndex, "Shape" + i + "Length", "Shape" + i + "Length", 0));
                }
            }
            catch
            {
                // Unlike the yoke clamp and strap handlers, this catch replaces any pending
                // message.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(11, "Error in adding Nut inputs"));
            }

            // Assigned after the try, so endIndex is set even when an Add throws. In that case it
            // holds the last index reached.
            endIndex = startIndex;
        }

        /// <summary>
        /// Add Nut outputs
        /// </summary>
        /// <param name="numberOfNuts">The number of Nut that should be added</param>
        /// <param name="additionalOutputs">The ouput definitions to be added to the list </param>
        public void AddNutOutputs(int numberOfNuts, List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Names run from Nut1 to NutN, and a count of 0 or less adds none.
                for (int i = 1; i <= numberOfNuts; i++)
                {
                    additionalOutputs.Add(new OutputDefinition("Nut" + i, "Nut" + i));
                }
            }
            catch
            {
                // Replaces any pending message rather than keeping it.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(12, "Error in AddNutOutputs."));
            }
        }

        /// <summary>
        /// Add UBolt Inputs
        /// </summary>
        /// <param name="startIndex">The index from where the UBolt Input should be added </param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <param name="additionalInputs">Inputs to be added in this list</param>
        public void AddUBoltInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Unlike AddNutInputs, the first input uses startIndex itself, so the eight inputs
                // fill startIndex to startIndex + 7. For example, startIndex 20 gives indices 20
                // to 27 and endIndex 27. LoadUBoltData reads these values in this same order.
                additionalInputs.Add(new InputDouble(startIndex, "UBoltWidth", "UBoltWidth", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltCenterToEnd", "UBoltCenterToEnd", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltRodDia", "UBoltRodDia", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltDia2", "UBoltDia2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltDia2Start", "UBoltDia2Start", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltFlatSpot", "UBoltFlatSpot", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltTopGap", "UBoltTopGap", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "UBoltOneSided", "UBoltOneSided", 0));
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(86, "Error in adding UBolt inputs"));
            }

            // Holds the index of the last U-bolt input, so the next block starts at endIndex + 1.
            endIndex = startIndex;
        }

        /// <summary>
        /// Add Strap inputs
        /// </summary>
        /// <param name="startIndex">The index from where the Strap input will be added</param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <param name="additionalInputs">Inputs to be added in this list</param>
        public void AddStrapInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Ten inputs fill startIndex to startIndex + 9, in the order both LoadStrapData
                // overloads read them. For example, startIndex 30 gives indices 30 to 39 and
                // endIndex 39.
                additionalInputs.Add(new InputDouble(startIndex, "StrapWidthInside", "StrapWidthInside", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapHeightInside", "StrapHeightInside", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapThickness", "StrapThickness", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapStockWidth", "StrapStockWidth", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapFlatSpot", "StrapFlatSpot", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapTopGap", "StrapTopGap", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapWidthWings", "StrapWidthWings", 0.0));
                // StrapOneSided is the only strap input with a default of 1. The loaders truncate
                // it to an int.
                additionalInputs.Add(new InputDouble(++startIndex, "StrapOneSided", "StrapOneSided", 1.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapSplitGap", "StrapSplitGap", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "StrapSplitExtension", "StrapSplitExtension", 0.0));
            }
            catch
            {
                // Keeps any earlier message and only fills an empty one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR,
                        SmartPartLocalizer.GetString(269, "Error in AddStrap"));
                }
            }

            endIndex = startIndex;
        }

        /// <summary>
        /// Add Strap outputs
        /// </summary>
        /// <param name="additionalOutputs">The ouput definitions to be added to the list </param>
        public void AddStrapOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Only two unnumbered outputs, unlike the eleven numbered strap pairs added by
                // AddYokeClampOutputs.
                additionalOutputs.Add(new OutputDefinition("Strap", "Strap"));
                additionalOutputs.Add(new OutputDefinition("StrapLeft", "StrapLeft"));
            }
            catch
            {
                // Same rule as the other strap handlers: an existing message is kept.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR,
                        SmartPartLocalizer.GetString(270, "Error in adding Strap outputs"));
                }
            }
        }
        /// <summary>
        /// Load Yoke Clamp Data
        /// </summary>
        /// <param name="startIndex">The start index</param>
        /// <returns>The structure containing information about YokeClamp data</returns>
        public YokeClampInputs LoadYokeClampData(int startIndex, Part part = null)
        {
            // Created before the try, so the method always returns an object. It is partly filled
            // when a check or a read stops early.
            YokeClampInputs YokeClampData = new YokeClampInputs();
            try
            {
                // Indices are read consecutively. With startIndex 1, the yoke clamp fields take 1
                // to 30, the U-bolt takes 31 to 38, the four nuts take four slots each from 39 to
                // 54, the strap takes 55 to 64, Height7 takes 65 and TopBlockWidth takes 66.
                YokeClampData.Diameter1 = this.GetDoubleInputValue(startIndex);
                YokeClampData.PinOrLug = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Orientation = this.GetDoubleInputValue(++startIndex);
                YokeClampData.RodTakeOut = this.GetDoubleInputValue(++startIndex);


                // Each validation sets the message and returns at once. Later fields keep their
                // constructed values, and the U-bolt, nut and strap loaders are not run.
                if (YokeClampData.RodTakeOut <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(250, "RodTakeOut Should not be less then or equal to Zero"));
                    return YokeClampData;
                }


                YokeClampData.Height3 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Height4 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Height5 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Height6 = this.GetDoubleInputValue(++startIndex);

                // Height6 may be zero but not negative, whereas RodTakeOut, Length4 and Width4
                // must be strictly positive.
                if (YokeClampData.Height6 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(251, "Heigth6 Should not be less then Zero"));
                    return YokeClampData;
                }

                YokeClampData.Length3 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Length4 = this.GetDoubleInputValue(++startIndex);


                // Length4 is checked before Length5 to Length7 and the widths are read, so a
                // failure here leaves all of those unread.
                if (YokeClampData.Length4 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(147, "Length4 Should not be less then or equal to Zero"));
                    return YokeClampData;
                }

                YokeClampData.Length5 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Length6 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Length7 = this.GetDoubleInputValue(++startIndex);

                YokeClampData.Width3 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Width4 = this.GetDoubleInputValue(++startIndex);

                if (YokeClampData.Width4 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(139, "Width4 Should not be less then or equal to Zero"));
                    return YokeClampData;
                }

                YokeClampData.Pin1Diameter = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Pin1Length = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Gap1 = this.GetDoubleInputValue(++startIndex);

                YokeClampData.Height1 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Width1 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Length1 = this.GetDoubleInputValue(++startIndex);

                YokeClampData.Height2 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Width2 = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Length2 = this.GetDoubleInputValue(++startIndex);

                // The six multi-placement values occupy slots 25 to 30 when startIndex is 1. Their
                // meaning is decided by whatever reads YokeClampInputs.
                YokeClampData.Multi1Qty = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Multi1LocateBy = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Multi1Location = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Multi2Qty = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Multi2LocateBy = this.GetDoubleInputValue(++startIndex);
                YokeClampData.Multi2Location = this.GetDoubleInputValue(++startIndex);

                int endIndex;

                // Each sub-loader receives the index after the last one read and reports its own
                // last index through endIndex. That index is copied back so the next ++startIndex
                // lands on a fresh slot. Without the copy, the next loader would reread the
                // previous block.
                YokeClampData.UBolt = this.LoadUBoltData(++startIndex, out endIndex);
                startIndex = endIndex;
                // Each nut takes four slots. A nut whose shape type fails its range check reports
                // endIndex at its type slot, so the next nut starts one slot later.
                YokeClampData.Nut1 = this.LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                YokeClampData.Nut2 = this.LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                YokeClampData.Nut3 = this.LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                YokeClampData.Nut4 = this.LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
                YokeClampData.Strap = this.LoadStrapData(++startIndex, out endIndex);
                startIndex = endIndex;

                try
                {
                    // The index advances whether or not the part supports the interface, which
                    // keeps TopBlockWidth at a fixed slot. part defaults to null, and a null part
                    // makes this call throw. The catch then sets Height7 to 0 and the index is not
                    // advanced.
                    if (part.SupportsInterface("IJUAhsHeight7"))
                        YokeClampData.Height7 = this.GetDoubleInputValue(++startIndex);
                    else
                        ++startIndex;
                }
                catch
                {
                    YokeClampData.Height7 = 0;
                }

                try
                {
                    // Same pattern for the top block. With a null part this also falls to the
                    // catch, and TopBlockWidth becomes 0.
                    if (part.SupportsInterface("IJUAhsTopBlock"))
                        YokeClampData.TopBlockWidth = this.GetDoubleInputValue(++startIndex);
                    else
                        ++startIndex;
                }
                catch
                {
                    YokeClampData.TopBlockWidth = 0;
                }
            }
            catch
            {
                // Replaces any pending message, including one set by a sub-loader.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(255, "Error in Loading YokeClamp Data"));
            }

            return YokeClampData;
        }

        /// <summary>
        /// Load Nut Data
        /// </summary>
        /// <param name="startIndex">The index from where the Nut data should be loaded</param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <returns>The structure containing information about Nut data</returns>
        public NutInputs LoadNutData(int startIndex, out int endIndex)
        {
            NutInputs NutData = new NutInputs();
            try
            {
                // The stored double is truncated toward zero, so 2.9 becomes 2 and -1.5 becomes
                // -1.
                NutData.ShapeType = (int)this.GetDoubleInputValue(startIndex);
                // -1 is mapped to 0 before the range check, so it is accepted as type 0.
                if (NutData.ShapeType == -1)
                    NutData.ShapeType = 0;

                // A type outside 0 to 3 returns with endIndex equal to the type's own index, and
                // the three size values are not read.
                if (NutData.ShapeType < 0 || NutData.ShapeType > 3)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(14, "ShapeType code list value should be between 0 and 3"));
                    endIndex = startIndex;
                    return NutData;
                }

                // Reads the three sizes that follow the type, in AddNutInputs' order. After a full
                // read, endIndex is three past the start.
                NutData.ShapeWidth1 = this.GetDoubleInputValue(++startIndex);
                NutData.ShapeWidth2 = this.GetDoubleInputValue(++startIndex);
                NutData.ShapeLength = this.GetDoubleInputValue(++startIndex);
            }
            catch
            {
                // Replaces any pending message, including the range message above.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(10, "Error in loading Nut data"));
            }

            endIndex = startIndex;
            return NutData;
        }

        /// <summary>
        /// Load UBolt Data
        /// </summary>
        /// <param name="startIndex">The index from where the UBolt data should be loaded</param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <returns>The structure containing information about UBolt data</returns>
        public UBoltInputs LoadUBoltData(int startIndex, out int endIndex)
        {
            UBoltInputs UBoltData = new UBoltInputs();
            try
            {
                // Reads eight values in AddUBoltInputs' order, from startIndex to startIndex + 7.
                UBoltData.UBoltWidth = this.GetDoubleInputValue(startIndex);
                UBoltData.UBoltCenterToEnd = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltRodDia = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltDia2 = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltDia2Start = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltFlatSpot = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltTopGap = this.GetDoubleInputValue(++startIndex);
                UBoltData.UBoltOneSided = this.GetDoubleInputValue(++startIndex);

                // Only values from 1 to 2 pass. An out-of-range value sets the message, but the
                // data and endIndex are still returned normally, and LoadYokeClampData carries on
                // to the nuts.
                if (UBoltData.UBoltOneSided < 1 ||
                    UBoltData.UBoltOneSided > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(56, "UBoltOneSided code list value should be 1 or 2"));
                }
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR, SmartPartLocalizer.GetString(53, "Error in loading UBolt data"));
            }

            // After a full read this is startIndex + 7, for example 38 for startIndex 31. If a
            // read throws, it is the index whose read failed.
            endIndex = startIndex;

            return UBoltData;
        }

        /// <summary>
        /// The Load Strap Data
        /// </summary>
        /// <param name="startIndex">The index from where the Strap data should be loaded</param>
        /// <returns>The structure StrapInputs containing Strap information</returns>
        public StrapInputs LoadStrapData(int startIndex)
        {
            // Makes the same reads as the overload with endIndex but does not report the last
            // index. A caller must know that the strap block spans ten slots.
            StrapInputs StrapData = new StrapInputs();
            try
            {
                StrapData.StrapWidthInside = this.GetDoubleInputValue(startIndex);
                StrapData.StrapHeightInside = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapThickness = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapStockWidth = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapFlatSpot = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapTopGap = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapWidthWings = this.GetDoubleInputValue(++startIndex);
                // Truncated to an int. No range check is made on this value here.
                StrapData.StrapOneSided = (int)this.GetDoubleInputValue(++startIndex);
                StrapData.StrapSplitGap = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapSplitExtension = this.GetDoubleInputValue(++startIndex);
            }
            catch
            {
                // Keeps any earlier message and only fills an empty one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR,
                        SmartPartLocalizer.GetString(268, "Error in LoadStrapData"));
                }
            }

            return StrapData;
        }

        /// <summary>
        /// The Load Strap Data
        /// </summary>
        /// <param name="startIndex">The index from where the Strap data should be loaded</param>
        /// <param name="endIndex">The end index denotes the last input added</param>
        /// <returns>The structure StrapInputs containing Strap information</returns>
        public StrapInputs LoadStrapData(int startIndex, out int endIndex)
        {
            // Reads the same ten values as the other overload and also reports the last index,
            // which LoadYokeClampData uses to place Height7.
            StrapInputs StrapData = new StrapInputs();
            try
            {
                StrapData.StrapWidthInside = this.GetDoubleInputValue(startIndex);
                StrapData.StrapHeightInside = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapThickness = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapStockWidth = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapFlatSpot = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapTopGap = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapWidthWings = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapOneSided = (int)this.GetDoubleInputValue(++startIndex);
                StrapData.StrapSplitGap = this.GetDoubleInputValue(++startIndex);
                StrapData.StrapSplitExtension = this.GetDoubleInputValue(++startIndex);
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.RESULT_USER_INPUT_ERROR,
                        SmartPartLocalizer.GetString(268, "Error in LoadStrapData"));
                }
            }

            // After a full read this is startIndex + 9, for example 64 for startIndex 55. If a
            // read throws, it is the index whose read failed.
            endIndex = startIndex;
            return StrapData;
        }
        #endregion
    }
}
