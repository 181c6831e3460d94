using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle.Services;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds UBolt Geometry beyond the pipe circumference
        /// </summary>
        /// <param name="uBolt">The u bolt inputs as specified by user.</param>
        /// <param name="pipeOD">The pipe outer diameter.</param>
        /// <param name="matrix">the Orientation matrix of the smart part.</param>
        /// <param name="outputs">The output source.</param>
        /// <param name="outputName">The name of the output.</param>
        public void AddUBolt(UBoltInputs uBolt, double pipeOD, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            // Any exception raised while building geometry ends in the catch below, which turns it
            // into a warning.
            try
            {
                Boolean clampIntersectsUBolt = false;
                // Centre-to-centre leg spacing minus one rod diameter gives the clear inner span.
                // For example, width 100 and rod 12 give 88, so an 80 OD pipe fits.
                double clearRodWidth = uBolt.UBoltWidth - uBolt.UBoltRodDia;
                SymbolGeometryHelper vector = new SymbolGeometryHelper();
                Vector localZ = new Vector(0, 0, 1);
                Vector localX = localZ.GetOrthogonalVector();
                // Works out as pipeOD/2 minus half the leg spacing (width − rod)/2. For example,
                // OD 80, width 100 and rod 12 give 40 − 44 = −4. It shifts the leg tops and the
                // elbow centre vertically.
                double localUBoltVerticalClearance = -((uBolt.UBoltWidth - uBolt.UBoltRodDia) / 2 - pipeOD / 2);
                double localBendRadius = 0;

                if (uBolt.UBoltFlatSpot > 0)
                //if flat spot is set, modify the bend radius to accomodate it
                {
                    // Simplifies to UBoltFlatSpot/2; for example, width 100 and flat 30 give 50 −
                    // 35 = 15. It is added to the leg lengths, so the legs run higher when a flat
                    // spot is set.
                    localBendRadius =
                        uBolt.UBoltWidth / 2 -
                        (uBolt.UBoltWidth - uBolt.UBoltFlatSpot) / 2;
                    if (uBolt.UBoltDia2 > 0)
                        localBendRadius =
                            uBolt.UBoltWidth / 2 -
                            (uBolt.UBoltWidth - uBolt.UBoltFlatSpot) / 2;
                }

                // True means the pipe fits inside the clear span (OD ≤ width − rod). Geometry is
                // built only in that case; otherwise the "Outside Pipe Diameter is too large"
                // message is set.
                clampIntersectsUBolt = pipeOD <= clearRodWidth;

                // If the width is zero or both diameters are non-positive, nothing is drawn and no
                // message is set.
                if (uBolt.UBoltWidth > 0 && (uBolt.UBoltRodDia > 0 || uBolt.UBoltDia2 > 0))
                {
                    if (clampIntersectsUBolt)
                    {
                        if (uBolt.UBoltRodDia <= 0)
                        {
                            // Later leg and elbow sizes read UBoltRodDia, so from this point they
                            // use the second diameter.
                            uBolt.UBoltRodDia = uBolt.UBoltDia2;  //handles case where 2-dia u bolt but UBolt height is short 
                        }
                        // Create a straight segment of the bolt down to the start of the second diameter.  Up to the end if only one diameter
                        if (uBolt.UBoltDia2Start > 0 && uBolt.UBoltRodDia != 0)
                        {
                            // The leg starts at z = −CenterToEnd + clearance + TopGap and runs
                            // along +z for CenterToEnd − Dia2Start. With 150, 50, −4 and 2 it
                            // spans −152 to −52, which is exactly where the second-diameter
                            // segment begins.
                            vector = new SymbolGeometryHelper();
                            vector.ActivePosition = new Position(
                                0,
                                uBolt.UBoltWidth / 2,
                                -uBolt.UBoltCenterToEnd + localUBoltVerticalClearance + uBolt.UBoltTopGap);
                            // The cylinder axis is local z. localX is only an orthogonal reference
                            // direction for the helper.
                            vector.SetOrientation(localZ, localX);
                            Projection3d geometrycylinder6 = vector.CreateCylinder(null, uBolt.UBoltRodDia / 2,
                                uBolt.UBoltCenterToEnd - uBolt.UBoltDia2Start);
                            // Geometry is built in local coordinates first and then mapped into
                            // the smart part's orientation.
                            geometrycylinder6.Transform(matrix);
                            outputs.Add(outputName + "StraightDia1Left", geometrycylinder6);


                            if (uBolt.UBoltDia2 > 0) // Second diameter straight
                            {
                                vector = new SymbolGeometryHelper();
                                vector.ActivePosition = new Position(
                                    0,
                                    uBolt.UBoltWidth / 2,
                                    -uBolt.UBoltDia2Start + localUBoltVerticalClearance + uBolt.UBoltTopGap);
                                vector.SetOrientation(localZ, localX);
                                // Runs from −Dia2Start + clearance + TopGap up to clearance +
                                // TopGap + localBendRadius, which is the height the top geometry
                                // starts from.
                                Projection3d geometrycylinder7 = vector.CreateCylinder(null, uBolt.UBoltDia2 / 2,
                                    uBolt.UBoltDia2Start + localBendRadius);
                                geometrycylinder7.Transform(matrix);
                                outputs.Add(outputName + "StraightDia2Left", geometrycylinder7);
                            }

                            // Create both sides of the U bolt if 2 sided is chosen
                            if (uBolt.UBoltOneSided == 2)
                            {
                                // The mirrored leg at y = −width/2 is drawn only when
                                // UBoltOneSided equals 2. Any other value leaves only the left
                                // leg.
                                vector = new SymbolGeometryHelper();
                                vector.ActivePosition = new Position(
                                    0,
                                    -uBolt.UBoltWidth / 2,
                                    -uBolt.UBoltCenterToEnd + localUBoltVerticalClearance +
                                    uBolt.UBoltTopGap);
                                vector.SetOrientation(localZ, localX);
                                Projection3d geometrycylinder8 = vector.CreateCylinder(null, uBolt.UBoltRodDia / 2,
                                    uBolt.UBoltCenterToEnd - uBolt.UBoltDia2Start);
                                geometrycylinder8.Transform(matrix);
                                outputs.Add(outputName + "StraightDia1Right", geometrycylinder8);

                                if (uBolt.UBoltDia2 > 0) // Second diameter
                                {
                                    vector = new SymbolGeometryHelper();
                                    vector.ActivePosition = new Position(
                                        0,
                                        -uBolt.UBoltWidth / 2,
                                        -uBolt.UBoltDia2Start + localUBoltVerticalClearance +
                                        uBolt.UBoltTopGap);
                                    vector.SetOrientation(localZ, localX);
                                    Projection3d geometrycylinder7 = vector.CreateCylinder(null,
                                        uBolt.UBoltDia2 / 2, uBolt.UBoltDia2Start + localBendRadius);
                                    geometrycylinder7.Transform(matrix);
                                    outputs.Add(outputName + "StraightDia2Right", geometrycylinder7);
                                }
                            }
                        }
                        else // One diameter bolt to center
                        {
                            // This branch also runs when Dia2Start ≤ 0. It uses one cylinder of
                            // the rod diameter from the bottom end up to clearance + TopGap +
                            // localBendRadius.
                            vector = new SymbolGeometryHelper();
                            vector.ActivePosition = new Position(
                                0,
                                uBolt.UBoltWidth / 2,
                                -uBolt.UBoltCenterToEnd + localUBoltVerticalClearance + uBolt.UBoltTopGap);
                            vector.SetOrientation(localZ, localX);
                            Projection3d geometrycylinder6 = vector.CreateCylinder(null, uBolt.UBoltRodDia / 2,
                                uBolt.UBoltCenterToEnd + localBendRadius);
                            geometrycylinder6.Transform(matrix);
                            outputs.Add(outputName + "StraightDia1Left", geometrycylinder6);

                            // Create both sides of the U bolt if 2 sided is chosen
                            if (uBolt.UBoltOneSided == 2)
                            {
                                vector = new SymbolGeometryHelper();
                                vector.ActivePosition = new Position(
                                    0,
                                    -uBolt.UBoltWidth / 2,
                                    -uBolt.UBoltCenterToEnd + localUBoltVerticalClearance +
                                    uBolt.UBoltTopGap);
                                vector.SetOrientation(localZ, localX);
                                Projection3d geometrycylinder8 = vector.CreateCylinder(null, uBolt.UBoltRodDia / 2,
                                    uBolt.UBoltCenterToEnd + localBendRadius);
                                geometrycylinder8.Transform(matrix);
                                outputs.Add(outputName + "StraightDia1Right", geometrycylinder8);
                            }
                        }

                        //Calculating ROD DIameter
                        double rodDia;
                        // The top of the bolt uses the second diameter when one is set. rodDia
                        // sizes the flat-spot elbows and the flat straight section.
                        if (uBolt.UBoltDia2 > 0)
                            rodDia = uBolt.UBoltDia2;
                        else
                            rodDia = uBolt.UBoltRodDia;

                        // With no flat spot the top is a half torus. Its sweep radius is width/2,
                        // so it joins both leg ends.
                        if (uBolt.UBoltFlatSpot <= 0)
                        {
                            if (uBolt.UBoltDia2 > 0) // Rounded under Top Rod 2
                            {
                                // A circle of radius Dia2/2 at the left leg top is revolved by π
                                // about an x-direction axis through the bolt centre line, ending
                                // at the opposite leg. It is added even when only one leg was
                                // drawn.
                                Revolution3d geometryrevolution11half2 = new Revolution3d(new Circle3d(
                                    new Position(0, uBolt.UBoltWidth / 2,
                                        localUBoltVerticalClearance + uBolt.UBoltTopGap),
                                    new Vector(0, 0, 1), uBolt.UBoltDia2 / 2),
                                    new Vector(1, 0, 0), new Position(0,
                                        0,
                                        localUBoltVerticalClearance + uBolt.UBoltTopGap), Math.PI, true);
                                geometryrevolution11half2.Transform(matrix);
                                outputs.Add(outputName + "Elbow", geometryrevolution11half2);
                            }
                            else if (uBolt.UBoltDia2 == 0) // Rounded under Top Rod
                            {
                                // A negative UBoltDia2 falls through to the empty else, so no
                                // elbow is drawn in that case.
                                Revolution3d geometryrevolution11half = new Revolution3d(new Circle3d(
                                    new Position(0, uBolt.UBoltWidth / 2,
                                        localUBoltVerticalClearance + uBolt.UBoltTopGap),
                                    new Vector(0, 0, 1), uBolt.UBoltRodDia / 2),
                                    new Vector(1, 0, 0), new Position(0,
                                        0,
                                        localUBoltVerticalClearance + uBolt.UBoltTopGap), Math.PI, true);
                                geometryrevolution11half.Transform(matrix);
                                outputs.Add(outputName + "Elbow", geometryrevolution11half);
                            }
                            else
                            {
                            }
                        }
                        else if (uBolt.UBoltFlatSpot > 0 &&
                                 uBolt.UBoltFlatSpot < uBolt.UBoltWidth - rodDia)
                        //Work out how long the flat spot should be and create an elbow radiusing to it at each end
                        {
                            // A flat spot is accepted only if it is narrower than width − rodDia;
                            // width 100 and rod 12 allow up to 88. Anything wider sets the "Width
                            // of Flat Spot is too large" message.
                            double sideOffset;
                            double verticalOffset;
                            Matrix4X4 matrixFlatSpotArc = new Matrix4X4();

                            // sideOffset is the bend radius of each corner elbow; width 100 and
                            // flat 30 give 35.
                            sideOffset = (uBolt.UBoltWidth - uBolt.UBoltFlatSpot)/2;
                            // Places the elbow centres so their tops sit at pipeOD/2 + TopGap +
                            // UBoltRodDia/2, leaving the rod centreline TopGap plus one rod radius
                            // above the pipe. With OD 80, gap 2, rod 12 and sideOffset 35 this
                            // gives 40 + 2 + 6 − 35 = 13, and the tops sit at 48.
                            verticalOffset = pipeOD/2 + uBolt.UBoltTopGap + uBolt.UBoltRodDia/2 -
                                             sideOffset;

                            //LEFT HANDED ELBOW
                            Revolution3d geometryrevolution12left = new Revolution3d(new Circle3d(
                                new Position(0,
                                    uBolt.UBoltWidth/2,
                                    verticalOffset),
                                new Vector(0, 0, 1), rodDia/2),
                                new Vector(1, 0, 0),
                                new Position(0,
                                    uBolt.UBoltWidth/2 - sideOffset,
                                    verticalOffset), Math.PI/2, true);
                            // The left elbow above sweeps a quarter turn from the leg line y =
                            // width/2 about an axis through y = width/2 − sideOffset. It ends at y
                            // = flat/2, at height verticalOffset + sideOffset.
                            geometryrevolution12left.Transform(matrix);
                            outputs.Add(outputName + "FlatElbowLeft", geometryrevolution12left);
                            //RIGHT HANDED ELBOW
                            Revolution3d geometryrevolution12right = new Revolution3d(new Circle3d(
                                new Position(0,
                                    -uBolt.UBoltWidth/2,
                                    verticalOffset),
                                new Vector(0, 0, -1), rodDia/2),
                                new Vector(-1, 0, 0),
                                new Position(0,
                                    -(uBolt.UBoltWidth/2 - sideOffset),
                                    verticalOffset), Math.PI/2, true);
                            // The right elbow mirrors the left one: its circle normal and
                            // revolution axis are negated, so it sweeps from y = −width/2 inward
                            // to y = −flat/2.
                            geometryrevolution12right.Transform(matrix);
                            outputs.Add(outputName + "FlatElbowRight", geometryrevolution12right);

                            //CREATE STRAIGHT FLAT SPOT SECTION SEGMENT OF THE FLAT SPOT
                            vector = new SymbolGeometryHelper();
                            vector.SetOrientation(localZ, localX);
                            // The local placement matrix starts from identity, so only the
                            // rotation and translation below affect the flat section.
                            matrixFlatSpotArc = new Matrix4X4();
                            matrixFlatSpotArc.SetIdentity();

                            //rotate about X axis to abvert from Y axis to Z axis
                            matrixFlatSpotArc.Rotate(Math.PI/2, new Vector(1, 0, 0),
                                new Position(0, 0, 0));
                            //Move from origin to desired position
                            matrixFlatSpotArc.Translate(new Vector(0,
                                uBolt.UBoltFlatSpot/2,
                                verticalOffset + sideOffset));

                            Projection3d geometrycylinderForFlatSpot = vector.CreateCylinder(null, rodDia/2,
                                uBolt.UBoltFlatSpot);
                            // Order matters here: first the local placement for the flat section,
                            // then the part orientation shared by all the other pieces.
                            geometrycylinderForFlatSpot.Transform(matrixFlatSpotArc);
                            geometrycylinderForFlatSpot.Transform(matrix);
                            //Add the FlatSpoit to the output collection

                            outputs.Add(outputName + "FlatSpot", geometrycylinderForFlatSpot);
                        }
                        else
                            base.ToDoListMessage =
                                new ToDoListMessage(ToDoMessageTypes.INCOMPLETEDATA,
                                    SmartPartLocalizer.GetString(51, "Width of Flat Spot is too large for the U Bolt"));
                    }
                    else
                        base.ToDoListMessage =
                            new ToDoListMessage(ToDoMessageTypes.INCOMPLETEDATA,
                                SmartPartLocalizer.GetString(52, "Outside Pipe Diameter is too large for the U Bolt"));
                }
            }
            catch
            {
                // Sets the generic warning only when no message exists yet, so a more specific
                // message set before the failure is kept. Both branches end the method without
                // output for the failed piece.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(54, "Error in AddUBolt")); 
                    return;
                }
                else
                {
                    return;
                }
            }
        }

        /// <summary>
        /// Adds the additional inputs required for the StrutB component.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <param name="endIndex">The end index.</param>
        /// <param name="additionalInputs">The additional inputs.</param>
        public void AddStrutBInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Index layout: start is Length, then +1 RodEnd1Type (default 2), +2 Thickness1,
                // +3 Length1, +4 Diameter1, +5 Gap1. Each assignment inside an argument advances
                // startIndex before the input is built.
                additionalInputs.Add(new InputDouble(startIndex, "Length", "Length", 0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "RodEnd1Type", "RodEnd1Type", 2, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness1", "Thickness1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Length1", "Length1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Diameter1", "Diameter1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Gap1", "Gap1", 0, false));

                // Nut inputs begin after Gap1; for example, a start of 10 puts Gap1 at 15 and the
                // nut inputs from 16.
                startIndex = startIndex + 1;
                // AddNutInputs overwrites this through its own out parameter with the final index
                // after the nut inputs.
                endIndex = startIndex;
                AddNutInputs(startIndex, out endIndex, additionalInputs);
            }
            catch
            {
                // The out parameter must be assigned on this path too. It gets the index reached
                // before the failure.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(100, "Error in adding StrutB Inputs"));
                endIndex = startIndex;
            }
        }

        /// <summary>
        /// Adds the outputs required for the StrutB component
        /// </summary>
        /// <param name="additionalOutputs">The additional outputs to be added.</param>
        public void AddStrutBOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // Three output definitions are registered in a fixed order. If adding fails, a
                // warning is set instead.
                additionalOutputs.Add(new OutputDefinition("StrutBRodEnd1", "StrutBRodEnd1"));
                // RodEnd1 representation
                additionalOutputs.Add(new OutputDefinition("StrutBRodEnd2", "StrutBRodEnd2"));
                additionalOutputs.Add(new OutputDefinition("StrutBShape1", "StrutBShape1"));
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(101, "Error in adding StrutB outputs"));
            }
        }

        /// <summary>
        /// Loads the data.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <returns></returns>
        public StrutBInputs LoadStrutBData(int startIndex)
        {
            StrutBInputs strutBInputs = new StrutBInputs();
            try
            {
                // Reads in the same positional order that AddStrutBInputs declares. Each
                // startIndex += 1 inside an argument advances the index before that read.
                strutBInputs.length = GetDoubleInputValue(startIndex);
                // The cast truncates toward zero, so 2.9 becomes 2. Values outside 1 to 5 stop
                // loading and return an object holding only length and rodEndType.
                strutBInputs.rodEndType = (int)GetDoubleInputValue(startIndex += 1);
                if (strutBInputs.rodEndType < 1 || strutBInputs.rodEndType > 5)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(3, "RodEndType code list value should be between 1 and 5"));
                    return strutBInputs;
                }

                strutBInputs.thickness1 = GetDoubleInputValue(startIndex += 1);

                // Only exactly zero is rejected; negative thickness passes this check.
                if (strutBInputs.thickness1 == 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(103, "Thickness1 value should not be equal to zero"));
                    return strutBInputs;
                }

                strutBInputs.length1 = GetDoubleInputValue(startIndex += 1);
                strutBInputs.diameter1 = GetDoubleInputValue(startIndex += 1);

                // As with thickness, only a zero diameter stops loading. Gap1 and the nut data
                // stay at their defaults.
                if (strutBInputs.diameter1 == 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(102, "Diameter1 value should not be equal to zero"));
                    return strutBInputs;
                }

                strutBInputs.gap1 = GetDoubleInputValue(startIndex += 1);
                // The nut data is read from start + 6, which matches the index AddStrutBInputs
                // passes to AddNutInputs.
                strutBInputs.Nut = LoadNutData(startIndex += 1);
                return strutBInputs;
            }
            catch
            {
                // On an exception the partly filled object is still returned, carrying whatever
                // values were read before the failure.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.WARNING, SmartPartLocalizer.GetString(98, "Error in loading StrutB data"));
                return strutBInputs;
            }
        }
    }
}
