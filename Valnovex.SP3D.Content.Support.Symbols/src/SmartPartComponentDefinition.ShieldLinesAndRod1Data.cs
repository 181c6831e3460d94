using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Defines various input and output parameters associated for the support
    /// component and determine the locations for connecting it to the parent components.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        public void LoadLineData(double radius, double thickness1, double thickness2, double[] angle, ref ShieldLineInputs angledLines)
        {
            try
            {
                // Folds each angle into the range 0 to 90, so the sine and cosine are never
                // negative; the quadrant of the raw angle then picks the signs and which of Y or Z
                // gets the cosine.
                double[] ang = new double[4];
                for (int j = 0; j < 4; j++)
                {
                    // An angle of exactly 0, a negative one, or one of 360 or more matches no
                    // branch, so its folded value stays at the array default of 0.
                    if (angle[j] > 0 && angle[j] < 90)
                        ang[j] = angle[j];
                    else if (angle[j] >= 90 && angle[j] < 180)
                        ang[j] = angle[j] - 90;
                    else if (angle[j] >= 180 && angle[j] < 270)
                        ang[j] = angle[j] - 180;
                    else if (angle[j] >= 270 && angle[j] < 360)
                        ang[j] = angle[j] - 270;
                }

                // The folded angles, not the raw ones, are what get stored back on angledLines.
                angledLines.Angle1 = ang[0];
                angledLines.Angle2 = ang[1];
                angledLines.Angle3 = ang[2];
                angledLines.Angle4 = ang[3];

                // Each quadrant block sets all four coordinates of SideLine1. If angle[0] falls in
                // no block, such as 0 or 360, SideLine1 keeps whatever values it already held.
                if (angle[0] >= 270 && angle[0] < 360)
                {
                    angledLines.SideLine1.StartY = -(Math.Cos(ang[0] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine1.StartZ = -(Math.Sin(ang[0] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine1.EndY = -(Math.Cos(ang[0] * (Math.PI / 180)) * radius);
                    angledLines.SideLine1.EndZ = -(Math.Sin(ang[0] * (Math.PI / 180)) * radius);
                }
                if (angle[0] >= 180 && angle[0] < 270)
                {
                    angledLines.SideLine1.StartZ = Math.Cos(ang[0] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine1.StartY = -(Math.Sin(ang[0] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine1.EndZ = Math.Cos(ang[0] * (Math.PI / 180)) * radius;
                    angledLines.SideLine1.EndY = -(Math.Sin(ang[0] * (Math.PI / 180)) * radius);
                }
                // Example: angle[0] = 120, radius = 10, thickness1 = 2 gives ang = 30, so Start =
                // (Y 10.39, Z 6) and End = (Y 8.66, Z 5).
                if (angle[0] >= 90 && angle[0] < 180)
                {
                    angledLines.SideLine1.StartY = Math.Cos(ang[0] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine1.StartZ = Math.Sin(ang[0] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine1.EndY = Math.Cos(ang[0] * (Math.PI / 180)) * radius;
                    angledLines.SideLine1.EndZ = Math.Sin(ang[0] * (Math.PI / 180)) * radius;

                }
                if (angle[0] > 0 && angle[0] < 90)
                {
                    angledLines.SideLine1.StartZ = -(Math.Cos(ang[0] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine1.StartY = Math.Sin(ang[0] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine1.EndZ = -(Math.Cos(ang[0] * (Math.PI / 180)) * radius);
                    angledLines.SideLine1.EndY = Math.Sin(ang[0] * (Math.PI / 180)) * radius;
                }

                // SideLine2 uses the same quadrant split as SideLine1, but with mirrored signs, so
                // for the same angle the two lines come out as reflections of each other.
                if (angle[1] > 0 && angle[1] < 90)
                {
                    angledLines.SideLine2.StartZ = -(Math.Cos(ang[1] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine2.StartY = -(Math.Sin(ang[1] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine2.EndZ = -(Math.Cos(ang[1] * (Math.PI / 180)) * radius);
                    angledLines.SideLine2.EndY = -(Math.Sin(ang[1] * (Math.PI / 180)) * radius);
                }
                if (angle[1] >= 90 && angle[1] < 180)
                {
                    angledLines.SideLine2.StartY = -(Math.Cos(ang[1] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine2.StartZ = Math.Sin(ang[1] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine2.EndY = -(Math.Cos(ang[1] * (Math.PI / 180)) * radius);
                    angledLines.SideLine2.EndZ = Math.Sin(ang[1] * (Math.PI / 180)) * radius;
                }
                if (angle[1] >= 180 && angle[1] < 270)
                {
                    angledLines.SideLine2.StartZ = Math.Cos(ang[1] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine2.StartY = Math.Sin(ang[1] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine2.EndZ = Math.Cos(ang[1] * (Math.PI / 180)) * radius;
                    angledLines.SideLine2.EndY = Math.Sin(ang[1] * (Math.PI / 180)) * radius;

                }
                if (angle[1] >= 270 && angle[1] < 360)
                {
                    angledLines.SideLine2.StartY = Math.Cos(ang[1] * (Math.PI / 180)) * (radius + thickness1);
                    angledLines.SideLine2.StartZ = -(Math.Sin(ang[1] * (Math.PI / 180)) * (radius + thickness1));
                    angledLines.SideLine2.EndY = Math.Cos(ang[1] * (Math.PI / 180)) * radius;
                    angledLines.SideLine2.EndZ = -(Math.Sin(ang[1] * (Math.PI / 180)) * radius);
                }

                // SideLine3 and SideLine4 repeat the pattern with thickness2 in place of
                // thickness1, each with its own sign layout per quadrant.
                if (angle[2] >= 180 && angle[2] < 270)
                {
                    angledLines.SideLine3.StartZ = -(Math.Cos(ang[2] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine3.StartY = -(Math.Sin(ang[2] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine3.EndZ = -(Math.Cos(ang[2] * (Math.PI / 180)) * radius);
                    angledLines.SideLine3.EndY = -(Math.Sin(ang[2] * (Math.PI / 180)) * radius);
                }
                if (angle[2] >= 270 && angle[2] < 360)
                {
                    angledLines.SideLine3.StartY = -(Math.Cos(ang[2] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine3.StartZ = Math.Sin(ang[2] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine3.EndY = -(Math.Cos(ang[2] * (Math.PI / 180)) * radius);
                    angledLines.SideLine3.EndZ = Math.Sin(ang[2] * (Math.PI / 180)) * radius;
                }
                if (angle[2] > 0 && angle[2] < 90)
                {
                    angledLines.SideLine3.StartZ = Math.Cos(ang[2] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine3.StartY = Math.Sin(ang[2] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine3.EndZ = Math.Cos(ang[2] * (Math.PI / 180)) * radius;
                    angledLines.SideLine3.EndY = Math.Sin(ang[2] * (Math.PI / 180)) * radius;

                }
                if (angle[2] >= 90 && angle[2] < 180)
                {
                    angledLines.SideLine3.StartY = Math.Cos(ang[2] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine3.StartZ = -(Math.Sin(ang[2] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine3.EndY = Math.Cos(ang[2] * (Math.PI / 180)) * radius;
                    angledLines.SideLine3.EndZ = -(Math.Sin(ang[2] * (Math.PI / 180)) * radius);
                }

                // Example: angle[3] = 30, radius = 10, thickness2 = 2 gives Start = (Z 10.39, Y
                // -6) and End = (Z 8.66, Y -5).
                if (angle[3] > 0 && angle[3] < 90)
                {
                    angledLines.SideLine4.StartZ = Math.Cos(ang[3] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine4.StartY = -(Math.Sin(ang[3] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine4.EndZ = Math.Cos(ang[3] * (Math.PI / 180)) * radius;
                    angledLines.SideLine4.EndY = -(Math.Sin(ang[3] * (Math.PI / 180)) * radius);
                }
                if (angle[3] >= 90 && angle[3] < 180)
                {
                    angledLines.SideLine4.StartY = -(Math.Cos(ang[3] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine4.StartZ = -(Math.Sin(ang[3] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine4.EndY = -(Math.Cos(ang[3] * (Math.PI / 180)) * radius);
                    angledLines.SideLine4.EndZ = -(Math.Sin(ang[3] * (Math.PI / 180)) * radius);
                }
                if (angle[3] >= 180 && angle[3] < 270)
                {
                    angledLines.SideLine4.StartZ = -(Math.Cos(ang[3] * (Math.PI / 180)) * (radius + thickness2));
                    angledLines.SideLine4.StartY = Math.Sin(ang[3] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine4.EndZ = -(Math.Cos(ang[3] * (Math.PI / 180)) * radius);
                    angledLines.SideLine4.EndY = Math.Sin(ang[3] * (Math.PI / 180)) * radius;
                }
                if (angle[3] >= 270 && angle[3] <= 360)
                {
                    // At 360 the folded angle would be 0, so it is forced to 90. With radius 10
                    // and thickness2 2 this gives Start = (Y about 0, Z 12) and End = (Y about 0,
                    // Z 10).
                    if (angle[3] == 360)
                        ang[3] = 90;
                    angledLines.SideLine4.StartY = Math.Cos(ang[3] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine4.StartZ = Math.Sin(ang[3] * (Math.PI / 180)) * (radius + thickness2);
                    angledLines.SideLine4.EndY = Math.Cos(ang[3] * (Math.PI / 180)) * radius;
                    angledLines.SideLine4.EndZ = Math.Sin(ang[3] * (Math.PI / 180)) * radius;
                }

            }
            catch
            {
                // An exception here, such as an angle array shorter than four, leaves angledLines
                // partly filled and records an error only if no message exists yet.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(225, "Error in LoadLineData"));
                }
            }
        }
        /// <summary>
        /// Returns the position of each shield, measured from one end of the width. With locateBy
        /// 1, positions are placed around the middle, width/2. With locateBy 2, they are measured
        /// in from each end by multiWidth/2 plus distance. For four or more shields, locateBy and
        /// multiWidth are ignored.
        /// </summary>
        public double[] ShieldMultiPosition(double width, double qty, double locateBy, double distance, double multiWidth)
        {
            // Convert.ToInt64 rounds qty to the nearest whole number, and the array is built
            // before the try, so a negative qty throws straight to the caller. Entries that no
            // branch sets stay 0.
            double[] spacing = new double[Convert.ToInt64(qty)];
            try
            {
                StringBuilder erstr = new StringBuilder();
                // Example with width 100: locateBy 1 and distance 10 gives 40; locateBy 2 with
                // multiWidth 20 and distance 5 gives 15. A locateBy other than 1 or 2 leaves 0.
                if (qty == 1)
                {
                    if (locateBy == 1 && distance == 0)
                        spacing[0] = width / 2;
                    else if (locateBy == 1 && distance != 0)
                        spacing[0] = width / 2 - distance;
                    else if (locateBy == 2 && distance == 0)
                        spacing[0] = multiWidth / 2;
                    else if (locateBy == 2 && distance != 0)
                        spacing[0] = multiWidth / 2 + distance;
                }
                // Example with width 100: locateBy 1 and distance 10 gives 45 and 55; locateBy 2
                // with multiWidth 20 and distance 5 gives 15 and 85.
                if (qty == 2)
                {
                    if (locateBy == 1 && distance != 0)
                    {
                        spacing[0] = width / 2 - distance / 2;
                        spacing[1] = width / 2 + distance / 2;
                    }
                    else if (locateBy == 2 && distance == 0)
                    {
                        spacing[0] = multiWidth / 2;
                        spacing[1] = width - (multiWidth / 2);
                    }
                    else if (locateBy == 2 && distance != 0)
                    {
                        spacing[0] = multiWidth / 2 + distance;
                        spacing[1] = width - (multiWidth / 2 + distance);
                    }
                    else
                    {
                        // This branch is reached with locateBy 1 and distance 0, or with any other
                        // locateBy. Both shields are stacked at the middle and a warning is
                        // queued.
                        spacing[0] = width / 2;
                        spacing[1] = width / 2;
                        erstr.Append(SmartPartLocalizer.GetString(126, "You should not pass a Qty of 2 located by center with a distance of zero"));
                    }
                }
                // Three shields keep the middle one at width/2. Example: width 100, locateBy 1,
                // distance 10 gives 40, 50 and 60.
                if (qty == 3)
                {
                    if (locateBy == 1 && distance != 0)
                    {
                        spacing[0] = width / 2 - distance;
                        spacing[1] = width / 2;
                        spacing[2] = width / 2 + distance;
                    }
                    else if (locateBy == 2 && distance == 0)
                    {
                        spacing[0] = multiWidth / 2;
                        spacing[1] = width / 2;
                        spacing[2] = width - (multiWidth / 2);
                    }
                    else if (locateBy == 2 && distance != 0)
                    {
                        spacing[0] = multiWidth / 2 + distance;
                        spacing[1] = width / 2;
                        spacing[2] = width - (multiWidth / 2 + distance);
                    }
                    else
                    {
                        spacing[0] = width / 2;
                        spacing[1] = width / 2;
                        spacing[2] = width / 2;
                        erstr.Append(SmartPartLocalizer.GetString(127, "You should not have a Quantity of 3 located by center with a distance of zero"));
                    }
                }
                // Four or more shields are spaced evenly by distance and centred on width/2. The
                // first position is worked out so the group is symmetric, and each later one adds
                // distance.
                if (qty > 3)
                {
                    if (distance > 0)
                    {
                        int i = 1;
                        double tempspacing = 0;
                        double loopspacing = 0;
                        // Even example: qty 4, width 100, distance 10 gives 50 - 5 - 10 = 35, so
                        // 35, 45, 55, 65. Odd example: qty 5 gives 50 - 20 = 30, so 30 through 70.
                        if (qty % 2 == 0)
                            loopspacing = width / 2 - distance / 2 - ((qty / 2) - 1) * distance;
                        else
                            loopspacing = width / 2 - ((qty - 1) / 2) * distance;
                        spacing[0] = loopspacing;
                        tempspacing = loopspacing;
                        for (i = 1; i <= qty - 1; i++)
                        {
                            spacing[i] = tempspacing + distance;
                            tempspacing += distance;
                        }
                        // The positions are still returned when the span exceeds the width; they
                        // may then fall below 0 or beyond the width, and only a warning is added.
                        if ((qty - 1) * distance > width)
                            erstr.Append(SmartPartLocalizer.GetString(128, "The Width is too small for the distance and Quantity"));
                    }
                    else
                    {
                        // With no positive distance, every position stays 0.
                        erstr.Append(SmartPartLocalizer.GetString(129, "There should be a distance greater than zero"));
                    }
                }
                // Warnings replace any message already set, whereas the catch blocks only fill an
                // empty one.
                if (erstr.Length != 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, erstr.ToString());
                }
                return spacing;
            }
            catch
            {
                // Returns whatever positions were filled before the failure, with the rest left at
                // 0.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(226, "Error in ShieldMultiPosition"));
                }
                return spacing;
            }
        }

        /// <summary>
        /// Adds eleven rod inputs at consecutive indices starting at startIndex, in the exact order
        /// LoadRod1Data reads them. The end-type inputs are built with 1 where the others use 0.
        /// </summary>
        public void AddRod1Inputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "RodDiameter", "RodDiameter", 0, false));
                // Pre-increment inside the call means each input takes the next index. Example:
                // startIndex 5 places RodDiameter at 5 and Length1 at 15.
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length", "Length", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "RodEnd1Type", "RodEnd1Type", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "RodEnd2Type", "RodEnd2Type", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "RodCenterType", "RodCenterType", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Offset1", "Offset1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness1", "Thickness1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Diameter1", "Diameter1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "OverLength1", "OverLength1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "OverLength2", "OverLength2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length1", "Length1", 0, false));
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(230, "Error in adding Rod inputs"));
                }
            }
            // endIndex is the index of the last input added, not the next free one, so the next
            // block of inputs would start at endIndex + 1. After a failure it holds the index
            // reached at that point.
            endIndex = startIndex;
        }

        /// <summary>
        /// Appends five named outputs in a fixed order; unlike the inputs, they carry no index.
        /// </summary>
        public void AddRod1Outputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("RodROD", "RodROD"));
                additionalOutputs.Add(new OutputDefinition("RodEndType1", "RodEndType1"));
                additionalOutputs.Add(new OutputDefinition("RodEndType2", "RodEndType2"));
                additionalOutputs.Add(new OutputDefinition("RodCenterType1", "RodCenterType1"));
                additionalOutputs.Add(new OutputDefinition("RodCenterType2", "RodCenterType2"));
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(231, "Error in AddRod1Outputs"));
                }
            }
        }

        /// <summary>
        /// Reads the eleven rod inputs back from the same indices AddRod1Inputs used, so it must be
        /// given the same startIndex that was passed there.
        /// </summary>
        public Rod1Inputs LoadRod1Data(int startIndex)
        {
            Rod1Inputs rodInputs = new Rod1Inputs();
            try
            {
                rodInputs.rodDiameter = this.GetDoubleInputValue(startIndex);
                rodInputs.length = this.GetDoubleInputValue(startIndex += 1);
                // The three type values are stored as doubles and cast to int, which truncates
                // toward zero, so 2.9 becomes 2.
                rodInputs.rodEnd1Type = (int)this.GetDoubleInputValue(startIndex += 1);
                rodInputs.rodEnd2Type = (int)this.GetDoubleInputValue(startIndex += 1);
                rodInputs.rodCenterType = (int)this.GetDoubleInputValue(startIndex += 1);

                rodInputs.offset1 = this.GetDoubleInputValue(startIndex += 1);
                rodInputs.thickness1 = this.GetDoubleInputValue(startIndex += 1);
                rodInputs.diameter1 = this.GetDoubleInputValue(startIndex += 1);
                rodInputs.overLength1 = this.GetDoubleInputValue(startIndex += 1);
                rodInputs.overLength2 = this.GetDoubleInputValue(startIndex += 1);
                rodInputs.length1 = this.GetDoubleInputValue(startIndex += 1);
            }
            catch
            {
                // On failure, the returned object holds the fields read so far; the rest keep what
                // the new Rod1Inputs started with.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(232, "Error in loading Rod1 data"));
                }
            }
            return rodInputs;
        }
    }
}
