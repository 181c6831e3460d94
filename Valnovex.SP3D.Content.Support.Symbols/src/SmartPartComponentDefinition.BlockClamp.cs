/*
 * Builds the solid parts of a block clamp from the values in a BlockClampInputs and stores each
 * one in the output dictionary. Plate data for a top and a bottom shape is looked up first. The
 * bottom plate then sets the depth of the base plate, stanchion and channel clips, and the top
 * plate sets the height of the nut. Each box is made in a local frame, given a three-quarter turn
 * about Z and then moved by the caller's matrix. Bolt rows are added by AddBoltsByRow and moved
 * afterwards by TransformBoltRow. Any exception stops the build, and the only trace left is a
 * to-do error message.
 */
using System;
using System.Text;
using System.Xml.Serialization;

using Microsoft.Win32;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Structure.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// A part is built only when its own sizes pass their tests, so zeroed inputs leave that
        /// part out of outputs. The matrix places every box, the nut and every bolt in the caller's
        /// frame, and outputName starts the keys of those parts.
        /// </summary>
        public void AddBlockClamp(BlockClampInputs blockClamp, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                // The top-shape data is read only by the nut placement below; the bottom-shape
                // data is read by the base plate, stanchion and channel clips. Both are loaded
                // before any part is built, so if either lookup throws, the catch below is reached
                // before anything is added.
                PlateInputs midPlateDataTopShape = LoadPlateDataByQuery(blockClamp.MidPlateTopShape);
                PlateInputs midPlateDataBotShape = LoadPlateDataByQuery(blockClamp.MidPlateBotShape);

                // One helper and one transform serve the base plate. Later parts replace both,
                // because ActivePosition and the rotation are set on the objects themselves.
                SymbolGeometryHelper oGeometryHelper = new SymbolGeometryHelper();
                Matrix4X4 oTransform = new Matrix4X4();

                Projection3d basePlate;
                // The base plate is built only when all three of its sizes are positive. In every
                // branch its start depth is Thickness3 below the stanchion's start depth in the
                // next block, which uses the same branch tests. For example, bottom length1 50,
                // curvedEndY 20, Thickness4 10 and Thickness3 12 give -92 here against -80 for the
                // stanchion.
                if (blockClamp.Width3 > 0 && blockClamp.Length3 > 0 && blockClamp.Thickness3 > 0)
                {
                    // When the plate-2 sizes are all zero, the depth comes from the bottom plate's
                    // length1 plus its curvedEndY. A negative curvedEndY uses the same formula, so
                    // it raises the part: length1 50 with curvedEndY -20 gives 30 before the
                    // thicknesses are added.
                    if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY > 0)
                    {
                        // X and Y start at minus half the width and minus half the length, which
                        // centres the box on the Z axis in plan.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width3 / 2), -(blockClamp.Length3 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness4 + blockClamp.Thickness3));
                        basePlate = oGeometryHelper.CreateBox(null, blockClamp.Width3, blockClamp.Length3, blockClamp.Thickness3, 9);
                        // The three-quarter turn about Z is applied in the local frame, before the
                        // caller's matrix. The box's width therefore ends up along Y and its
                        // length along X, and the turn is about the clamp's own Z axis, not the
                        // placed one.
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        basePlate.Transform(oTransform);
                        basePlate.Transform(matrix);
                        outputs.Add($"{outputName}BasePlate", basePlate);
                    }
                    else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY < 0)
                    {
                        // Same depth formula as the branch above; only the sign of curvedEndY
                        // differs between the two tests.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width3 / 2), -(blockClamp.Length3 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness4 + blockClamp.Thickness3));
                        basePlate = oGeometryHelper.CreateBox(null, blockClamp.Width3, blockClamp.Length3, blockClamp.Thickness3, 9);
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        basePlate.Transform(oTransform);
                        basePlate.Transform(matrix);
                        outputs.Add($"{outputName}BasePlate", basePlate);
                    }
                    else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY == 0 && midPlateDataBotShape.curvedEndRad == 0)
                    {
                        // When curvedEndY and curvedEndRad are both zero, half of Diameter1 takes
                        // the place of curvedEndY. For example, length1 50 and Diameter1 60 give a
                        // depth of 80 before the plate thicknesses are added.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width3 / 2), -(blockClamp.Length3 / 2), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness4 + blockClamp.Thickness3));
                        basePlate = oGeometryHelper.CreateBox(null, blockClamp.Width3, blockClamp.Length3, blockClamp.Thickness3, 9);
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        basePlate.Transform(oTransform);
                        basePlate.Transform(matrix);
                        outputs.Add($"{outputName}BasePlate", basePlate);
                    }
                    else
                    {
                        // Reached when any plate-2 size is set, or when curvedEndY is zero but
                        // curvedEndRad is not. The depth then comes from Height2 alone: Height2
                        // 75, Thickness4 10 and Thickness3 12 start the box at -97.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width3 / 2), -(blockClamp.Length3 / 2), -(blockClamp.Height2 + blockClamp.Thickness4 + blockClamp.Thickness3));
                        basePlate = oGeometryHelper.CreateBox(null, blockClamp.Width3, blockClamp.Length3, blockClamp.Thickness3, 9);
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        basePlate.Transform(oTransform);
                        basePlate.Transform(matrix);
                        outputs.Add($"{outputName}BasePlate", basePlate);
                    }
                }

                Projection3d stanchion;
                // The stanchion is built only when Width4, Length4 and Thickness4 are all
                // positive. Thickness4 is also part of the base plate's depth, so the base plate
                // leaves room for a stanchion even when this block is skipped.
                if (blockClamp.Width4 > 0 && blockClamp.Length4 > 0 && blockClamp.Thickness4 > 0)
                {
                    // A new helper for each part keeps the stanchion from inheriting anything set
                    // on the base plate's helper.
                    oGeometryHelper = new SymbolGeometryHelper();

                    if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY > 0)
                    {
                        // The start depth is Thickness4 below the depth given by the bottom plate,
                        // which is exactly the stanchion's own thickness.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width4 / 2), -(blockClamp.Length4 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness4));
                        stanchion = oGeometryHelper.CreateBox(null, blockClamp.Width4, blockClamp.Length4, blockClamp.Thickness4, 9);
                        // A new matrix makes the rotation start from identity, so it is not
                        // combined with the rotation already set for the base plate.
                        oTransform = new Matrix4X4();
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        stanchion.Transform(oTransform);
                        stanchion.Transform(matrix);
                        outputs.Add($"{outputName}Stanchion", stanchion);

                    }
                    else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY < 0)
                    {
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width4 / 2), -(blockClamp.Length4 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness4));
                        stanchion = oGeometryHelper.CreateBox(null, blockClamp.Width4, blockClamp.Length4, blockClamp.Thickness4, 9);
                        oTransform = new Matrix4X4();
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        stanchion.Transform(oTransform);
                        stanchion.Transform(matrix);
                        outputs.Add($"{outputName}Stanchion", stanchion);
                    }
                    else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY == 0 && midPlateDataBotShape.curvedEndRad == 0)
                    {
                        // Same Diameter1 fallback as the base plate, used when the bottom plate
                        // has neither curvedEndY nor curvedEndRad.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width4 / 2), -(blockClamp.Length4 / 2), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness4));
                        stanchion = oGeometryHelper.CreateBox(null, blockClamp.Width4, blockClamp.Length4, blockClamp.Thickness4, 9);
                        oTransform = new Matrix4X4();
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        stanchion.Transform(oTransform);
                        stanchion.Transform(matrix);
                        outputs.Add($"{outputName}Stanchion", stanchion);
                    }
                    else
                    {
                        // Height2 fallback, matching the base plate's last branch so the two keep
                        // the same Thickness3 spacing.
                        oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width4 / 2), -(blockClamp.Length4 / 2), -(blockClamp.Height2 + blockClamp.Thickness4));
                        stanchion = oGeometryHelper.CreateBox(null, blockClamp.Width4, blockClamp.Length4, blockClamp.Thickness4, 9);
                        oTransform = new Matrix4X4();
                        oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                        stanchion.Transform(oTransform);
                        stanchion.Transform(matrix);
                        outputs.Add($"{outputName}Stanchion", stanchion);
                    }
                }

                // One matrix is reused for the clamp shapes. A new one replaces it before the
                // second shape, so the first shape's offset does not carry into the second.
                Matrix4X4 tempHalf1ShapeMatrix = new Matrix4X4();

                // The shape branches are tested in order. First come two shapes split along Y by
                // Offset1, which need Diameter2 and Offset1 positive; Height3 decides whether the
                // second shape is flipped. Failing that, a positive Offset3 splits two shapes
                // along X. Failing that, one shape sits at the origin. With Diameter1 not
                // positive, no shape is made.
                if (blockClamp.Diameter1 > 0 && blockClamp.Diameter2 > 0 && blockClamp.Offset1 > 0 && blockClamp.Height3 == 0)
                {
                    // Offset1 is the distance between the two shapes: Offset1 100 puts the first
                    // at Y -50 and the second at Y +50. These shape names carry no outputName
                    // prefix, and after these calls this method applies no further matrix to the
                    // shapes.
                    tempHalf1ShapeMatrix.Translate(new Vector(0, -(blockClamp.Offset1 / 2), 0));
                    AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape1");
                    tempHalf1ShapeMatrix = new Matrix4X4();
                    // Transforming the vector by a new identity matrix leaves it unchanged, so
                    // this is a plain shift of +Offset1/2.
                    tempHalf1ShapeMatrix.Translate(tempHalf1ShapeMatrix.Transform(new Vector(0, (blockClamp.Offset1 / 2), 0)));
                    AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape2");
                }
                else if (blockClamp.Diameter1 > 0 && blockClamp.Diameter2 >0 && blockClamp.Offset1 > 0 && blockClamp.Height3 >0)
                {
                    // With Height3 set, the second shape gets a half turn about X. When both
                    // Width1 and Width2 are zero, it also gets a Z term of Height3 minus Height2;
                    // otherwise it gets none.
                    if (blockClamp.Width1 == 0 && blockClamp.Width2 == 0)
                    {
                        tempHalf1ShapeMatrix.Translate(tempHalf1ShapeMatrix.Transform(new Vector(0, -(blockClamp.Offset1 / 2), 0)));
                        AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape1");
                        tempHalf1ShapeMatrix = new Matrix4X4();
                        tempHalf1ShapeMatrix.Rotate(Math.PI, new Vector(1, 0, 0));
                        // The shift vector is first passed through the half turn about X, which
                        // negates its Y and Z. For example, Offset1 100, Height3 80 and Height2 60
                        // make (0, 50, 20) into (0, -50, -20) before it is used.
                        tempHalf1ShapeMatrix.Translate(tempHalf1ShapeMatrix.Transform(new Vector(0, (blockClamp.Offset1 / 2), blockClamp.Height3 - blockClamp.Height2)));
                        AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape2");
                    }
                    else
                    {
                        tempHalf1ShapeMatrix.Translate(tempHalf1ShapeMatrix.Transform(new Vector(0, -(blockClamp.Offset1 / 2), 0)));
                        AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape1");
                        tempHalf1ShapeMatrix = new Matrix4X4();
                        tempHalf1ShapeMatrix.Rotate(Math.PI, new Vector(1, 0, 0));
                        // Here the flipped second shape gets only the Offset1/2 term, turned the
                        // same way, with no Height3 term.
                        tempHalf1ShapeMatrix.Translate(tempHalf1ShapeMatrix.Transform(new Vector(0, (blockClamp.Offset1 / 2), 0)));
                        AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape2");
                    }
                }
                else if (blockClamp.Diameter1 > 0 && blockClamp.Offset3 > 0)
                {
                    // Offset3 splits the two shapes along X instead: Offset3 80 gives X -40 and X
                    // +40. SetIdentity sets the starting state before each translation.
                    tempHalf1ShapeMatrix.SetIdentity();
                    tempHalf1ShapeMatrix.Translate(new Vector(-(blockClamp.Offset3 / 2), 0, 0));
                    AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape1");
                    tempHalf1ShapeMatrix = new Matrix4X4();
                    tempHalf1ShapeMatrix.SetIdentity();
                    tempHalf1ShapeMatrix.Translate(new Vector((blockClamp.Offset3 / 2), 0, 0));
                    AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape2");
                }
                else if (blockClamp.Diameter1 > 0)
                    AddBlockClampShape(blockClamp, tempHalf1ShapeMatrix, outputs, "BlockClampShape1");

                // The nut is built only when Thickness6, Width7 and Width8 are all positive.
                // Width7 and Width8 become the nut's two shape widths, and Thickness6 becomes its
                // length.
                if (blockClamp.Thickness6 > 0 && blockClamp.Width7 > 0 && blockClamp.Width8 > 0)
                {
                    var nutInputs = new NutInputs();
                    nutInputs.ShapeType = (int)blockClamp.ShapeType;
                    nutInputs.ShapeWidth1 = blockClamp.Width7;
                    nutInputs.ShapeWidth2 = blockClamp.Width8;
                    nutInputs.ShapeLength = blockClamp.Thickness6;
                    // Only Origin is set on this matrix, so the nut is moved straight along Z with
                    // no turn before the caller's matrix is applied.
                    Matrix4X4 tempPinShapeMatrix = new Matrix4X4();
                    Projection3d nut;

                    // The nut's height follows the same rules as the depths below the clamp, but
                    // reads the top plate. With the plate-1 sizes all zero, it sits at length1
                    // plus curvedEndY: 50 and 20 give Z 70. Otherwise it sits at Height1.
                    if (blockClamp.Width1 == 0 && blockClamp.Length1 == 0 && blockClamp.Thickness1 == 0 && midPlateDataTopShape.curvedEndY > 0)
                    {
                        tempPinShapeMatrix.Origin = new Position(0, 0, midPlateDataTopShape.length1 + midPlateDataTopShape.curvedEndY);
                        AddNut(nutInputs, tempPinShapeMatrix, outputs, $"{outputName}ThreadedConnection");
                        // AddNut stores the nut under the given key. The nut is read back here so
                        // the caller's matrix is applied after its local placement. A value that
                        // is not a Projection3d makes the cast throw, which ends in the catch
                        // below.
                        nut = (Projection3d)outputs[$"{outputName}ThreadedConnection"];
                        nut.Transform(matrix);
                    }
                    else if (blockClamp.Width1 == 0 && blockClamp.Length1 == 0 && blockClamp.Thickness1 == 0 && midPlateDataTopShape.curvedEndY < 0)
                    {
                        tempPinShapeMatrix.Origin = new Position(0, 0, midPlateDataTopShape.length1 + midPlateDataTopShape.curvedEndY);
                        AddNut(nutInputs, tempPinShapeMatrix, outputs, $"{outputName}ThreadedConnection");
                        nut = (Projection3d)outputs[$"{outputName}ThreadedConnection"];
                        nut.Transform(matrix);
                    }
                    else if (blockClamp.Width1 == 0 && blockClamp.Length1 == 0 && blockClamp.Thickness1 == 0 && midPlateDataTopShape.curvedEndY == 0 && midPlateDataTopShape.curvedEndRad == 0)
                    {
                        // A nonzero trCornerY takes the place of the curved end, and its absolute
                        // value is used. Both -15 and 15 therefore lift the nut to length1 + 15,
                        // which is 65 for length1 50.
                        if (midPlateDataTopShape.trCornerY != 0)
                        {
                            tempPinShapeMatrix.Origin = new Position(0, 0, midPlateDataTopShape.length1 + Math.Abs(midPlateDataTopShape.trCornerY));
                            AddNut(nutInputs, tempPinShapeMatrix, outputs, $"{outputName}ThreadedConnection");
                            nut = (Projection3d)outputs[$"{outputName}ThreadedConnection"];
                            nut.Transform(matrix);
                        }
                        else
                        {
                            // With no curved end and no corner value, half of Diameter1 is used:
                            // length1 50 and Diameter1 60 give Z 80.
                            tempPinShapeMatrix.Origin = new Position(0, 0, midPlateDataTopShape.length1 + (blockClamp.Diameter1 / 2));
                            AddNut(nutInputs, tempPinShapeMatrix, outputs, $"{outputName}ThreadedConnection");
                            nut = (Projection3d)outputs[$"{outputName}ThreadedConnection"];
                            nut.Transform(matrix);
                        }
                    }
                    else
                    {
                        // Any plate-1 size set, or a curvedEndRad without curvedEndY, puts the nut
                        // at Height1 directly.
                        tempPinShapeMatrix.Origin = new Position(0, 0, blockClamp.Height1);
                        AddNut(nutInputs, tempPinShapeMatrix, outputs, $"{outputName}ThreadedConnection");

                        nut = (Projection3d)outputs[$"{outputName}ThreadedConnection"];
                        nut.Transform(matrix);
                    }
                }

                Projection3d channelClip;
                // Channel clips need Width5, Length5 and Thickness5 all positive. The Diameter2 ==
                // 0 and Diameter2 != 0 tests keep the two blocks below from both running, so
                // ChannelClip1 and ChannelClip2 are each added at most once.
                if (blockClamp.Width5 > 0 && blockClamp.Length5 > 0 && blockClamp.Thickness5 > 0)
                {
                    // Without Diameter2, the two clip start positions are Width6 apart in X. For
                    // example, Width6 200 and Width5 20 give X starts of -110 and 90. The
                    // three-quarter turn then moves that spread onto Y.
                    if (blockClamp.Diameter2 == 0)
                    {
                        if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY > 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            // The depth uses the same bottom-plate rules as the stanchion, but
                            // with Thickness5 in place of Thickness4.
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY < 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY == 0 && midPlateDataBotShape.curvedEndRad == 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            // Diameter1 fallback for the depth, as for the base plate and
                            // stanchion.
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            // Height2 fallback for the depth, used when plate 2 has any size or
                            // the bottom plate has only a curvedEndRad.
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(blockClamp.Height2 + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Width6 / 2) - (blockClamp.Width5 / 2), -(blockClamp.Length5 / 2), -(blockClamp.Height2 + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                    }

                    // These tests check for nonzero rather than positive values. Each clip starts
                    // half of Offset1 plus half the bottom plate's width1 from the centre: Offset1
                    // 100 and width1 40 give X -70 for the first clip and +70 for the second.
                    if (blockClamp.Diameter1 != 0 && blockClamp.Diameter2 != 0 && blockClamp.Offset1 != 0)
                    {
                        if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY > 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Offset1 / 2) - (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            // The second clip's Y start is also lowered by Width5, so the two
                            // clips are not mirror images in Y.
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Offset1 / 2) + (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2) - (blockClamp.Width5), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY < 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Offset1 / 2) - (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Offset1 / 2) + (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2) - (blockClamp.Width5), -(midPlateDataBotShape.length1 + midPlateDataBotShape.curvedEndY + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else if (blockClamp.Width2 == 0 && blockClamp.Length2 == 0 && blockClamp.Thickness2 == 0 && midPlateDataBotShape.curvedEndY == 0 && midPlateDataBotShape.curvedEndRad == 0)
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Offset1 / 2) - (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Offset1 / 2) + (midPlateDataBotShape.width1 / 2), -(blockClamp.Length5 / 2) - (blockClamp.Width5), -(midPlateDataBotShape.length1 + (blockClamp.Diameter1 / 2) + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                        else
                        {
                            oGeometryHelper = new SymbolGeometryHelper();
                            // Here Width2 takes the place of the bottom plate's width1, and the
                            // second clip gets no extra Y shift.
                            oGeometryHelper.ActivePosition = new Position(-(blockClamp.Offset1 / 2) - (blockClamp.Width2 / 2), -(blockClamp.Length5 / 2), -(blockClamp.Height2 + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip1", channelClip);

                            oGeometryHelper = new SymbolGeometryHelper();
                            oGeometryHelper.ActivePosition = new Position((blockClamp.Offset1 / 2) + (blockClamp.Width2 / 2), -(blockClamp.Length5 / 2), -(blockClamp.Height2 + blockClamp.Thickness5));
                            channelClip = oGeometryHelper.CreateBox(null, blockClamp.Width5, blockClamp.Length5, blockClamp.Thickness5, 9);
                            oTransform = new Matrix4X4();
                            oTransform.Rotate(Math.PI * 1.5, new Vector(0, 0, 1));
                            channelClip.Transform(oTransform);
                            channelClip.Transform(matrix);
                            outputs.Add($"{outputName}ChannelClip2", channelClip);
                        }
                    }
                }

                // Bolts are made only when the pin diameter, pin length and first-row quantity are
                // positive. If Multi2Qty is zero, the second TransformBoltRow call has nothing to
                // move.
                if (blockClamp.Pin1Diameter > 0 && blockClamp.Pin1Length > 0 && blockClamp.Multi1Qty > 0)
                {
                    // The first argument to AddBoltsByRow follows the clamp layout. It is Length1
                    // plus Offset3 for an X split, Width1 plus Offset1 for a Y split, and Length1
                    // alone otherwise. The row offset is -Offset4 for row 1 and +Offset5 for row
                    // 2, so positive values put the rows on opposite sides.
                    if (blockClamp.Diameter1 > 0 && blockClamp.Offset3 > 0)
                    {
                        AddBoltsByRow(blockClamp.Length1 + blockClamp.Offset3, blockClamp.Multi1Qty, blockClamp.Multi1LocateBy, blockClamp.Multi1Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, -(blockClamp.Offset4), 90, 1, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        // The bolt keys are built as prefix, row number and index, so Bolt10 and
                        // Bolt11 are the first two bolts of row 1. Every bolt of the row gets the
                        // caller's matrix here.
                        TransformBoltRow(outputs, $"{outputName}Bolt1", blockClamp.Multi1Qty, matrix);
                        // Row 2 keeps row 1's pin diameter and length but uses its own quantity,
                        // locate-by value and location.
                        AddBoltsByRow(blockClamp.Length1 + blockClamp.Offset3, blockClamp.Multi2Qty, blockClamp.Multi2LocateBy, blockClamp.Multi2Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, blockClamp.Offset5, 90, 2, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        TransformBoltRow(outputs, $"{outputName}Bolt2", blockClamp.Multi2Qty, matrix);
                    }
                    else if (blockClamp.Diameter1 > 0 && blockClamp.Diameter2 > 0 && blockClamp.Offset1 > 0)
                    {
                        AddBoltsByRow(blockClamp.Width1 + blockClamp.Offset1, blockClamp.Multi1Qty, blockClamp.Multi1LocateBy, blockClamp.Multi1Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, -(blockClamp.Offset4), 90, 1, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        TransformBoltRow(outputs, $"{outputName}Bolt1", blockClamp.Multi1Qty, matrix);
                        AddBoltsByRow(blockClamp.Width1 + blockClamp.Offset1, blockClamp.Multi2Qty, blockClamp.Multi2LocateBy, blockClamp.Multi2Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, blockClamp.Offset5, 90, 2, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        TransformBoltRow(outputs, $"{outputName}Bolt2", blockClamp.Multi2Qty, matrix);
                    }
                    else
                    {
                        // With neither split tested above, Length1 alone is passed.
                        AddBoltsByRow(blockClamp.Length1, blockClamp.Multi1Qty, blockClamp.Multi1LocateBy, blockClamp.Multi1Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, -(blockClamp.Offset4), 90, 1, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        TransformBoltRow(outputs, $"{outputName}Bolt1", blockClamp.Multi1Qty, matrix);
                        AddBoltsByRow(blockClamp.Length1, blockClamp.Multi2Qty, blockClamp.Multi2LocateBy, blockClamp.Multi2Location, blockClamp.Pin1Diameter, blockClamp.Pin1Length, blockClamp.Offset5, 90, 2, outputs, $"{outputName}Bolt", $"{outputName}Bolt");
                        TransformBoltRow(outputs, $"{outputName}Bolt2", blockClamp.Multi2Qty, matrix);
                    }
                }
            }
            catch
            {
                // Any exception from the steps above ends here. Parts already added stay in
                // outputs. An existing to-do message is kept rather than overwritten, so the first
                // recorded problem is the one reported.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(153, "Error in AddBlockClamp"));
            }
        }

        /// <summary>
        /// Applies the matrix to each bolt of one row, keyed by row prefix and index.
        /// </summary>
        private void TransformBoltRow(OutputDictionary outputs, string rowKeyPrefix, double qty, Matrix4X4 matrix)
        {
            // qty is a double, so the loop runs for each whole number below it: 3 gives keys
            // ending 0, 1 and 2, and 2.5 also gives three. Each key must hold a Projection3d, or
            // the cast throws.
            for (int i = 0; i < qty; i++)
                ((Projection3d)outputs[$"{rowKeyPrefix}{i}"]).Transform(matrix);
        }
    }
}
