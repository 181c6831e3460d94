/*
 * Builds the solid geometry of a pipe shield for a support symbol. AddShield checks the shield
 * inputs, turns plate widths into angles when no angles are given, and reports any problems as one
 * warning. It then calls AddShieldShape, which outlines each curved plate as a ring sector and
 * extrudes it along X into a named output. For each multi-plate position AddShield adds either a
 * rotated clip, through a second AddShieldShape call, or a pair of boxes. Every output name is
 * recorded so that a final loop can move all outputs by the caller's matrix.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Method for adding Shiled from Seat BC
        /// </summary>
        /// <param name="shield">structure for shield inputs</param>
        /// <param name="matrix">Matrix of Base Center</param>
        /// <param name="outputs">The outputs to the symbol</param>
        /// <param name="outputName">The output name</param>
        public void AddShield(ShieldInputs shield, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            // Both the validation and the geometry run inside one try block. Any exception is
            // reported as an error only if no warning has already been set, so a validation
            // warning takes priority over a later failure.
            try
            {
                //Create SymbolGeometryHelper object
                SymbolGeometryHelper aSymGeomHelper = new SymbolGeometryHelper();
                // Validation messages are appended here with no separator between them. If any
                // exist, they are posted together as a single warning, and the geometry is still
                // built afterwards.
                StringBuilder oMessages = new StringBuilder();
                // Output names are collected here so the final loop can apply the caller's matrix
                // to each one. The array is resized to the exact count each time a name is added,
                // so its starting size of four has no effect on the result.
                string[] arrOutputNames = new string[4];

                // The angles are copied into locals because the width-to-angle conversion below
                // may overwrite them. Those derived values, not the input fields, are the ones
                // passed on to AddShieldShape.
                double dAngle1 = shield.Angle1;
                double dAngle2 = shield.Angle2;
                double dAngle3 = shield.Angle3;
                double dAngle4 = shield.Angle4;
                double dPipeOD = shield.PipeOD;
                double dLength3 = shield.Length3;
                int nOutputs = 0;
                Matrix4X4 transformationMatrix = new Matrix4X4();

                // Plate 1 - validate Plate1 inputs
                if (shield.Thickness1 <= 0)
                {
                    // When Thickness1 is not positive, the other plate-1 checks are skipped.
                    // AddShieldShape is still called with the unchanged values.
                    oMessages.Append(SmartPartLocalizer.GetString(108, "Thichness1 must be greater than zero"));
                }
                else
                {
                    if (shield.Length1 <= 0)
                    {
                        oMessages.Append(SmartPartLocalizer.GetString(144, "Length1 must be greater than zero"));
                    }
                    // If both angles are zero, the plate's extent is taken from Width1 and Width2
                    // instead. Each width must be strictly between 0 and PipeOD/2 so that its
                    // ratio to the radius lies inside the domain of Asin.
                    if (dAngle1 == 0 && dAngle2 == 0)
                    {
                        //no angles, check for widths
                        if (shield.Width1 < dPipeOD / 2 && shield.Width1 > 0 && shield.Width2 < dPipeOD / 2 && shield.Width2 > 0)
                        {
                            // Worked example: with PipeOD 200 and Width1 50, the ratio is 50/100 =
                            // 0.5. Asin(0.5) gives 0.5236 rad, which is 30 degrees.
                            dAngle1 = Math.Asin(shield.Width1 / (dPipeOD / 2));
                            dAngle2 = Math.Asin(shield.Width2 / (dPipeOD / 2));
                        }
                        else
                        {
                            oMessages.Append(SmartPartLocalizer.GetString(213, "Width1 and Width2 must be greater than 0 and less than PipeOD/2"));
                        }
                    }
                    else
                    {
                        // This branch is reached when at least one angle is given. Supplying only
                        // one of the pair is rejected.
                        if (dAngle1 == 0 || dAngle2 == 0)
                        {
                            oMessages.Append(SmartPartLocalizer.GetString(214, "Angle1 and Angle2 must be greater than zero"));
                        }
                    }
                }
                // Plate 2 - validate Plate 2 inputs only if thickness is given
                if (shield.Thickness2 != 0)
                {
                    // Plate 2 is optional. It is validated only when Thickness2 is non-zero, and
                    // the same width-or-angle rule is applied to Angle3 and Angle4.
                    if (shield.Length2 <= 0)
                    {
                        oMessages.Append(SmartPartLocalizer.GetString(145, "Length2 must be greater than zero"));
                    }
                    if (dAngle3 == 0 && dAngle4 == 0)
                    {
                        //no angles, check for widths
                        if (shield.Width3 < dPipeOD / 2 && shield.Width3 > 0 && shield.Width4 < dPipeOD / 2 && shield.Width4 > 0)
                        {
                            dAngle3 = Math.Asin(shield.Width3 / (dPipeOD / 2));
                            dAngle4 = Math.Asin(shield.Width4 / (dPipeOD / 2));
                        }
                        else
                        {
                            // The message id and default text are the same ones used for Width1
                            // and Width2, although this check is on Width3 and Width4.
                            oMessages.Append(SmartPartLocalizer.GetString(213, "Width1 and Width2 must be greater than 0 and less than PipeOD/2"));
                        }
                    }
                    else
                    {
                        if (dAngle3 == 0 || dAngle4 == 0)
                        {
                            oMessages.Append(SmartPartLocalizer.GetString(215, "Angle3 and Angle4 must be greater than zero"));
                        }
                    }
                }
                // With no second plate, only Angle1 + Angle2 is limited to a full circle. For
                // example, 200 + 170 = 370 degrees adds a warning.
                if(shield.Thickness2 <= 0)
                {
                    if (dAngle1 + dAngle2 > 2 * Math.PI)
                    {
                        oMessages.Append(SmartPartLocalizer.GetString(216, "Angle1 + Angle2 must not be greater than 360 degrees"));
                    }
                }
                if (shield.Thickness2 > 0)
                {
                    // With a second plate, the limit applies to all four angles together, because
                    // both plates share one circle.
                    if (dAngle1 + dAngle2 + dAngle3 + dAngle4 > 2 * Math.PI)
                    {
                        oMessages.Append(SmartPartLocalizer.GetString(217, "Angle1 + Angle2+ Angle3 + Angle4  must not be greater than 360 degrees"));
                    }
                }
                // A Diameter1 larger than PipeOD replaces the pipe diameter used for the shape.
                // This is accepted only when the four angles add up to a full circle, within a
                // small tolerance.
                if (shield.Diameter1 > dPipeOD && shield.Diameter1 > 0)
                {
                    // Worked example: four angles of 90 degrees give 360, which falls inside the
                    // 359.9999 to 360.00001 window, so the plates are drawn on Diameter1. Angle3
                    // and Angle4 are still zero here when there is no second plate.
                    double sumOfAngles = dAngle1 * 180 / Math.PI + dAngle2 * 180 / Math.PI + dAngle3 * 180 / Math.PI + dAngle4 * 180 / Math.PI;
                    if (sumOfAngles < 360.00001 && sumOfAngles > 359.9999)
                        dPipeOD = shield.Diameter1;
                    else
                        oMessages.Append(SmartPartLocalizer.GetString(218, "Angle1 + Angle2 + Angle3 + Angle4 must be equal to 360"));
                }
                // A positive thickness3 enables the multi plates. When no Length3 is given, they
                // take the shorter of Length1 and Length2; for example, 150 and 120 give 120.
                if (shield.thickness3 > 0)
                {
                    if (dLength3 <= 0)
                    {
                        if (shield.Length1 < shield.Length2)
                            dLength3 = shield.Length1;
                        else
                            dLength3 = shield.Length2;
                    }
                    // A multi plate needs either Angle5, which produces a curved clip, or Height1,
                    // which produces a pair of boxes. Angle5 is checked first when the plates are
                    // built.
                    if (!(shield.Height1 > 0) && !(shield.Angle5 > 0))
                    {
                        oMessages.Append(SmartPartLocalizer.GetString(219, "Angle5 or Height1 must be specified"));
                    }
                }
                if (oMessages.Length != 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, oMessages.ToString());

                // The main plates are built in the local frame, with no rotation and centred on
                // Offset1 along X. They are added as outputName + "PLT1" and, optionally, "PLT2".
                AddShieldShape(dAngle1, dAngle2, dAngle3, dAngle4, dPipeOD, shield.Thickness1, shield.Thickness2, shield.Length1, shield.Length2, 0, shield.Offset1, 0, outputs, outputName);
                {
                    double[] multi1PosList = new double[shield.Multi1Qty];
                    //Plate1 Outputname
                    nOutputs++;
                    System.Array.Resize(ref arrOutputNames, nOutputs);
                    arrOutputNames[nOutputs - 1] = outputName + "PLT1";
                    // This condition must match the one inside AddShieldShape that creates PLT2.
                    // Otherwise the final loop would look up a name that was never added. The
                    // check uses the angles after any conversion from widths.
                    if (shield.Thickness2 > 0 && dAngle1 > 0 && dAngle2 > 0)
                    {
                        //Plate2 Outputname
                        nOutputs++;
                        System.Array.Resize(ref arrOutputNames, nOutputs);
                        arrOutputNames[nOutputs - 1] = outputName + "PLT2";
                    }
                    if (shield.thickness3 > 0)
                    {
                        // dMultiPlateFStart is the radial gap between the outer plate radius and
                        // the point where a chord of half-height Height1/2 meets that radius.
                        // Worked example: PipeOD 200, Thickness1 10 and Height1 60 give an outer
                        // radius R = 110 and sqrt(110² − 30²) = 105.83, so the gap is 4.17.
                        double dMultiPlateFStart = (shield.Thickness1 + dPipeOD / 2 - Math.Sqrt((dPipeOD / 2 + shield.Thickness1) * (dPipeOD / 2 + shield.Thickness1)
                                                                                        - (shield.Height1 / 2) * (shield.Height1 / 2)));
                        // With thickness3 = 6 in the example above, MultiOffset = (6 + 4.17)/2 +
                        // 110 − 4.17 = 110.92. This is the midpoint between 105.83 and 116.0, the
                        // span across which the box depth of thickness3 + 4.17 is applied.
                        double MultiOffset = ((shield.thickness3 + dMultiPlateFStart) / 2 + shield.Thickness1 + dPipeOD / 2) - dMultiPlateFStart;
                        for (int i = 0; i <= shield.Multi1Qty - 1; i++)
                        {
                            // Each multi plate is positioned along X by the value
                            // ShieldMultiPosition returns for index i. That position is measured
                            // from the left end of plate 1 (−Length1/2) and shifted by Offset1.
                            multi1PosList[i] = ShieldMultiPosition(shield.Length1, shield.Multi1Qty, shield.Multi1LocateBy, shield.Multi1Location, dLength3)[i];
                            //Create 90 degree clip around shield opening
                            if (shield.Angle5 > 0)
                            {
                                // The clip is a shield shape whose inner diameter is the outer
                                // surface of plate 1 (PipeOD + 2·Thickness1). Its four halves each
                                // span Angle5/2. A rotAngle of π/2 turns it a quarter turn about
                                // the pipe axis, and xOffset centres it at the multi position.
                                AddShieldShape(shield.Angle5 / 2, shield.Angle5 / 2, shield.Angle5 / 2, shield.Angle5 / 2, dPipeOD + shield.Thickness1 + shield.Thickness1,
                                                shield.thickness3, shield.thickness3, dLength3, dLength3, Math.PI / 2, 0, -shield.Length1 / 2 + multi1PosList[i] + shield.Offset1, outputs, outputName + "Num" + i);
                            }
                            else if (shield.Height1 > 0)
                            {
                                aSymGeomHelper = new SymbolGeometryHelper();
                                // The two boxes mirror each other across the XZ plane, at
                                // +MultiOffset and −MultiOffset in Y. Both use the same X start
                                // and the same height.
                                aSymGeomHelper.ActivePosition = new Position(-shield.Length1 / 2 + multi1PosList[i] + shield.Offset1 - dLength3 / 2, MultiOffset, 0);
                                BusinessObject outBoxA = aSymGeomHelper.CreateBox(null, dLength3, shield.thickness3 + dMultiPlateFStart, shield.Height1, 5);
                                outputs.Add(outputName + "Num" + i + "PLT1", outBoxA);

                                aSymGeomHelper = new SymbolGeometryHelper();
                                aSymGeomHelper.ActivePosition = new Position(-shield.Length1 / 2 + multi1PosList[i] + shield.Offset1 - dLength3 / 2, -MultiOffset, 0);
                                BusinessObject outBoxB = aSymGeomHelper.CreateBox(null, dLength3, shield.thickness3 + dMultiPlateFStart, shield.Height1, 5);
                                outputs.Add(outputName + "Num" + i + "PLT2", outBoxB);
                            }

                            //Plate 1 - Add MultiPlateOutputname
                            nOutputs += 2;
                            System.Array.Resize(ref arrOutputNames, nOutputs);
                            // The unary plus leaves i unchanged. These names therefore match the
                            // "Num" + i + "PLT1/PLT2" keys added by the clip call and by the box
                            // branch.
                            arrOutputNames[nOutputs - 2] = outputName + "Num" + +i + "PLT1";
                            arrOutputNames[nOutputs - 1] = outputName + "Num" + +i + "PLT2";
                        }
                    }
                    Geometry3d oGeomOut;
                    // Only names recorded in arrOutputNames receive the caller's matrix. Any new
                    // output added above must also be recorded, or it will stay in the local
                    // frame.
                    for (int i = 0; i < nOutputs; i++)
                    {
                        oGeomOut = (Geometry3d)outputs[arrOutputNames[i]];
                        oGeomOut.Transform(matrix);
                    }
                }
            }
            catch { if (ToDoListMessage == null) { ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(220, "Error in AddSheild")); } }
        }

        /// <summary>
        /// Method for adding Shield shape
        /// </summary>
        /// <param name="angle1">Angle 1</param>
        /// <param name="angle2">Angle 2</param>
        /// <param name="angle3">Angle 3</param>
        /// <param name="angle4">Angle 4</param>
        /// <param name="diameter">Diameter</param>
        /// <param name="thickness1">Thickness 1</param>
        /// <param name="thickness2">Thickness 2</param>
        /// <param name="length1">Length1</param>
        /// <param name="length2">Length2</param>
        /// <param name="rotAngle">Angle along pipe axis</param>
        /// <param name="offset1">Offset along pipe axis</param>
        /// <param name="xOffset">X offset for multi</param>
        /// <param name="outputs">Output dictionary</param>
        /// <param name="outputName">Output name</param>
        public void AddShieldShape(double angle1, double angle2, double angle3, double angle4, double diameter, double thickness1, double thickness2, double length1, double length2, double rotAngle, double offset1, double xOffset, OutputDictionary outputs, string outputName)
        {
            // Exceptions in this method set an error message only when no message exists yet.
            // Callers therefore continue normally after a failure here.
            try
            {
                ShieldLineInputs oShieldOut = new ShieldLineInputs();
                double[] adOutputAngle = new double[4];
                double Radius;
                // The angles are converted to degrees because LoadLineData receives them in that
                // form. They are converted back to radians for each CreateArc call.
                adOutputAngle[0] = angle1 * 180 / Math.PI; adOutputAngle[1] = angle2 * 180 / Math.PI;
                adOutputAngle[2] = angle3 * 180 / Math.PI; adOutputAngle[3] = angle4 * 180 / Math.PI;
                Radius = diameter / 2;

                // xOffset moves the whole shape along the pipe axis. The plate is then centred at
                // offset1 + xOffset and spans length1.
                offset1 = offset1 + xOffset;
                //Create Plate1
                SymbolGeometryHelper oSymHelper = new SymbolGeometryHelper();
                Matrix4X4 transformationMatrix = new Matrix4X4();
                Line3d side2;
                Collection<ICurve> plate1Curves = new Collection<ICurve>();
                // LoadLineData fills oShieldOut with the Y/Z endpoints of the side lines that
                // close each plate outline. The angles must already be in degrees at this point.
                LoadLineData(Radius, thickness1, thickness2, adOutputAngle, ref oShieldOut);

                oSymHelper.ActivePosition = new Position(0, 0, 0);
                oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                Arc3d arc1 = oSymHelper.CreateArc(null, Radius + thickness1, adOutputAngle[0] * Math.PI / 180);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                // Each arc is drawn in the XY plane at the origin. A quarter turn about Y places
                // it in a plane normal to the pipe axis, X, before it is moved along X.
                transformationMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                arc1.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Translate(new Vector(offset1 - length1 / 2, 0, 0));
                arc1.Transform(transformationMatrix);
                plate1Curves.Add(arc1);

                oSymHelper = new SymbolGeometryHelper();
                oSymHelper.ActivePosition = new Position(0, 0, 0);
                oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                Arc3d arc2 = oSymHelper.CreateArc(null, Radius + thickness1, adOutputAngle[1] * Math.PI / 180);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                arc2.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                // arc2 is moved to the opposite end and then turned half a turn about Z, which
                // maps (x, y) to (−x, −y). Worked example: with offset1 0 and length1 100, the
                // translation puts it at x = 50 and the turn brings it back to x = −50, next to
                // arc1 but mirrored in Y.
                transformationMatrix.Translate(new Vector(-offset1 + length1 / 2, 0, 0));
                arc2.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                arc2.Transform(transformationMatrix);
                plate1Curves.Add(arc2);

                // The side lines use LoadLineData's Y/Z values at the same X as the arcs, x =
                // offset1 − length1/2, so all curves of the outline lie in one plane.
                side2 = new Line3d(new Position(offset1 - length1 / 2, oShieldOut.SideLine1.StartY, oShieldOut.SideLine1.StartZ),
                        new Position(offset1 - length1 / 2, oShieldOut.SideLine1.EndY, oShieldOut.SideLine1.EndZ));
                plate1Curves.Add(side2);

                oSymHelper = new SymbolGeometryHelper();
                oSymHelper.ActivePosition = new Position(0, 0, 0);
                oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                // The inner arcs repeat the outer ones at the bare radius. The ring between the
                // two radii gives the plate its thickness1.
                Arc3d arcInner = oSymHelper.CreateArc(null, Radius, adOutputAngle[0] * Math.PI / 180);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                arcInner.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Translate(new Vector(offset1 - length1 / 2, 0, 0));
                arcInner.Transform(transformationMatrix);
                plate1Curves.Add(arcInner);

                oSymHelper = new SymbolGeometryHelper();
                oSymHelper.ActivePosition = new Position(0, 0, 0);
                oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                Arc3d arcInner2 = oSymHelper.CreateArc(null, Radius, adOutputAngle[1] * Math.PI / 180);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                arcInner2.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Translate(new Vector(-offset1 + length1 / 2, 0, 0));
                arcInner2.Transform(transformationMatrix);
                transformationMatrix = new Matrix4X4();
                transformationMatrix.SetIdentity();
                transformationMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                arcInner2.Transform(transformationMatrix);
                plate1Curves.Add(arcInner2);
                side2 = new Line3d(new Position(offset1 - length1 / 2, oShieldOut.SideLine2.StartY, oShieldOut.SideLine2.StartZ),
                        new Position(offset1 - length1 / 2, oShieldOut.SideLine2.EndY, oShieldOut.SideLine2.EndZ));
                plate1Curves.Add(side2);

                ComplexString3d complexPlate1 = new ComplexString3d(plate1Curves);
                Vector normalVector = new Vector(1, 0, 0);
                // The closed outline is projected along +X by length1, so the plate runs from
                // offset1 − length1/2 to offset1 + length1/2.
                Projection3d outPlate1 = new Projection3d(complexPlate1, normalVector, length1, true);
                outputs.Add(outputName + "PLT1", outPlate1);

                // Plate 2 is built only when it has a thickness and plate 1 has both angles. Its
                // arcs use radius + thickness2 for the outer edge and length2 for the extrusion.
                if (thickness2 > 0 && angle1 > 0 && angle2 > 0)
                {
                    plate1Curves = new Collection<ICurve>();
                    oSymHelper = new SymbolGeometryHelper();
                    oSymHelper.ActivePosition = new Position(0, 0, 0);
                    oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Arc3d arc3 = oSymHelper.CreateArc(null, Radius + thickness2, adOutputAngle[2] * Math.PI / 180);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    // A negative quarter turn about Y, instead of the positive one used for plate
                    // 1, places plate 2's arcs on the opposite side of the pipe.
                    transformationMatrix.Rotate(-Math.PI / 2, new Vector(0, 1, 0));
                    arc3.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Translate(new Vector(offset1 - length2 / 2, 0, 0));
                    arc3.Transform(transformationMatrix);
                    plate1Curves.Add(arc3);

                    oSymHelper = new SymbolGeometryHelper();
                    oSymHelper.ActivePosition = new Position(0, 0, 0);
                    oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Arc3d arc4 = oSymHelper.CreateArc(null, Radius + thickness2, adOutputAngle[3] * Math.PI / 180);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Rotate(-Math.PI / 2, new Vector(0, 1, 0));
                    arc4.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Translate(new Vector(-offset1 + length2 / 2, 0, 0));
                    arc4.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc4.Transform(transformationMatrix);
                    plate1Curves.Add(arc4);

                    side2 = new Line3d(new Position(offset1 - length2 / 2, oShieldOut.SideLine3.StartY, oShieldOut.SideLine3.StartZ),
                            new Position(offset1 - length2 / 2, oShieldOut.SideLine3.EndY, oShieldOut.SideLine3.EndZ));
                    plate1Curves.Add(side2);

                    oSymHelper = new SymbolGeometryHelper();
                    oSymHelper.ActivePosition = new Position(0, 0, 0);
                    oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Arc3d arcInner3 = oSymHelper.CreateArc(null, Radius, adOutputAngle[2] * Math.PI / 180);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Rotate(-Math.PI / 2, new Vector(0, 1, 0));
                    arcInner3.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Translate(new Vector(offset1 - length2 / 2, 0, 0));
                    arcInner3.Transform(transformationMatrix);
                    plate1Curves.Add(arcInner3);

                    oSymHelper = new SymbolGeometryHelper();
                    oSymHelper.ActivePosition = new Position(0, 0, 0);
                    oSymHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Arc3d arcInner4 = oSymHelper.CreateArc(null, Radius, adOutputAngle[3] * Math.PI / 180);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Rotate(-Math.PI / 2, new Vector(0, 1, 0));
                    arcInner4.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Translate(new Vector(-offset1 + length2 / 2, 0, 0));
                    arcInner4.Transform(transformationMatrix);
                    transformationMatrix = new Matrix4X4();
                    transformationMatrix.SetIdentity();
                    transformationMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    arcInner4.Transform(transformationMatrix);
                    plate1Curves.Add(arcInner4);

                    side2 = new Line3d(new Position(offset1 - length2 / 2, oShieldOut.SideLine4.StartY, oShieldOut.SideLine4.StartZ),
                            new Position(offset1 - length2 / 2, oShieldOut.SideLine4.EndY, oShieldOut.SideLine4.EndZ));
                    plate1Curves.Add(side2);
                    ComplexString3d complexString3d = new ComplexString3d(plate1Curves);
                    Vector normalVector2 = new Vector(1, 0, 0);
                    Projection3d outPlate2 = new Projection3d(complexString3d, normalVector2, length2, true);
                    outputs.Add(outputName + "PLT2", outPlate2);
                }
                Geometry3d geomOut;
                Matrix4X4 transformationMatrix1 = new Matrix4X4();
                // A positive rotAngle turns both plates about the pipe axis, X. The multi-plate
                // clips in AddShield use π/2 for this.
                if (rotAngle > 0)
                {
                    transformationMatrix1.Rotate(rotAngle, new Vector(1, 0, 0));
                    geomOut = (Geometry3d)outputs[outputName + "PLT1"];
                    geomOut.Transform(transformationMatrix1);
                    geomOut = (Geometry3d)outputs[outputName + "PLT2"];
                    geomOut.Transform(transformationMatrix1);
                }

            }
            catch { if (ToDoListMessage == null) { ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(221, "Error in AddShieldShape")); } }
        }
    }
}
