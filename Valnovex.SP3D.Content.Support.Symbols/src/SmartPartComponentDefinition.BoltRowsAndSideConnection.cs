namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System;
    using System.Text;

    /// <summary>
    /// The hanger component custom symbol definition.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Loads bolts based on a 2d array
        /// </summary>
        /// <param name="width">Seat width</param>                                
        /// <param name="boltRows"> P1 by P1, P2 by P1, P3 by P1, P1 by P2, P2 by P2, P3 by P2 in a single array</param>
        /// <param name="pindiameter">Bolt Diameter</param>
        /// <param name="pinLength">Bolt Length</param>
        /// <param name="angle1">Bracket Type (1790) = 0 degrees, (1660&1670) = 90 degrees</param>
        /// <param name="rotAngle">Rotation around the X axis</param>
        public void AddBoltRows(double width,
                                             string[] boltRows,
                                             double pindiameter,
                                             double pinLength,
                                             double angle1,
                                             OutputDictionary outputs,
                                             string outputName,
                                             double rotAngle = 0.00, bool isRaiser = false)
        {
            try
            {
                double totalPipeRows = 0.0;
                double totalPlateRows = 0.0;
                int j = 0;
                 
                totalPipeRows = GetNumRows(Convert.ToDouble(boltRows[1]), Convert.ToDouble(boltRows[9]), Convert.ToDouble(boltRows[17]));
                totalPlateRows = GetNumRows(Convert.ToDouble(boltRows[5]), Convert.ToDouble(boltRows[13]), Convert.ToDouble(boltRows[21]));
                
                // Each row is guarded by its own quantity, so a later row with a positive quantity
                // is still created when an earlier row is empty.
                for (j = 0; j < 3; j++)
                {
                    // Row numbers are passed as doubles, and 1.00 becomes "1" when appended to a
                    // string. With outputName "Seat", the bolts of this row are named
                    // "Seatbolt10", "Seatbolt11" and so on.
                    if (j == 0 && Convert.ToDouble(boltRows[1]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[1]), Convert.ToDouble(boltRows[2]), Convert.ToDouble(boltRows[3]), pindiameter, pinLength, Convert.ToDouble(boltRows[0]), 0.00, 1.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                    if (j == 1 && Convert.ToDouble(boltRows[9]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[9]), Convert.ToDouble(boltRows[10]), Convert.ToDouble(boltRows[11]), pindiameter, pinLength, Convert.ToDouble(boltRows[8]), 0.00, 3.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                    if (j == 2 && Convert.ToDouble(boltRows[17]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[17]), Convert.ToDouble(boltRows[18]), Convert.ToDouble(boltRows[19]), pindiameter, pinLength, Convert.ToDouble(boltRows[16]), 0.00, 5.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                }

                for (j = 0; j < 3; j++)
                {
                    // The second set of rows uses angle1, so these bolts can be tilted, while the
                    // first set is always drawn straight along Y at angle 0.
                    if (j == 0 && Convert.ToDouble(boltRows[5]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[5]), Convert.ToDouble(boltRows[6]), Convert.ToDouble(boltRows[7]), pindiameter, pinLength, Convert.ToDouble(boltRows[4]), angle1, 2.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                    if (j == 1 && Convert.ToDouble(boltRows[13]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[13]), Convert.ToDouble(boltRows[14]), Convert.ToDouble(boltRows[15]), pindiameter, pinLength, Convert.ToDouble(boltRows[12]), angle1, 4.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                    if (j == 2 && Convert.ToDouble(boltRows[21]) > 0)
                        AddBoltsByRow(width, Convert.ToDouble(boltRows[21]), Convert.ToDouble(boltRows[22]), Convert.ToDouble(boltRows[23]), pindiameter, pinLength, Convert.ToDouble(boltRows[20]), angle1, 6.00, outputs, outputName + "bolt", "Bolts", rotAngle, isRaiser, 0.00);
                }

            }
            catch
            {
                // Only the first error is kept; a message already set, including a warning from
                // MultiPosition, is left in place.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(123, "Error in AddBoltRows"));
                }
            }
        }

        /// <summary>
        /// Gets the number of rows
        /// </summary>
        /// <param name="row1">Row number = 0>?<0
        /// 0-none
        /// 1-one row
        /// 2-two rows
        /// 3-three rows</param>
        /// <param name="row2">Row number</param>
        /// <param name="row3">Row number</param>
        public double GetNumRows(double row1, double row2, double row3)
        {
            // Counts how many of the three quantities are positive. Zero or negative quantities
            // are not counted, so the result is between 0 and 3; for example (2, 0, 4) gives 2.
            double totalRows = 0.0;
            if (row1 > 0)
            {
                totalRows = totalRows + 1;
            }

            if (row2 > 0)
            {
                totalRows = totalRows + 1;
            }

            if (row3 > 0)
            {
                totalRows = totalRows + 1;
            }

            return totalRows;
        }

        /// <summary>
        /// Draws one row of qty cylindrical bolts of diameter pinDiameter and length pinLength,
        /// spread along X across the seat width. offset is the distance of the bolt from the X
        /// axis, and angle1, in degrees, chooses the bolt's direction around that axis. Each
        /// cylinder is added under outputName + row + index, and those names are used afterwards to
        /// apply rotAngle and the raiser turn to exactly this row.
        /// </summary>
        public void AddBoltsByRow(double width,
                                double qty,
                                double locateBy,
                                double distance, 
                                double pinDiameter,
                                double pinLength,
                                double offset,
                                double angle1, 
                                double row,
                                OutputDictionary outputs, 
                                string outputName,
                                string name = "None",
                                double rotAngle = 0.00,
                                bool isRaiser = false,
                                double zOffset = 0.00)
        {
            try
            {
                double totalDeg = 0.00;
                double halfDeg = 0.00;
                double totalShift = 0.00;
                double startx = 0.00;
                double starty = 0.00;
                double endx = 0.00;
                double endy = 0.00;
                // One helper is reused for every bolt, and its ActivePosition and orientation are
                // set again before each cylinder is created.
                Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                
                // halfDeg is half the angle the bolt's length subtends when seen from the X axis
                // at distance offset. With pinLength 100 and offset 50 it is atan(50/50) = 45
                // degrees. An offset of zero gives an infinite ratio in double arithmetic, and so
                // 90 degrees rather than an exception.
                halfDeg = (Math.Atan((pinLength / 2) / offset) * 180 / Math.PI);
                // For an oblique angle1, totalShift is the start angle of that arc in a local
                // quadrant frame; with angle1 30 and halfDeg 45 it is 90 - 75 = 15. Exact quarter
                // values leave it at 0, but those are drawn by the axis-aligned branches below,
                // which do not use it.
                if (angle1 > 0 && angle1 < 90)
                    totalShift = 90 - (angle1 + halfDeg);
                else if (angle1 > 90 && angle1 < 180)
                    totalShift = angle1 - 90 - halfDeg;
                else if (angle1 > 180 && angle1 < 270)
                    totalShift = 270 - (angle1 + halfDeg);
                else if (angle1 > 270 && angle1 < 360)
                    totalShift = angle1 - 270 - halfDeg;

                // The arc end lies 2 * halfDeg past its start; for example 15 + 90 = 105 degrees.
                totalDeg = halfDeg * 2 + totalShift;

                // hyp is the distance from the X axis to either end of the bolt, about 70.71 for
                // the 100 by 50 example, so the start and end points both lie on a circle of that
                // radius.
                double hyp = Math.Sqrt(offset * offset + (pinLength / 2) * (pinLength / 2));

                // Polar to Cartesian conversion in the local frame: 15 degrees gives about (68.30,
                // 18.30) and 105 degrees about (-18.30, 68.30).
                startx = Math.Cos(totalShift*Math.PI/180) * hyp;
                starty = Math.Sin(totalShift*Math.PI/180) * hyp;
                endx = Math.Cos(totalDeg * Math.PI / 180) * hyp;
                endy = Math.Sin(totalDeg * Math.PI / 180) * hyp;

                // Convert.ToInt64 rounds a fractional qty to a whole number, while the loops below
                // compare the index with qty - 1 as a double, so qty is expected to be whole.
                double[] multiPositions = new double[Convert.ToInt64(qty)];

                int valueCount = 0;
                for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                {
                    // Each element comes from a new MultiPosition call with the same arguments, so
                    // the same positions are returned each time and any warning is set again once
                    // per bolt. pinDiameter is passed as the hole width used for edge-located
                    // positions.
                    multiPositions[valueCount] = MultiPosition(width, qty, locateBy, distance, pinDiameter)[valueCount];
                }

                Vector line1, oriVec;
                // At exactly 0 degrees, each bolt runs along +Y from -pinLength/2 to +pinLength/2,
                // shifted by zOffset, at Z = offset. Positions from MultiPosition are measured
                // from one seat edge, so subtracting width/2 centres them on the origin; with
                // width 200, a position of 100 lands at X = 0.
                if (angle1 == 0)
                {
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        line1 = new Position(-width / 2 + multiPositions[valueCount], pinLength / 2 + zOffset, offset).Subtract(new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, offset));
                        oriVec = line1.GetOrthogonalVector();
                        oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, offset);
                        oHelper.SetOrientation(line1, oriVec);
                        Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                        outputs.Add(outputName + row + valueCount, cyl);
                    }
                }
                else if (angle1 > 179.9999 && angle1 < 180.0001)
                {
                    // At 180 degrees, tested with a 0.0001 tolerance, the bolts are the same
                    // Y-directed bolts as at 0 degrees, mirrored to Z = -offset.
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        line1 = new Position(-width / 2 + multiPositions[valueCount], pinLength / 2 + zOffset, -offset).Subtract(new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, -offset));
                        oriVec = line1.GetOrthogonalVector();
                        oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, -offset);
                        oHelper.SetOrientation(line1, oriVec);
                        Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                        outputs.Add(outputName + row + valueCount, cyl);
                    }
                }
                else if (angle1 > 89.9999 && angle1 < 90.0001)
                {
                    // At 90 degrees the bolts run along Z, centred on zOffset, at Y = -offset.
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        line1 = new Position(-width / 2 + multiPositions[valueCount], -offset, pinLength / 2 + zOffset).Subtract(new Position(-width / 2 + multiPositions[valueCount], -offset, -pinLength / 2 + zOffset));
                        oriVec = line1.GetOrthogonalVector();
                        oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -offset, -pinLength / 2 + zOffset);
                        oHelper.SetOrientation(line1, oriVec);
                        Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                        outputs.Add(outputName + row + valueCount, cyl);
                    }
                }
                else if (angle1 > 269.9999 && angle1 < 270.0001)
                {
                    // At 270 degrees the bolts run along Z as at 90 degrees, but at Y = +offset.
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        line1 = new Position(-width / 2 + multiPositions[valueCount], offset, pinLength / 2 + zOffset).Subtract(new Position(-width / 2 + multiPositions[valueCount], offset, -pinLength / 2 + zOffset));
                        oriVec = line1.GetOrthogonalVector();
                        oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], offset, -pinLength / 2 + zOffset);
                        oHelper.SetOrientation(line1, oriVec);
                        Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                        outputs.Add(outputName + row + valueCount, cyl);
                    }
                }
                else if (angle1 > 359.9999 && angle1 < 360.0001)
                {
                    // 360 degrees repeats the 0-degree geometry.
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        line1 = new Position(-width / 2 + multiPositions[valueCount], pinLength / 2 + zOffset, offset).Subtract(new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, offset));
                        oriVec = line1.GetOrthogonalVector();
                        oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -pinLength / 2 + zOffset, offset);
                        oHelper.SetOrientation(line1, oriVec);
                        Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                        outputs.Add(outputName + row + valueCount, cyl);
                    }
                }
                else
                {
                    // Any other angle is drawn from the start and end points computed above, with
                    // the signs of the Y and Z components picked by quadrant. Negative angles and
                    // angles past 360 match no inner branch, so no cylinder is added for them.
                    for (valueCount = 0; valueCount <= qty - 1; valueCount++)
                    {
                        if (angle1 > 0 && angle1 < 90)
                        {
                            line1 = new Position(-width / 2 + multiPositions[valueCount], -endy, endx).Subtract(new Position(-width / 2 + multiPositions[valueCount], -startx, starty));
                            oriVec = line1.GetOrthogonalVector();
                            oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -startx, starty);
                            oHelper.SetOrientation(line1, oriVec);
                            Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                            outputs.Add(outputName + row + valueCount, cyl);
                        }
                        else if (angle1 > 90 && angle1 < 180)
                        {
                            line1 = new Position(-width / 2 + multiPositions[valueCount], -endy, -endx).Subtract(new Position(-width / 2 + multiPositions[valueCount], -startx, -starty));
                            oriVec = line1.GetOrthogonalVector();
                            oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], -startx, -starty);
                            oHelper.SetOrientation(line1, oriVec);
                            Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                            outputs.Add(outputName + row + valueCount, cyl);
                        }
                        else if (angle1 > 180 && angle1 < 270)
                        {
                            line1 = new Position(-width / 2 + multiPositions[valueCount], endy, -endx).Subtract(new Position(-width / 2 + multiPositions[valueCount], startx, -starty));
                            oriVec = line1.GetOrthogonalVector();
                            oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], startx, -starty);
                            oHelper.SetOrientation(line1, oriVec);
                            Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                            outputs.Add(outputName + row + valueCount, cyl);
                        }
                        else if (angle1 > 270 && angle1 < 360)
                        {
                            line1 = new Position(-width / 2 + multiPositions[valueCount], endy, endx).Subtract(new Position(-width / 2 + multiPositions[valueCount], startx, starty));
                            oriVec = line1.GetOrthogonalVector();
                            oHelper.ActivePosition = new Position(-width / 2 + multiPositions[valueCount], startx, starty);
                            oHelper.SetOrientation(line1, oriVec);
                            Projection3d cyl = oHelper.CreateCylinder(null, pinDiameter / 2, line1.Length);
                            outputs.Add(outputName + row + valueCount, cyl);
                        }
                    }
                }

                Geometry3d oSurface;
                // Index 0 stays null and names start at index 1, so the transform loops below
                // begin at 1 and skip null entries; with qty 3 the array holds a null and three
                // names.
                string[] symbolSurfCodes = new string[(int)qty + 1];

                for (valueCount = 0; valueCount <= (int)qty -1; valueCount++)
                    symbolSurfCodes[valueCount + 1] = outputName + row + valueCount;

                Matrix4X4 oTransMat = new Matrix4X4();

                // rotAngle goes to the same Rotate call that takes Math.PI / 2 for a quarter turn
                // below, so it is in radians; a value of zero skips this step.
                if (rotAngle != 0)
                {
                    oTransMat.Rotate(rotAngle, new Vector(1, 0, 0));
                    // apply this transform to selected surfaces of the symbol
                    for (int index = 1; index < symbolSurfCodes.Length; index++)
                    {
                        if (symbolSurfCodes[index] != null)
                        {
                            oSurface = (Geometry3d)outputs[symbolSurfCodes[index]];
                            oSurface.Transform(oTransMat);
                        }
                    }
                }
                // The raiser turn is a separate quarter turn about Y, applied after the X
                // rotation. A fresh matrix is needed so that rotAngle is not applied a second
                // time. Swapping the two steps would give a different result, because rotations
                // about different axes do not commute.
                if (isRaiser)
                {
                    oTransMat = new Matrix4X4();
                    oTransMat.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    for (int index = 1; index < symbolSurfCodes.Length; index++)
                    {
                        if (symbolSurfCodes[index] != null)
                        {
                            oSurface = (Geometry3d)outputs[symbolSurfCodes[index]];
                            oSurface.Transform(oTransMat);
                        }
                    }
                }
            }
            catch
            {
                // As in AddBoltRows, an existing message is kept. Cylinders added to outputs
                // before a failure stay there.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(124, "Error in AddBoltByRow"));
                }           
            }       
        }

        /// <summary>
        /// Orientates multiple bolts
        /// </summary>
        /// <param name="width">Width of Seat</param>
        /// <param name="qty">Quantity</param>
        /// <param name="locateBy">
        /// 1-center
        /// 2-edge
        /// 3-total width of pin holes up to 10 bolts
        /// </param>
        /// <param name="distance">Distance from edge or distance of total 10 pins.  If a quantity if 3, then this is the distance between pins</param>
        /// <param name="multiWidth">Width of the multi position holes</param>
        /// <returns>Returns an array of the Z axis position of each pin hole</returns>
        public double[] MultiPosition(double width,
                                     double qty,
                                     double locateBy, 
                                     double distance,
                                     double multiWidth)
        {
            // The array is sized before the try block, so it can still be returned when an error
            // is caught. With qty 0 it is empty and none of the cases below apply.
            double[] multiPos = new double[Convert.ToInt64(qty)];
            try
            {
                StringBuilder warnings = new StringBuilder();
                // Positions are measured from one seat edge, from 0 to width. locateBy 1 centres
                // the bolt, moving it by distance toward 0 if a distance is set. locateBy 2 puts
                // it on the edge; with a distance, it puts the hole edge that far from the seat
                // edge, so multiWidth 20 and distance 15 give 25. Other locateBy values leave 0.
                if (qty == 1)
                {
                    if (locateBy == 1 && distance == 0)
                        multiPos[0] = width / 2;
                    else if (locateBy == 1 && distance != 0)
                        multiPos[0] = width / 2 - distance;
                    else if (locateBy == 2 && distance == 0)
                        multiPos[0] = 0;
                    else if (locateBy == 2 && distance != 0)
                        multiPos[0] = (multiWidth / 2 + distance);
                }
                // Centred pairs are spaced by distance, so width 200 and distance 60 give 70 and
                // 130. Edge pairs are mirrored, so multiWidth 20 and distance 15 give 25 and 175.
                if (qty == 2)
                {
                    if (locateBy == 1 && distance != 0)
                    {
                        multiPos[0] = width / 2 - distance / 2;
                        multiPos[1] = width / 2 + distance / 2;
                    }
                    else if (locateBy == 2 && distance == 0)
                    {
                        multiPos[0] = 0;
                        multiPos[1] = width;
                    }
                    else if (locateBy == 2 && distance != 0)
                    {
                        multiPos[0] = (multiWidth / 2 + distance);
                        multiPos[1] = width - (multiWidth / 2 + distance);
                    }
                    else
                    {
                        // Centred with zero distance, or any other locateBy, stacks both bolts at
                        // the middle and records a warning.
                        multiPos[0] = width / 2;
                        multiPos[1] = width / 2;
                        warnings.Append(SmartPartLocalizer.GetString(126, "You should not pass a Qty of 2 located by center with a distance of zero"));
                    }
                    
                }
                // Three bolts keep the middle one at width/2. Centred spacing of 60 on width 200
                // gives 40, 100 and 160, and the edge cases mirror the outer two as for a pair.
                if (qty == 3)
                {
                    if (locateBy == 1 && distance != 0)
                    {
                        multiPos[0] = width / 2 - distance;
                        multiPos[1] = width / 2;
                        multiPos[2] = width / 2 + distance;
                    }
                    else if (locateBy == 2 && distance == 0)
                    {
                        multiPos[0] = 0;
                        multiPos[1] = width / 2;
                        multiPos[2] = width;
                    }
                    else if (locateBy == 2 && distance != 0)
                    {
                        multiPos[0] = (multiWidth / 2 + distance);
                        multiPos[1] = width / 2;
                        multiPos[2] = width - (multiWidth / 2 + distance);
                    }
                    else
                    {
                        // Same fallback as for two bolts: all three sit at the middle, with a
                        // warning.
                        multiPos[0] = width / 2;
                        multiPos[1] = width / 2;
                        multiPos[2] = width / 2;
                        warnings.Append(SmartPartLocalizer.GetString(127, "You should not have a Quantity of 3 located by center with a distance of zero"));
                    }
                }
                // Beyond three bolts, locateBy is ignored and the bolts are centred with equal
                // spacing of distance.
                if (qty > 3)
                {
                    if (distance > 0)
                    {
                        int ori = 1;
                        double nextBolt = 0;
                        double boltPos = 0;
                        // The first bolt sits half the span left of centre. An even count of 4
                        // with width 200 and distance 40 gives 100 - 20 - 40 = 40, then 80, 120
                        // and 160. An odd count of 5 gives 100 - 2 * 40 = 20, then 60, 100, 140
                        // and 180.
                        if (qty % 2 == 0)
                            boltPos = width / 2 - distance / 2 - (qty/2 - 1) * distance;
                        else
                            boltPos = width / 2 - ((qty - 1) / 2) * distance;

                        multiPos[0] = boltPos;
                        nextBolt = boltPos;
                        for (ori = 1; ori <= qty - 1; ori++)
                        {
                            multiPos[ori] = nextBolt + distance;
                            nextBolt = nextBolt + distance;
                        }
                        // The span between the outer bolt centres plus one hole width must fit the
                        // seat. For 5 bolts at 40 with holes of 20 this is 180, within a width of
                        // 200, so no warning is raised.
                        if ((qty - 1) * distance + multiWidth > width)
                            warnings.Append(SmartPartLocalizer.GetString(128, "The Width is too small for the distance and Quantity"));                            
                    }
                    else
                    {
                        // With zero or negative distance, the positions stay at 0 and only a
                        // warning is recorded.
                        warnings.Append(SmartPartLocalizer.GetString(129, "There should be a distance greater than zero"));
                    }
                }
                // Unlike the error paths, a warning replaces any message already set.
                if (warnings.Length != 0)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, warnings.ToString());
                }
                return multiPos;
            }
            catch
            {
                // Only the first error is kept, and the partly filled array is still returned so
                // the caller can carry on.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(125, "Error in MultiPosition"));
                }
                return multiPos;
            }           
        }

        /// <summary>
        /// Creates the side connection nut
        /// </summary>
        /// <param name="diameter1">Nut diameter</param>
        /// <param name="thickness1">Plate thickness</param>
        /// <param name="thickness3">Nut thickness</param>
        /// <param name="width5">Width of the nut</param>
        /// <param name="x">Z</param>
        /// <param name="y">X</param>
        /// <param name="shapeType">1-hexagonal 2-square 3-circle</param>
        /// <param name="rotAngle">Angle in radians</param>
        public void CreateSideConnection(double diameter1,
                                     double thickness1,
                                     double thickness3,
                                     double width5,
                                     double width6,
                                     double x,
                                     double y,
                                     double z,
                                     long shapeType,
                                     double rotAngle,
                                     OutputDictionary outputs,
                                     string outputName,
                                     bool isRaiser = false)
        {
            try
            {
                double a = 0.00;
                double c = 0.00;
                // The nut meets a round surface of radius R = diameter1/2 + thickness1. a is the
                // distance from the centre to a chord of length width5, and c is the height of the
                // arc above that chord. With diameter1 100, thickness1 10 and width5 60, R is 60,
                // a is about 51.96 and c is about 8.04. If width5/2 exceeds R, the square root
                // gives NaN rather than an exception.
                if (diameter1 != 0)
                {
                    a = Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - width5 / 2 * (width5 / 2));
                    c = diameter1 / 2 + thickness1 - a;
                }
                else
                {
                    // With no diameter, the nut is not moved away from the origin and its length
                    // is just thickness3.
                    a = 0.00;
                    c = 0.00;
                }

                NutInputs oInputs;
                oInputs.ShapeType = Convert.ToInt32(shapeType);
                oInputs.ShapeWidth1 = width5;
                oInputs.ShapeWidth2 = width6;
                // Lengthening the nut by c lets it reach from the chord line at a to the curved
                // surface.
                oInputs.ShapeLength = thickness3 + c;
                
                Matrix4X4 transMat = new Matrix4X4();
                // Each shape gets its own orientation matrix. shapeType values other than 1, 2 and
                // 3 match no case, so no nut is added.
                switch (shapeType)
                {
                    case 1: // hex
                        // For a raiser the nut is moved out along X by a, otherwise along Y; the
                        // Rotate calls before the origin set the nut's orientation.
                        if (isRaiser)
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                            transMat.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                            transMat.Origin = new Position(a, 0, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        else
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                            transMat.Rotate(Math.PI, new Vector(0, 0, 1));
                            transMat.Origin = new Position(0, a, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        break;
                    case 2: // square
                        if (width6 == 0)
                            width6 = width5;

                        if (isRaiser)
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(3 * Math.PI / 2, new Vector(0, 1, 0));
                            transMat.Origin = new Position(a, 0, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        else
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(3 * Math.PI / 2, new Vector(1, 0, 0));
                            transMat.Origin = new Position(0, a, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        break;
                    case 3: // circle
                        if (isRaiser)
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(Math.PI, new Vector(0, 0, 1));
                            transMat.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            transMat.Origin = new Position(a, 0, 0);
                            transMat.Origin = new Position(a, 0, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        else
                        {
                            transMat = new Matrix4X4();
                            transMat.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                            transMat.Rotate(Math.PI, new Vector(0, 0, 1));
                            transMat.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            transMat.Origin = new Position(0, a, 0);
                            AddNut(oInputs, transMat, outputs, outputName + "Nut");
                        }
                        break;
                }

                Matrix4X4 oTransMat;
                Geometry3d oSurface;

                // This runs after AddNut, because the nut must already be in outputs under
                // outputName + "Nut" to be looked up and rotated about X by rotAngle radians.
                // Unlike AddBoltsByRow there is no extra raiser turn here; the placement matrices
                // above already handle the raiser case.
                if (rotAngle != 0)
                {
                    oTransMat = new Matrix4X4();
                    oTransMat.Rotate(rotAngle, new Vector(1, 0, 0));
                    oSurface = (Geometry3d)outputs[outputName + "Nut"];
                    oSurface.Transform(oTransMat);
                }

            }
            catch
            {
                // The first error message is kept, as in the other methods.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(132, "Error in CreateSideConnection"));
                }
            }
        }
    }
}
