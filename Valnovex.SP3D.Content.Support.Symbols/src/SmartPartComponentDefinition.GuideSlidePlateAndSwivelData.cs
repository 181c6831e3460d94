namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Collections.Generic;
    
    /// <summary>
    /// Shared content for a hanger smart part
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Get the guide data from database
        /// </summary>
        /// <param name="startIndex">passingIndex</param>
        /// <param name="part">support part</param>
        /// <returns>guide inputs</returns>
        public GuideInputs LoadGuideData(int startIndex, Part part)
        {
            // Created before the try so that every exit path, the catch included, returns this
            // same object; any field not reached before an early return keeps its default value.
            GuideInputs inputs = new GuideInputs();
            try
            {
                ////////////////////////////
                //// Inputs and Outputs ////
                ////////////////////////////

                //// Inputs
                inputs.Width1 = this.GetDoubleInputValue(startIndex);
                // Pre-increment advances the index before each read, and the first read uses
                // startIndex itself. With startIndex 10, Width1 reads slot 10, Length1 slot 11 and
                // so on, through GuideHeight at slot 43: 34 slots in all.
                inputs.Length1 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness1 = this.GetDoubleInputValue(++startIndex);
                inputs.Width2 = this.GetDoubleInputValue(++startIndex);
                inputs.Length2 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness2 = this.GetDoubleInputValue(++startIndex);
                inputs.Gap1 = this.GetDoubleInputValue(++startIndex);
                // These three section values sit at offsets 7 to 9 from the start and are read as
                // strings; every other slot in this method is read as a double.
                inputs.VerPlSecStand = this.GetStringInputValue(++startIndex);
                inputs.VerPlSecSize = this.GetStringInputValue(++startIndex);
                inputs.VerPlSecType = this.GetStringInputValue(++startIndex);
                inputs.Angle1 = this.GetDoubleInputValue(++startIndex);
                inputs.Angle2 = this.GetDoubleInputValue(++startIndex);
                // The cast truncates toward zero, so 15.7 passes as 15 while 0.9 becomes 0 and
                // fails the 1 to 15 range check below.
                inputs.Connection1 = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.Connection1 < 1 || inputs.Connection1 > 15)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                    return inputs;
                }

                // Uses the same 1 to 15 range and the same early return as Connection1.
                inputs.Connection2 = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.Connection2 < 1 || inputs.Connection2 > 15)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                    return inputs;
                }

                inputs.Mirrored1 = (int)this.GetDoubleInputValue(++startIndex);
                // A value of -1 is rewritten to 1 before the range check, so -1 is accepted and
                // stored as 1. Mirrored2 below has no such mapping, so -1 there fails the check.
                if (inputs.Mirrored1 == -1)
                {
                    inputs.Mirrored1 = 1;
                }

                if (inputs.Mirrored1 < 1 || inputs.Mirrored1 > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(175, "Mirrored code list value should be between 1 and 2"));
                    return inputs;
                }

                inputs.Mirrored2 = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.Mirrored2 < 1 || inputs.Mirrored2 > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(175, "Mirrored code list value should be between 1 and 2"));
                    return inputs;
                }

                // SecConfig accepts only 1 or 2; anything else ends the load with an error.
                inputs.SecConfig = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.SecConfig < 1 || inputs.SecConfig > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(167, "SecConfig code list value should be between 1 and 2"));
                    return inputs;
                }

                // The second plate group, offsets 17 to 25, mirrors the first: three sizes, an
                // offset, three section strings and two angles.
                inputs.Width3 = this.GetDoubleInputValue(++startIndex);
                inputs.Length3 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness3 = this.GetDoubleInputValue(++startIndex);
                inputs.Offset1 = this.GetDoubleInputValue(++startIndex);
                inputs.HorPlSecStand = this.GetStringInputValue(++startIndex);
                inputs.HorPlSecSize = this.GetStringInputValue(++startIndex);
                inputs.HorPlSecType = this.GetStringInputValue(++startIndex);
                inputs.Angle3 = this.GetDoubleInputValue(++startIndex);
                inputs.Angle4 = this.GetDoubleInputValue(++startIndex);
                // Connection3 and Connection4 follow the same 1 to 15 rule as the first two
                // connections.
                inputs.Connection3 = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.Connection3 < 1 || inputs.Connection3 > 15)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                    return inputs;
                }

                inputs.Connection4 = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.Connection4 < 1 || inputs.Connection4 > 15)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                    return inputs;
                }

                inputs.Offset2 = (int)this.GetDoubleInputValue(++startIndex);
                // SolidBaseVerPl and SolidVerHorPl each accept only 1 or 2, checked right after
                // each read.
                inputs.SolidBaseVerPl = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.SolidBaseVerPl < 1 || inputs.SolidBaseVerPl > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(160, "SolidBaseVerPl code list value should be between 1 and 2"));
                    return inputs;
                }

                inputs.SolidVerHorPl = (int)this.GetDoubleInputValue(++startIndex);
                if (inputs.SolidVerHorPl < 1 || inputs.SolidVerHorPl > 2)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(161, "SolidVerHorPl code list value should be between 1 and 2"));
                    return inputs;
                }

                ////the propertyValues defined only in aspect definition, we need to handle these exception in the content
                try
                {
                    // The part is read only when it supports the interface. Otherwise the slot is
                    // skipped by incrementing alone, so the next optional value keeps the same
                    // position whether or not this property exists.
                    if (part.SupportsInterface("IJUAhsCPXOffset"))
                    {
                        // Because ++startIndex is evaluated before the call, the index has already
                        // advanced if the read throws, so the catch below still leaves the next
                        // slot aligned.
                        inputs.CPXoffset = this.GetDoubleInputValue(++startIndex);
                    }
                    else
                    {
                        ++startIndex;
                    }
                }
                catch
                {
                    // A failed optional read falls back to 0.0 inside its own try, so it neither
                    // aborts the load nor sets an error message. The outer catch is not reached.
                    inputs.CPXoffset = 0.0;
                }

                try
                {
                    // Same pattern for the CPYoffset slot at offset 32: read if supported,
                    // otherwise skip, and 0.0 on any exception.
                    if (part.SupportsInterface("IJUAhsCPYOffset"))
                    {
                        inputs.CPYoffset = this.GetDoubleInputValue(++startIndex);
                    }
                    else
                    {
                        ++startIndex;
                    }
                }
                catch
                {
                    inputs.CPYoffset = 0.0;
                }

                try
                {
                    // GuideHeight is the last slot at offset 33. Nothing is read after it, so the
                    // skip in the else branch only keeps the pattern uniform.
                    if (part.SupportsInterface("IJUAhsGuideHeight"))
                    {
                        inputs.GuideHeight = this.GetDoubleInputValue(++startIndex);
                    }
                    else
                    {
                        ++startIndex;
                    }
                }
                catch
                {
                    inputs.GuideHeight = 0.0;
                }

                ////Loads the Input values from the database
                return inputs;
            }
            catch
            {
                // Reached only for exceptions outside the three optional blocks. It overwrites any
                // existing message and returns whatever fields were filled before the failure.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(166, "Error in loading Guide data"));
                return inputs;
            }
        }

        /// <summary>
        /// Adds the slide plate inputs
        /// </summary>
        /// <param name="startIndex">passing index</param>
        /// <param name="endIndex">end index</param>
        /// <param name="additionalInputs">additional inputs</param>
        public void AddSlidePlateInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            ////39 inputs for Slideplate
            try
            {
                // Registers 39 slots at offsets 0 to 38, with the first using startIndex
                // unchanged. endIndex ends up as the last index used, not the next free one:
                // startIndex 5 gives endIndex 43, so a following group should start at 44. The
                // order must match LoadSlidePlateData slot for slot.
                additionalInputs.Add(new InputDouble(startIndex, "Width1", "Width1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1"));
                // Each of the six plates takes six consecutive slots in the same order: Width,
                // Height, Thickness, XPl, YPl, ZPl. Plate n therefore starts at offset 6 × (n −
                // 1).
                additionalInputs.Add(new InputDouble(++startIndex, "XPl1", "XPl1"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl1", "YPl1"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl1", "ZPl1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height2", "Height2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2"));
                additionalInputs.Add(new InputDouble(++startIndex, "XPl2", "XPl2"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl2", "YPl2"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl2", "ZPl2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height3", "Height3"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3"));
                additionalInputs.Add(new InputDouble(++startIndex, "XPl3", "XPl3"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl3", "YPl3"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl3", "ZPl3"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height4", "Height4"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness4", "Thickness4"));
                additionalInputs.Add(new InputDouble(++startIndex, "XPl4", "XPl4"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl4", "YPl4"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl4", "ZPl4"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width5", "Width5"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height5", "Height5"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness5", "Thickness5"));
                additionalInputs.Add(new InputDouble(++startIndex, "XPl5", "XPl5"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl5", "YPl5"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl5", "ZPl5"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width6", "Width6"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height6", "Height6"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness6", "Thickness6"));
                additionalInputs.Add(new InputDouble(++startIndex, "XPl6", "XPl6"));
                additionalInputs.Add(new InputDouble(++startIndex, "YPl6", "YPl6"));
                additionalInputs.Add(new InputDouble(++startIndex, "ZPl6", "ZPl6"));

                ////For SlideGuide
                additionalInputs.Add(new InputDouble(++startIndex, "ShoeHeight", "ShoeHeight"));
                // LoadSlidePlateData reads this Diameter1 slot at offset 37 into its PipeDia
                // field. It does not read the GuideShape slot at offset 38.
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1"));
                // This is the only string input in the run, and it is the last one registered.
                additionalInputs.Add(new InputString(++startIndex, "GuideShape", "GuideShape", "No Value"));

                ////End of the SlidePlate inputs
                endIndex = startIndex;
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(177, "Error in adding SlidePlate inputs"));
                // After a failure, endIndex holds the index of the add that threw, since the
                // pre-increment has already run. endIndex alone does not show that registration
                // stopped short; only the message does.
                endIndex = startIndex;
            }
        }

        /// <summary>
        /// Adding the slide plate outputs
        /// </summary>
        /// <param name="additionalOutputs">additional outputs</param>
        public void AddSlidePlateOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Six output names, one for each plate group 1 to 6 of the inputs, added in plate
                // order.
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate1", "SlidePlateSlidePlate1"));
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate2", "SlidePlateSlidePlate2"));
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate3", "SlidePlateSlidePlate3"));
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate4", "SlidePlateSlidePlate4"));
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate5", "SlidePlateSlidePlate5"));
                additionalOutputs.Add(new OutputDefinition("SlidePlateSlidePlate6", "SlidePlateSlidePlate6"));
            }
            catch
            {
                // Sets the error unconditionally, replacing any message already present.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(178, "Error in adding SlidePlate outputs"));
            }
        }

        /// <summary>
        /// Get the data of the slide plate inputs from database
        /// </summary>
        /// <param name="startIndex">passing index</param>
        /// <returns>slide plate inputs</returns>
        public SlidePlateInputs LoadSlidePlateData(int startIndex)
        {
            // Follows the same pattern as LoadGuideData: the object is created before the try so
            // that early returns and the catch hand back the same partly filled instance.
            SlidePlateInputs inputs = new SlidePlateInputs();
            try
            {
                ////Exposed to the catalog
                inputs.Width1 = this.GetDoubleInputValue(startIndex);
                // Only the first plate's Width1, Height1 and Thickness1 must be greater than zero,
                // checked in that order. The first value that fails sets the message and ends the
                // load, so later fields stay at their defaults.
                if (inputs.Width1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(157, "Width1 should be greater than zero"));
                    return inputs;
                }

                inputs.Height1 = this.GetDoubleInputValue(++startIndex);
                if (inputs.Height1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(212, "Height1 should be greater than zero"));
                    return inputs;
                }

                inputs.Thickness1 = this.GetDoubleInputValue(++startIndex);
                if (inputs.Thickness1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(108, "Thickness1 should be greater than zero"));
                    return inputs;
                }

                ////Must not be Exposed to catalog
                inputs.XPl1 = this.GetDoubleInputValue(++startIndex);
                // The remaining plate values are read without any checks, so zero or negative
                // sizes for plates 2 to 6 are accepted as they are.
                inputs.YPl1 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl1 = this.GetDoubleInputValue(++startIndex);
                inputs.Width2 = this.GetDoubleInputValue(++startIndex);
                inputs.Height2 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness2 = this.GetDoubleInputValue(++startIndex);
                inputs.XPl2 = this.GetDoubleInputValue(++startIndex);
                inputs.YPl2 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl2 = this.GetDoubleInputValue(++startIndex);
                inputs.Width3 = this.GetDoubleInputValue(++startIndex);
                inputs.Height3 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness3 = this.GetDoubleInputValue(++startIndex);
                inputs.XPl3 = this.GetDoubleInputValue(++startIndex);
                inputs.YPl3 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl3 = this.GetDoubleInputValue(++startIndex);
                inputs.Width4 = this.GetDoubleInputValue(++startIndex);
                inputs.Height4 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness4 = this.GetDoubleInputValue(++startIndex);
                inputs.XPl4 = this.GetDoubleInputValue(++startIndex);
                inputs.YPl4 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl4 = this.GetDoubleInputValue(++startIndex);
                inputs.Width5 = this.GetDoubleInputValue(++startIndex);
                inputs.Height5 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness5 = this.GetDoubleInputValue(++startIndex);
                inputs.XPl5 = this.GetDoubleInputValue(++startIndex);
                inputs.YPl5 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl5 = this.GetDoubleInputValue(++startIndex);
                inputs.Width6 = this.GetDoubleInputValue(++startIndex);
                inputs.Height6 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness6 = this.GetDoubleInputValue(++startIndex);
                inputs.XPl6 = this.GetDoubleInputValue(++startIndex);
                inputs.YPl6 = this.GetDoubleInputValue(++startIndex);
                inputs.ZPl6 = this.GetDoubleInputValue(++startIndex);

                ////For Slide Guide
                inputs.ShoeHeight = this.GetDoubleInputValue(++startIndex);
                // Reads offset 37, the slot that AddSlidePlateInputs names Diameter1. The whole
                // method reads 38 of the 39 registered slots.
                inputs.PipeDia = this.GetDoubleInputValue(++startIndex);

                ////Loads the Input values from the database
                return inputs;
            }
            catch
            {
                // Any exception from a read reports a general load error and returns the fields
                // filled so far.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(179, "Error in loading SlidePlate data"));
                return inputs;
            }
        }

        /// <summary>
        /// Add the new members to the additional inputs
        /// </summary>
        /// <param name="startIndex">passing index</param>
        /// <param name="endIndex">out end index</param>
        /// <param name="additionalInputs">additional inputs</param>
        public void AddSwivelRingInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            ////17 inputs for swivel ring
            try
            {
                // Registers 17 double slots at offsets 0 to 16, in the same order that
                // LoadSwivelData reads them back.
                additionalInputs.Add(new InputDouble(startIndex, "RodDiameter", "RodDiameter"));
                additionalInputs.Add(new InputDouble(++startIndex, "RodTakeOut", "RodTakeOut"));
                additionalInputs.Add(new InputDouble(++startIndex, "PipeOD", "PipeOD"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1"));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4"));
                additionalInputs.Add(new InputDouble(++startIndex, "Height2", "Height2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter2", "Diameter2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2"));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Diameter", "Pin1Diameter"));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length"));
                // endIndex is assigned after the try/catch, so it is set on both paths: startIndex
                // 20 gives endIndex 36, the last index used.
                additionalInputs.Add(new InputDouble(++startIndex, "Height3", "Height3"));
            }
            catch
            {
                // Sets the error only when no message exists yet, so an earlier error from another
                // step is kept instead of being replaced.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(181, "Error in adding SwivelRing inputs"));
                }
            }

            ////End of the Swivelring inputs
            endIndex = startIndex;
        }

        /// <summary>
        /// Adding the outputs to the SwivelRing
        /// </summary>
        /// <param name="additionalOutputs">list of outputs</param>
        public void AddSwivelRingOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Four output names for the swivel ring, added in this order.
                additionalOutputs.Add(new OutputDefinition("SwivelRingSwivel", "SwivelRingSwivel"));
                additionalOutputs.Add(new OutputDefinition("SwivelRingTopShape", "SwivelRingTopShape"));
                additionalOutputs.Add(new OutputDefinition("SwivelRingRod", "SwivelRingRod"));
                additionalOutputs.Add(new OutputDefinition("SwivelRingLiner", "SwivelRingLiner"));
            }
            catch
            {
                // Follows the same keep-the-first-message rule as AddSwivelRingInputs. The return
                // only ends the method early, and no code follows it in any case.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(182, "Error in adding SwivelRing outputs"));
                    return;
                }
            }
        }

        /// <summary>
        /// To Load the initial inputs of the swivel 
        /// </summary>
        /// <param name="startIndex">passing index</param>
        /// <returns>swivelring inputs</returns>
        public SwivelInputs LoadSwivelData(int startIndex)
        {
            // Follows the same create-before-try pattern, so the catch returns whatever fields
            // were read before the failure.
            SwivelInputs inputs = new SwivelInputs();
            try
            {
                // No range checks are made here: every value is accepted as read, in the exact
                // order that AddSwivelRingInputs registered them.
                inputs.RodDiameter = this.GetDoubleInputValue(startIndex);
                inputs.RodTakeOut = this.GetDoubleInputValue(++startIndex);
                inputs.PipeOD = this.GetDoubleInputValue(++startIndex);
                inputs.Width1 = this.GetDoubleInputValue(++startIndex);
                inputs.Width2 = this.GetDoubleInputValue(++startIndex);
                inputs.Width3 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness1 = this.GetDoubleInputValue(++startIndex);
                inputs.Height1 = this.GetDoubleInputValue(++startIndex);
                inputs.Diameter1 = this.GetDoubleInputValue(++startIndex);
                inputs.Gap1 = this.GetDoubleInputValue(++startIndex);
                inputs.Width4 = this.GetDoubleInputValue(++startIndex);
                inputs.Height2 = this.GetDoubleInputValue(++startIndex);
                inputs.Diameter2 = this.GetDoubleInputValue(++startIndex);
                inputs.Thickness2 = this.GetDoubleInputValue(++startIndex);
                inputs.Pin1Diameter = this.GetDoubleInputValue(++startIndex);
                inputs.Pin1Length = this.GetDoubleInputValue(++startIndex);
                inputs.Height3 = this.GetDoubleInputValue(++startIndex);
                return inputs;
            }
            catch
            {
                // Unlike the swivel Add methods, this replaces any message already set.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(183, "Error in loading SwivelRing data"));
                return inputs;
            }
        }
    }
}
