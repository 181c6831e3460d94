using System;
using System.Text;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region AddStrutB
        /// <summary>
        /// Draws the rod end chosen by rodEndType, then places the nut along local Z at a height
        /// set by that rod end. Type 2 draws a round cap, type 3 a clevis of one or two plates, and
        /// types 4 or 5 a disc. Any other value draws no rod end and leaves the nut at the origin.
        /// </summary>
        public void AddStrutB(StrutBInputs strutB, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                SymbolGeometryHelper partGeometryHelper = new SymbolGeometryHelper();
                Line3d line;
                // Local Z height at which the nut starts. Only types 2 and 3 change it from 0.
                double length = 0.0;
                double rodEndType = strutB.rodEndType;

                // Scratch matrix reused for every local rotation and translation below.
                Matrix4X4 rot = new Matrix4X4();

                //Rod End calculations
                if (rodEndType == 2)
                {
                    //Nothing on Rod end
                    partGeometryHelper = new SymbolGeometryHelper();
                    // The cylinder runs along Y and starts at y = -thickness1/2, so the cap of
                    // thickness thickness1 is centred on the XZ plane.
                    partGeometryHelper.ActivePosition = new Position(0,-strutB.thickness1/2,0);
                    partGeometryHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1,0,0));
                    Projection3d cap1 = partGeometryHelper.CreateCylinder(null, strutB.diameter1/2, strutB.thickness1);
                    cap1.Transform(matrix);
                    outputs.Add(outputName + "RodEnd1", cap1);
                    // The nut sits on top of the round cap, one radius up; diameter1 = 0.05 gives
                    // length 0.025.
                    length = strutB.diameter1 / 2;
                }

                else if (rodEndType == 3)
                {
                    //Clevis Calculations
                    length = strutB.length1;

                    // A positive gap gives two plates with a slot of width gap1 between them;
                    // otherwise one plate centred on y = 0 is drawn.
                    if (strutB.gap1 > 0)
                    {
                        // Each plate profile is a half-circle at z = 0 plus three lines: up to
                        // length1, across the top, and back down, forming a closed tab.
                        Collection<ICurve> curveString = new Collection<ICurve>();
                        partGeometryHelper = new SymbolGeometryHelper();
                        partGeometryHelper.ActivePosition = new Position(0,0,0);
                        partGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0,1,0));

                        // The chained rotations turn the helper's half-circle into the rounded
                        // base of the tab. The last rotation of PI/2 about Z moves the earlier X
                        // translation onto Y, so the arc lands in the same y plane as the lines.
                        rot.SetIdentity();
                        rot.Rotate(Math.PI, new Vector(0,0,1));
                        Arc3d arc1 = partGeometryHelper.CreateArc(null, strutB.diameter1/2, Math.PI);
                        arc1.Transform(rot);

                        // A new identity matrix before each step keeps the transforms from piling
                        // up; each one is applied to the arc on its own.
                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI/2, new Vector(0,1,0));
                        arc1.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI/2, new Vector(1,0,0));
                        arc1.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        // After the Z rotation this becomes a Y offset of -thickness1 - gap1/2,
                        // the plane of the first plate's lines.
                        rot.Translate(new Vector(-strutB.thickness1-strutB.gap1/2, 0,0));
                        arc1.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI/2, new Vector(0,0,1));
                        arc1.Transform(rot);

                        curveString.Add(arc1);

                        // The lines run at y = -thickness1 - gap1/2 from x = -diameter1/2 to
                        // +diameter1/2, with the top edge at z = length1.
                        line = new Line3d(new Position(-strutB.diameter1/2,-strutB.thickness1-strutB.gap1/2,0), new Position(-strutB.diameter1/2, -strutB.thickness1-strutB.gap1/2,strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(-strutB.diameter1/2,-strutB.thickness1-strutB.gap1/2,strutB.length1), new Position(strutB.diameter1 / 2, -strutB.thickness1 - strutB.gap1 / 2, strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(strutB.diameter1 / 2, -strutB.thickness1 - strutB.gap1 / 2, strutB.length1), new Position(strutB.diameter1 / 2, -strutB.thickness1 - strutB.gap1 / 2, 0));
                        curveString.Add(line);

                        ComplexString3d cs3d = new ComplexString3d(curveString);
                        // The profile is extruded along +Y by thickness1, so plate 1 spans y from
                        // -thickness1 - gap1/2 to -gap1/2. With thickness1 = 0.01 and gap1 = 0.02
                        // that is -0.02 to -0.01.
                        Vector planeNormal = new Vector(0, strutB.thickness1, 0);
                        Projection3d shape1 = new Projection3d(cs3d, planeNormal, planeNormal.Length, true);
                        shape1.Transform(matrix);
                        outputs.Add(outputName + "RodEnd1", shape1);

                        //Create other cap as well
                        curveString = new Collection<ICurve>();
                        partGeometryHelper = new SymbolGeometryHelper();
                        partGeometryHelper.ActivePosition = new Position(0, 0, 0);
                        partGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                        // SetIdentity resets rot here, so this arc does not pick up the last
                        // translation of the first plate.
                        rot.SetIdentity();
                        rot.Rotate(Math.PI, new Vector(0, 0, 1));
                        Arc3d arc2 = partGeometryHelper.CreateArc(null, strutB.diameter1 / 2, Math.PI);
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        // The second plate starts at y = gap1/2 and extrudes to gap1/2 +
                        // thickness1, mirroring plate 1 across y = 0. With the values above it
                        // spans 0.01 to 0.02.
                        rot.Translate(new Vector(strutB.gap1 / 2, 0, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                        arc2.Transform(rot);

                        curveString.Add(arc2);

                        line = new Line3d(new Position(-strutB.diameter1 / 2, strutB.gap1 / 2, 0), new Position(-strutB.diameter1 / 2, strutB.gap1 / 2, strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(-strutB.diameter1 / 2, strutB.gap1 / 2, strutB.length1), new Position(strutB.diameter1 / 2, strutB.gap1 / 2, strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(strutB.diameter1 / 2, strutB.gap1 / 2, strutB.length1), new Position(strutB.diameter1 / 2, strutB.gap1 / 2, 0));
                        curveString.Add(line);

                        cs3d = new ComplexString3d(curveString);
                        planeNormal = new Vector(0, strutB.thickness1, 0);
                        Projection3d shape2 = new Projection3d(cs3d, planeNormal, planeNormal.Length, true);
                        shape2.Transform(matrix);
                        // Only the two-plate clevis adds a RodEnd2 output.
                        outputs.Add(outputName + "RodEnd2", shape2);
                    }
                    else
                    {
                        // Same tab profile with no gap, moved to y = -thickness1/2 so the
                        // extrusion by thickness1 centres the single plate on y = 0.
                        Collection<ICurve> curveString = new Collection<ICurve>();
                        partGeometryHelper = new SymbolGeometryHelper();
                        partGeometryHelper.ActivePosition = new Position(0, 0, 0);
                        partGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                        rot.SetIdentity();
                        rot.Rotate(Math.PI, new Vector(0, 0, 1));
                        Arc3d arc2 = partGeometryHelper.CreateArc(null, strutB.diameter1 / 2, Math.PI);
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Translate(new Vector(-strutB.thickness1 / 2, 0, 0));
                        arc2.Transform(rot);

                        rot = new Matrix4X4();
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                        arc2.Transform(rot);

                        curveString.Add(arc2);

                        line = new Line3d(new Position(-strutB.diameter1 / 2, -strutB.thickness1 / 2, 0), new Position(-strutB.diameter1 / 2, -strutB.thickness1 / 2, strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(-strutB.diameter1 / 2, -strutB.thickness1 / 2, strutB.length1), new Position(strutB.diameter1 / 2, - strutB.thickness1 / 2, strutB.length1));
                        curveString.Add(line);

                        line = new Line3d(new Position(strutB.diameter1 / 2, - strutB.thickness1 / 2, strutB.length1), new Position(strutB.diameter1 / 2, - strutB.thickness1 / 2,0));
                        curveString.Add(line);

                        ComplexString3d cs3d = new ComplexString3d(curveString);
                        Vector planeNormal = new Vector(0, strutB.thickness1, 0);
                        Projection3d shape1 = new Projection3d(cs3d, planeNormal, planeNormal.Length, true);
                        shape1.Transform(matrix);
                        outputs.Add(outputName + "RodEnd1", shape1);
                    }
                }
                else if (rodEndType == 4 || rodEndType == 5)
                {
                    //Plate Type
                    partGeometryHelper = new SymbolGeometryHelper();
                    // The disc axis runs along Z, starting at z = -thickness1. length stays 0, so
                    // the nut starts at the origin.
                    partGeometryHelper.ActivePosition = new Position(0, 0, -strutB.thickness1);
                    partGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    Projection3d cap1 = partGeometryHelper.CreateCylinder(null, strutB.diameter1 / 2, -strutB.thickness1);
                    cap1.Transform(matrix);
                    outputs.Add(outputName + "RodEnd1", cap1);
                }

                //Nut Calculations
                double correction;
                // For the round cap, a nut narrower than the cap is lowered so its corners meet
                // the curved surface. correction = r - sqrt(r^2 - (w/2)^2). With diameter1 = 0.05
                // and ShapeWidth1 = 0.03: r = 0.025, sqrt(0.000625 - 0.000225) = 0.02, so
                // correction = 0.005.
                if (strutB.rodEndType == 2 && strutB.Nut.ShapeWidth1 < strutB.diameter1)
                {
                    correction = (strutB.diameter1 / 2) - (Math.Sqrt(Math.Pow(strutB.diameter1 / 2, 2) - Math.Pow(strutB.Nut.ShapeWidth1 / 2, 2)));
                    // The nut grows by the same amount it is lowered, so its far end stays at the
                    // height it would have with no correction.
                    strutB.Nut.ShapeLength = strutB.Nut.ShapeLength + correction;
                }
                else
                    correction = 0;

                // Only the local offset goes to AddNut. The placement matrix is applied after the
                // nut has been stored.
                rot = new Matrix4X4();
                rot.SetIdentity();
                rot.Translate(new Vector(0, 0, length - correction));
                AddNut(strutB.Nut, rot, outputs, outputName + "Shape1");
                // The nut is read back by the key just passed to AddNut, so both keys must stay
                // the same.
                Geometry3d g3d = (Geometry3d)outputs[outputName + "Shape1"];
                if (g3d != null)
                    g3d.Transform(matrix);
            }

            catch
            {
                // An error already recorded is kept; this one is reported only when no message
                // exists yet.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(99, "Error in AddStrutB"));
                    return;
                }
            }
        }
        #endregion

        #region AddGussetsByRow
        /// <summary>
        /// Places qty gusset plates across a span of the given width, at offsets from
        /// MultiPosition, and names each one outputName + i + row. Even rows measure offsets from
        /// one end of the span and odd rows from the other, so rows mirror each other along X.
        /// </summary>
        public void AddGussetsByRow(double width,
                                    double qty,
                                    double locateBy,
                                    double location,
                                    double plateWidth,
                                    double plateHeight,
                                    double plateThickness,
                                    Matrix4X4 matrix,
                                    OutputDictionary outputs,
                                    string outputName,
                                    int row)
        {
            try
            {
                SymbolGeometryHelper partGeometryHelper = new SymbolGeometryHelper();
                // qty is truncated to an int for the array size. A fractional qty such as 2.7
                // gives 2 slots, and the loops' i <= qty - 1 bound also stops at 2. A qty of 0
                // draws nothing.
                double[] positions = new double[(int)qty];

                for (int i = 0; i <= qty - 1; i++)
                {
                    // Each call to MultiPosition builds the full position array, and only element
                    // i is kept on each pass.
                    positions[i] = MultiPosition(width, qty, locateBy, location, plateThickness)[i];
                }

                // Every gusset in the row shares this one set of plate inputs; only the transform
                // and name change.
                PlateInputs plate = new PlateInputs() { width1 = plateWidth, length1 = plateHeight, thickness1 = plateThickness, trCornerType = 3 };
                Matrix4X4 rot = new Matrix4X4();

                for (int i = 0; i <= qty - 1; i++)
                {
                    // Even rows: X offset = width/2 - p + t/2; odd rows: -width/2 + p + t/2. With
                    // width 0.3, p 0.1 and t 0.01, even gives 0.055 and odd gives -0.045.
                    if (row % 2 == 0)
                    {
                        // SetIdentity resets rot on each pass, so gussets do not inherit the
                        // previous plate's rotation or offset.
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        rot.Rotate(Math.PI / 2 * 3, new Vector(0, 0, 1));
                        rot.Translate(new Vector(-(-width / 2 + positions[i] - plateThickness / 2), 0, 0));
                        AddPlate(plate, rot, outputs, outputName + i + row);
                        // The cast assumes AddPlate stored a Projection3d under this key. The
                        // placement matrix is applied only after the plate is read back.
                        Projection3d proj = (Projection3d)outputs[outputName + i + row];
                        proj.Transform(matrix);
                    }
                    else
                    {
                        rot.SetIdentity();
                        rot.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        rot.Rotate(Math.PI / 2 * 3, new Vector(0, 0, 1));
                        rot.Translate(new Vector(-width / 2 + positions[i] + plateThickness / 2, 0, 0));
                        AddPlate(plate, rot, outputs, outputName + i + row);
                        Projection3d proj = (Projection3d)outputs[outputName + i + row];
                        proj.Transform(matrix);
                    }
                }
            }
            catch
            {
                // Unlike AddStrutB, this overwrites any message already recorded.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                    SmartPartLocalizer.GetString(148, "Error in AddGussetsByRow"));
            }
        }
        #endregion

        #region AddUBoltOutputs
        /// <summary>
        /// Appends eight U-bolt output definitions, each with its name reused as its description.
        /// These names are the keys geometry must later be stored under.
        /// </summary>
        public void AddUBoltOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("UBoltStraightDia1Left", "UBoltStraightDia1Left"));
                additionalOutputs.Add(new OutputDefinition("UBoltStraightDia1Right", "UBoltStraightDia1Right"));
                additionalOutputs.Add(new OutputDefinition("UBoltStraightDia2Left", "UBoltStraightDia2Left"));
                additionalOutputs.Add(new OutputDefinition("UBoltStraightDia2Right", "UBoltStraightDia2Right"));

                additionalOutputs.Add(new OutputDefinition("UBoltElbow", "UBoltElbow"));
                additionalOutputs.Add(new OutputDefinition("UBoltFlatElbowLeft", "UBoltFlatElbowLeft"));
                additionalOutputs.Add(new OutputDefinition("UBoltFlatElbowRight", "UBoltFlatElbowRight"));
                additionalOutputs.Add(new OutputDefinition("UBoltFlatSpot", "UBoltFlatSpot"));
            }

            catch
            {
                // Overwrites any earlier message, as in AddGussetsByRow.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                    SmartPartLocalizer.GetString(87, "Error in adding UBolt outputs"));
            }
        }
        #endregion

        #region AddBlockClampInputs
        /// <summary>
        /// Appends 41 inputs with consecutive indexes, starting at startIndex itself and
        /// pre-incrementing for each next one. Starting at 5, the inputs take indexes 5 through 45.
        /// The order sets each input's index, so inserting or moving a line shifts every input
        /// after it.
        /// </summary>
        public void AddBlockClampInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Diameter1", "Diameter1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter2", "Diameter2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "RodTakeOut", "RodTakeOut", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0.0));

                // The two shape inputs are strings with a default of "No Value"; all other inputs
                // are doubles with a default of 0.0.
                additionalInputs.Add(new InputString(++startIndex, "MidPlateBotShape", "MidPlateBotShape", "No Value"));
                additionalInputs.Add(new InputString(++startIndex, "MidPlateTopShape", "MidPlateTopShape", "No Value"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length3", "Length3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "Thickness4", "Thickness4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length4", "Length4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "Thickness5", "Thickness5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length5", "Length5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width5", "Width5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width6", "Width6", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Diameter", "Pin1Diameter", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height2", "Height2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height3", "Height3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset2", "Offset2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset3", "Offset3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset4", "Offset4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Qty", "Multi1Qty", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1LocateBy", "Multi1LocateBy", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Location", "Multi1Location", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset5", "Offset5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Qty", "Multi2Qty", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2LocateBy", "Multi2LocateBy", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Location", "Multi2Location", 0.0));

                additionalInputs.Add(new InputDouble(++startIndex, "ShapeType", "ShapeType", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness6", "Thickness6", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width7", "Width7", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width8", "Width8", 0.0));
            }
            catch
            {
                // Reports only when no earlier error message is present.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(150, "Error in adding adding BlockClamp Inputs"));
                }
            }
            // Runs after the try/catch, so the out parameter is set even after an error. It is one
            // past the last index used: 46 for a start of 5.
            endIndex = ++startIndex;
        }
        #endregion
    }
}
