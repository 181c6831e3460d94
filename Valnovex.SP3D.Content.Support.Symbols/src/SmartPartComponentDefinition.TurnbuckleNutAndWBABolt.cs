using System;
using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle.Services;
using Valnovex.SP3D.Support.Middle;
namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    ///  PlantSmartpart class object.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Builds a centre tube, two end nuts and two optional side blocks along the local z axis,
        /// then moves them by matrix. rodTakeOut and Opening1 set the z positions of the tube and
        /// nuts.
        /// </summary>
        public void AddTurnbuckle(TurnbuckleInputs turnbuckle, double rodTakeOut, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                // Names of the outputs added here, read back by the final transform loop.
                string[] outputNames = new string[10];
                // The counter is incremented before each store, so slot 0 is never used. At most
                // five names are stored: tube, two nuts and two side blocks.
                int outputCounter = 0;
                bool nullBody = true;
                bool nullSides = true;

                SymbolGeometryHelper oHelper = new SymbolGeometryHelper();

                // Starts the tube at z = -rodTakeOut - (Opening1 - rodTakeOut)/2 along +z. With
                // Opening1 = 100 and rodTakeOut = 60 it starts at z = -80, and its length of 100
                // reaches z = 20, so the tube is centred on z = -rodTakeOut/2 = -30.
                oHelper.ActivePosition = new Position(0.0, 0.0, -rodTakeOut - (turnbuckle.Opening1 - rodTakeOut) / 2.0);
                oHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                // Without a positive diameter and opening no tube is built, and nullBody stays
                // true.
                if (turnbuckle.Diameter1 > 0.0 && turnbuckle.Opening1 > 0)
                {
                    BusinessObject centerTube = oHelper.CreateCylinder(null, turnbuckle.Diameter1 / 2.0, turnbuckle.Opening1);
                    outputs.Add(outputName + "CenterTube", centerTube);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "CenterTube";
                    nullBody = false;
                }
                Matrix4X4 nutMatrix = new Matrix4X4();
                // Nut1 starts at the tube's upper end, z = 20 in the example above, and extends
                // away from the tube.
                nutMatrix.Origin = new Position(0.0, 0.0, (turnbuckle.Opening1 - rodTakeOut) / 2.0);
                AddNut(turnbuckle.Nut, nutMatrix, outputs, outputName + "Nut1");
                // Same test AddNut applies before building any shape, so a nut name is only noted
                // when AddNut had a size to build from.
                if (turnbuckle.Nut.ShapeWidth1 > 0.0 && turnbuckle.Nut.ShapeLength != 0.0)
                {
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "Nut1";
                }
                // Nut2 is shifted down by its own length so that it ends at the tube's lower end,
                // spanning z = -80 - ShapeLength to -80 in the example.
                nutMatrix.Origin = new Position(0.0, 0.0, -rodTakeOut - (turnbuckle.Opening1 - rodTakeOut) / 2.0 - turnbuckle.Nut.ShapeLength);
                AddNut(turnbuckle.Nut, nutMatrix, outputs, outputName + "Nut2");
                if (turnbuckle.Nut.ShapeWidth1 > 0.0 && turnbuckle.Nut.ShapeLength != 0.0)
                {
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "Nut2";
                }

                // All three side block sizes must be positive. Otherwise no blocks are built and
                // nullSides stays true.
                if (turnbuckle.Length2 > 0.0 && turnbuckle.Width2 > 0.0 && turnbuckle.Thickness2 > 0.0)
                {
                    // The two blocks sit at x = ±(Opening2/2 + Thickness2/2), so their inner faces
                    // are Opening2 apart. Their z start of -rodTakeOut/2 - Length2/2 centres them
                    // on the same z = -rodTakeOut/2 as the tube.
                    oHelper.ActivePosition = new Position(-turnbuckle.Opening2 / 2.0 - turnbuckle.Thickness2 / 2.0, 0.0, -rodTakeOut / 2.0 - turnbuckle.Length2 / 2.0);
                    oHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    BusinessObject sideBlock1 = oHelper.CreateBox(null, turnbuckle.Length2, turnbuckle.Thickness2, turnbuckle.Width2);
                    outputs.Add(outputName + "SideBlock1", sideBlock1);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "SideBlock1";

                    oHelper.ActivePosition = new Position(turnbuckle.Opening2 / 2.0 + turnbuckle.Thickness2 / 2.0, 0.0, -rodTakeOut / 2.0 - turnbuckle.Length2 / 2.0);
                    oHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    BusinessObject sideBlock2 = oHelper.CreateBox(null, turnbuckle.Length2, turnbuckle.Thickness2, turnbuckle.Width2);
                    outputs.Add(outputName + "SideBlock2", sideBlock2);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "SideBlock2";
                    nullSides = false;
                }
                // An info message, not an error, is set when neither tube nor side blocks were
                // built. The nuts can still be present.
                if (nullBody && nullSides)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Info, SmartPartLocalizer.GetString(25, "Turnbuckle has no Center Tube or Side Blocks"));
                // Places every noted part in the caller's frame. The nuts are moved by matrix
                // after AddNut already placed them with nutMatrix.
                for (int i = 1; i <= outputCounter; i++)
                {
                    Geometry3d tempGeom = (Geometry3d)outputs[outputNames[i]];
                    tempGeom.Transform(matrix);
                }
            }
            catch
            {
                // A message set earlier, such as the info message above, is kept instead of being
                // replaced by this error.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(24, "Error in AddTurnbuckle"));
            }
        }
        /// <summary>
        /// Adds one nut body, built at the origin with its length along local +z and then moved by
        /// matrix. The body is stored under outputName, and nothing is added for a ShapeType not
        /// handled below.
        /// </summary>
        public void AddNut(NutInputs nut, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                oHelper.SetActiveMatrix(matrix);
                // A nut with no positive ShapeWidth1 or with zero ShapeLength produces no output.
                if (nut.ShapeWidth1 > 0.0 && nut.ShapeLength != 0.0)
                {
                    switch (nut.ShapeType)
                    {
                        case NutTypes.Round:
                            // A positive ShapeWidth2 that differs from ShapeWidth1 gives an
                            // elliptical body. Otherwise the round nut is a cylinder of diameter
                            // ShapeWidth1.
                            if (nut.ShapeWidth2 > 0.0 && !nut.ShapeWidth2.Equals(nut.ShapeWidth1))
                            {//width2 given, symmetric ellipse base, oriented w/ major axis along x, minor axis along y
                                oHelper = new SymbolGeometryHelper();
                                oHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                                oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                                // The semi-axes are ShapeWidth2/2 and ShapeWidth1/2. The ellipse
                                // is projected ShapeLength along z, and the final argument of true
                                // requests a capped solid.
                                Ellipse3d centerBody1 = (Ellipse3d)oHelper.CreateEllipse(null, nut.ShapeWidth2 / 2.0, nut.ShapeWidth1 / 2.0, 2.0 * Math.PI);
                                Projection3d centerBody1Proj = new Projection3d(centerBody1, new Vector(0, 0, 1), nut.ShapeLength, true);
                                centerBody1Proj.Transform(matrix);
                                outputs.Add(outputName, centerBody1Proj);

                            }
                            else
                            {//width2 not given, cylindrical body
                                oHelper = new SymbolGeometryHelper();
                                oHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                                // Cylinder of diameter ShapeWidth1 and length ShapeLength, built
                                // at the origin and then moved by matrix.
                                oHelper.SetOrientation(new Vector(0, 0, 1), new Vector(0, 1, 0));
                                Projection3d centerBody1 = oHelper.CreateCylinder(null, nut.ShapeWidth1 / 2.0, nut.ShapeLength);
                                centerBody1.Transform(matrix);
                                outputs.Add(outputName, centerBody1);
                            }
                            break;
                        case NutTypes.Square:
                            // A missing ShapeWidth2 makes the nut square by using ShapeWidth1 for
                            // both widths. The default is written back into the nut inputs.
                            if (nut.ShapeWidth2 <= 0.0)
                                nut.ShapeWidth2 = nut.ShapeWidth1;
                            oHelper = new SymbolGeometryHelper();
                            oHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                            oHelper.SetOrientation(new Vector(0, 0, 1), new Vector(0, 1, 0));
                            Projection3d centerBody2 = oHelper.CreateBox(null, nut.ShapeLength, nut.ShapeWidth2, nut.ShapeWidth1);
                            centerBody2.Transform(matrix);
                            outputs.Add(outputName, centerBody2);
                            break;
                        case NutTypes.Hex:
                            // ShapeWidth1 is the width across corners. Corners lie at x = ±W/2 and
                            // at (±W/4, ±0.866·W/2); with W = 20 that gives (±10, 0) and (±5,
                            // ±8.66), a width of about 17.32 across flats.
                            double hexApo1 = Math.Sin(Math.PI / 3.0) * nut.ShapeWidth1 / 2.0;
                            double hexApo2 = Math.Cos(Math.PI / 3.0) * nut.ShapeWidth1 / 2.0;
                            List<Position> hexPoints = new List<Position>();
                            // The first corner is repeated at the end so that the line string
                            // closes the hexagon before it is projected.
                            hexPoints.Add(new Position(-nut.ShapeWidth1 / 2.0, 0, 0));
                            hexPoints.Add(new Position(-hexApo2, hexApo1, 0));
                            hexPoints.Add(new Position(hexApo2, hexApo1, 0));
                            hexPoints.Add(new Position(nut.ShapeWidth1 / 2.0, 0, 0));
                            hexPoints.Add(new Position(hexApo2, -hexApo1, 0));
                            hexPoints.Add(new Position(-hexApo2, -hexApo1, 0));
                            hexPoints.Add(new Position(-nut.ShapeWidth1 / 2.0, 0, 0));
                            oHelper = new SymbolGeometryHelper();
                            // The hexagon is projected ShapeLength along z into a capped prism,
                            // then moved by matrix.
                            LineString3d hexPoly = (LineString3d)oHelper.CreateLineString(null, hexPoints, true);
                            Projection3d hexPrism = new Projection3d(hexPoly, new Vector(0, 0, 1), nut.ShapeLength, true);
                            hexPrism.Transform(matrix);
                            outputs.Add(outputName, hexPrism);
                            break;
                    }
                }
            }
            catch
            {
                // Keeps any message already set and otherwise reports the nut failure.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(13, "Error in AddNut"));
            }
        }
        /// <summary>
        /// Fills in default sizes, then builds the top block, an optional inner block, two side
        /// plates and an optional pin, then moves all of them by matrix. Missing values in wbaBolt
        /// are replaced in place.
        /// </summary>
        public void AddWBABolt(WBABoltInputs wbaBolt, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                // At most six names are stored, starting at slot 1 as in AddTurnbuckle.
                string[] outputNames = new string[15];
                int outputCounter = 0;

                StringBuilder error = new StringBuilder();
                // A zero value counts as not given. Width2 and Thickness2 fall back to the side
                // plate width and thickness. The default Length2 = Gap1 + 2·Thickness1 spans both
                // plates and the gap between them; with Gap1 = 20 and Thickness1 = 10 it is 40.
                if (wbaBolt.Offset1 == 0) wbaBolt.Offset1 = wbaBolt.Width1 / 2.0;
                if (wbaBolt.Width2 == 0) wbaBolt.Width2 = wbaBolt.Width1;
                if (wbaBolt.Length2 == 0) wbaBolt.Length2 = wbaBolt.Gap1 + 2 * wbaBolt.Thickness1;
                if (wbaBolt.Thickness2 == 0) wbaBolt.Thickness2 = wbaBolt.Thickness1;
                // A negative Thickness3 becomes 0, so the offsets below that subtract Thickness3
                // never move parts upward.
                if (wbaBolt.Thickness3 < 0) wbaBolt.Thickness3 = 0.0;
                if (wbaBolt.Offset3 == 0) wbaBolt.Offset3 = wbaBolt.Width3 / 2.0;
                if (wbaBolt.Offset2 == 0) wbaBolt.Offset2 = -wbaBolt.Offset1 - (wbaBolt.Width2 - wbaBolt.Width1) / 2.0;
                // With no Gap2 a single top block is built, starting at z = -Thickness3 and
                // extending down (-z) by Thickness2.
                if (wbaBolt.Gap2 == 0)
                {
                    oHelper = new SymbolGeometryHelper();
                    oHelper.ActivePosition = new Position(0.0, 0.0, -wbaBolt.Thickness3);
                    oHelper.SetOrientation(new Vector(0, 0, -1), new Vector(1, 0, 0));
                    Projection3d centerBody = oHelper.CreateBox(null, wbaBolt.Thickness2, wbaBolt.Width2, wbaBolt.Length2);

                    outputs.Add(outputName + "TOP", centerBody);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "TOP";
                }
                else
                {
                    // With Gap2 set, two blocks of the same size are built at the origin, named
                    // TOP and TOP2.
                    oHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    oHelper.SetOrientation(new Vector(0, 0, -1), new Vector(1, 0, 0));
                    Projection3d centerBody1 = oHelper.CreateBox(null, wbaBolt.Thickness2, wbaBolt.Width2, wbaBolt.Length2);

                    outputs.Add(outputName + "TOP", centerBody1);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "TOP";

                    oHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    oHelper.SetOrientation(new Vector(0, 0, -1), new Vector(1, 0, 0));
                    Projection3d centerBody2 = oHelper.CreateBox(null, wbaBolt.Thickness2, wbaBolt.Width2, wbaBolt.Length2);

                    outputs.Add(outputName + "TOP2", centerBody2);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "TOP2";
                }
                // The inner block is built only when all three of its sizes are positive. It
                // starts at the origin and extends down by Thickness3.
                if (wbaBolt.Width3 > 0.0 && wbaBolt.Length3 > 0.0 && wbaBolt.Thickness3 > 0.0)
                {
                    oHelper.ActivePosition = new Position(0, 0, 0);
                    oHelper.SetOrientation(new Vector(0, 0, -1), new Vector(1, 0, 0));
                    Projection3d innerCenterBody = oHelper.CreateBox(null, wbaBolt.Thickness3, wbaBolt.Width3, wbaBolt.Length3);//Inner Rectangle (if width3 and length3 are given)
                    outputs.Add(outputName + "TOP2", innerCenterBody);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "TOP2";
                }
                PlateInputs plateInput = new PlateInputs();
                plateInput.width1 = wbaBolt.Width1;
                // Plate length runs from below the top block, Height1 less the top block
                // thickness.
                plateInput.length1 = wbaBolt.Height1 - wbaBolt.Thickness2;//Measured to centerline
                plateInput.thickness1 = wbaBolt.Thickness1;
                plateInput.tlCornerType = wbaBolt.TLCornerType;
                plateInput.tlCornerX = wbaBolt.TLCornerX;
                plateInput.tlCornerY = wbaBolt.TLCornerY;
                plateInput.tlCornerRad = wbaBolt.TLCornerRadius;
                plateInput.trCornerType = wbaBolt.TRCornerType;
                plateInput.trCornerX = wbaBolt.TRCornerX;
                plateInput.trCornerY = wbaBolt.TRCornerY;
                plateInput.trCornerRad = wbaBolt.TRCornerRadius;
                // The plate is rotated three quarter turns about x so that it stands in the xz
                // plane, then moved below the top and inner blocks.
                Matrix4X4 plateMatrix = new Matrix4X4();//Create Upper Template Plate (+Y)
                plateMatrix.SetIdentity();
                plateMatrix.Rotate(3 * Math.PI / 2.0, new Vector(1, 0, 0));
                // The upper plate starts at y = Gap1/2 and x = -Width1/2, which centres it across
                // x.
                plateMatrix.Translate(new Vector(-wbaBolt.Width1 / 2.0, wbaBolt.Gap1 / 2.0, -wbaBolt.Thickness2 - wbaBolt.Thickness3));
                AddPlate(plateInput, plateMatrix, outputs, outputName + "SIDE1");
                outputCounter++;
                outputNames[outputCounter] = outputName + "SIDE1";
                plateMatrix = new Matrix4X4();
                plateMatrix.SetIdentity();
                plateMatrix.Rotate(3 * Math.PI / 2.0, new Vector(1, 0, 0));
                // The lower plate starts a further Thickness1 below -Gap1/2, so the two plates'
                // inner faces are Gap1 apart. With Gap1 = 20 and Thickness1 = 10 the two plates
                // together span y = -20 to 20, matching the default Length2 of 40.
                plateMatrix.Translate(new Vector(-wbaBolt.Width1 / 2.0, -wbaBolt.Gap1 / 2.0 - wbaBolt.Thickness1, -wbaBolt.Thickness2 - wbaBolt.Thickness3));
                AddPlate(plateInput, plateMatrix, outputs, outputName + "SIDE2");//Create Lower Template Plate(-Y)
                outputCounter++;
                outputNames[outputCounter] = outputName + "SIDE2";


                if (wbaBolt.Pin1Diameter > 0.0 && wbaBolt.Pin1Length > 0.0)
                {
                    // The axis runs from y = -Pin1Length/2 to +Pin1Length/2 at depth Height2 below
                    // the inner block. It is (0, Pin1Length, 0), so the pin is centred on y = 0
                    // and its length equals Pin1Length.
                    Vector axisVec = new Position(0.0, wbaBolt.Pin1Length / 2.0, -wbaBolt.Height2 - wbaBolt.Thickness3).Subtract(new Position(0.0, -wbaBolt.Pin1Length / 2.0, -wbaBolt.Height2 - wbaBolt.Thickness3));
                    oHelper = new SymbolGeometryHelper();
                    oHelper.ActivePosition = new Position(0.0, -wbaBolt.Pin1Length / 2.0, -wbaBolt.Height2 - wbaBolt.Thickness3);
                    oHelper.SetOrientation(axisVec, new Vector(1, 0, 0));
                    Projection3d pinBody = oHelper.CreateCylinder(null, wbaBolt.Pin1Diameter / 2.0, axisVec.Length);
                    outputs.Add(outputName + "PIN", pinBody);
                    outputCounter++;
                    outputNames[outputCounter] = outputName + "PIN";
                }

                // Moves every noted part into the caller's frame. The side plates were already
                // placed by AddPlate with plateMatrix.
                for (int i = 1; i <= outputCounter; i++)
                {
                    Geometry3d tempGeom = (Geometry3d)outputs[outputNames[i]];
                    tempGeom.Transform(matrix);
                }
            }
            catch
            {
                // Keeps any message already set and otherwise reports the bolt failure.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(33, "Error in AddWBABolt"));
            }
        }
    }
}
