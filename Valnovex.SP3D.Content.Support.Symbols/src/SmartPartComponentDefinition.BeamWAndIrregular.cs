using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Content.Support.Symbols;
using System;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : Valnovex.SP3D.Support.Middle.HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Helper Function
        /// </summary>
        public void DrawBeam_W(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, bool drawAsPlates, OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape", string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0, double extensionPlateLength = 0, double extensionPlateHeight = 0, double extensionPlateThickness = 0, double extensionPlateAxialPosition = 0, double extensionGap = 0, double extensionPlateAngle = 0, double extensionOffset = 0, double flangePlateLength = 0, double webPlateLength = 0, double webVerticalOffset = 0)
        {
            // An exception anywhere below is caught and reported as an error; any shapes added to
            // outputs before the failure stay there.
            try
            {
                double steelwidth = 0;
                double steelHeight1 = 0;
                double flangeThickness1 = 0;
                double webThickness1 = 0;
                double halfLength = 0;
                double extensionPlatePosition = 0;
                double beamLocation = 0;
                double extensionWidth = 0;

                SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                var curCollection = new System.Collections.ObjectModel.Collection<ICurve>();

                // Catalog dimensions are used only when none of the three section strings is "No
                // Value", empty or null. Any argument greater than zero then overrides the
                // matching catalog value: a catalog depth of 300 with steelHeight 0 keeps 300,
                // while steelHeight 250 gives 250.
                if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "" && sectionStandard != null && sectionType != null && sectionName != null)
                {
                    SmartPartComponentDefinition.SteelMember member = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
                    flangeThickness1 = member.flangeThickness;
                    webThickness1 = member.webThickness;
                    steelwidth = member.width;
                    steelHeight1 = member.depth;
                    if (steelWidth > 0) steelwidth = steelWidth;
                    if (steelHeight > 0) steelHeight1 = steelHeight;
                    if (flangeThickness > 0) flangeThickness1 = flangeThickness;
                    if (webThickness > 0) webThickness1 = webThickness;
                }
                else
                {
                    // Without a full section reference the arguments are taken as given, zeros
                    // included.
                    steelwidth = steelWidth;
                    steelHeight1 = steelHeight;
                    flangeThickness1 = flangeThickness;
                    webThickness1 = webThickness;
                }
                // The gap shortens the walls, so every later use of steelHeight1 sees the reduced
                // value: wall height, the default webVerticalOffset and the extension plate base.
                if (hasExtension)
                    steelHeight1 = steelHeight1 - extensionGap;
                beamLocation = steelLength;
                // A zero or negative flange plate length falls back to the beam length, as do
                // webPlateLength and webVerticalOffset below.
                if (flangePlateLength <= 0) flangePlateLength = steelLength;
                if (webPlateLength <= 0) webPlateLength = steelLength;
                // This runs after the gap reduction, so height 200 with gap 20 gives a default
                // cross plate centre of 90, not 100.
                if (webVerticalOffset <= 0) webVerticalOffset = steelHeight1 / 2;
                if (hasExtension)
                {
                    // The width left between the two outer faces, using webThickness1 as the
                    // wall allowance. The extension plates are positioned relative to half of this
                    // value.
                    extensionWidth = steelwidth - 2 * webThickness1;
                }
                // Only a warning is set here. Execution continues, so a zero length still reaches
                // the geometry calls below.
                if (!(beamLocation > 0))
                {
                    // Give warning if steel length is 0. Cannot proceed any further because we need beamLocation for converting the curves to projections.
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(314, "Length is required"));
                }
                // Plate mode gives three separate outputs: one horizontal box between the walls
                // and one vertical box for each wall.
                if (drawAsPlates)
                {
                    oHelper.ActivePosition = new Position(0, 0, webVerticalOffset - flangeThickness1 / 2);
                    oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    // The box width, steelwidth - 2 * webThickness1, is the clear span between the
                    // inner wall faces; width 100 and wall 10 give 80.
                    Projection3d webPlate = oHelper.CreateBox(null, steelwidth - 2 * webThickness1, flangePlateLength, flangeThickness1);
                    webPlate.Transform(matrix);
                    outputs.Add(outputName + "WebPlate", webPlate);

                    // A new helper is created for each box, so no position or orientation carries
                    // over from the previous box.
                    oHelper = new SymbolGeometryHelper();
                    // x = -(steelwidth / 2) + webThickness1 / 2 is the middle of the left wall's
                    // thickness. Width 100 and wall 10 give -45, and the next box mirrors it at
                    // +45.
                    oHelper.ActivePosition = new Position(-(steelwidth / 2) + webThickness1 / 2, 0, steelHeight1 / 2);
                    oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d flangePlate1 = oHelper.CreateBox(null, webThickness1, webPlateLength, steelHeight1);
                    flangePlate1.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate1", flangePlate1);

                    oHelper = new SymbolGeometryHelper();
                    oHelper.ActivePosition = new Position((steelwidth / 2) - webThickness1 / 2, 0, steelHeight1 / 2);
                    oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d flangePlate2 = oHelper.CreateBox(null, webThickness1, webPlateLength, steelHeight1);
                    flangePlate2.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate2", flangePlate2);
                }
                else
                {
                    // In profile mode the same warning is assigned a second time with the same
                    // text.
                    if (!(steelLength > 0))
                    {
                        // Give warning if steel length is 0. Cannot proceed any further because we need beamLocation for converting the curves to projections.
                        base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(314, "Length is required"));
                    }

                    // The profile is drawn at y = -halfLength and then projected steelLength along
                    // +Y, so it spans -halfLength to +halfLength.
                    halfLength = steelLength / 2;

                    // The twelve segments cover the edges of the profile: the outer and inner
                    // faces of both walls from z = 0 to steelHeight1, the top and bottom edge of
                    // each wall, and the upper and lower faces of the cross plate at
                    // webVerticalOffset ± flangeThickness1 / 2 between the inner faces.
                    curCollection.Add(new Line3d(new Position(steelwidth / 2, -halfLength, steelHeight1), new Position(steelwidth / 2, -halfLength, 0)));
                    curCollection.Add(new Line3d(new Position(steelwidth / 2, -halfLength, 0), new Position(steelwidth / 2 - webThickness1, -halfLength, 0)));
                    curCollection.Add(new Line3d(new Position(steelwidth / 2 - webThickness1, -halfLength, 0), new Position(steelwidth / 2 - webThickness1, -halfLength, webVerticalOffset - flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(-(steelwidth / 2 - webThickness1), -halfLength, 0), new Position(-(steelwidth / 2 - webThickness1), -halfLength, webVerticalOffset - flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(steelwidth / 2 - webThickness1, -halfLength, steelHeight1), new Position(steelwidth / 2 - webThickness1, -halfLength, webVerticalOffset + flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(-(steelwidth / 2 - webThickness1), -halfLength, steelHeight1), new Position(-(steelwidth / 2 - webThickness1), -halfLength, webVerticalOffset + flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(-(steelwidth / 2 - webThickness1), -halfLength, webVerticalOffset + flangeThickness1 / 2), new Position(steelwidth / 2 - webThickness1, -halfLength, webVerticalOffset + flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(-(steelwidth / 2 - webThickness1), -halfLength, webVerticalOffset - flangeThickness1 / 2), new Position(steelwidth / 2 - webThickness1, -halfLength, webVerticalOffset - flangeThickness1 / 2)));
                    curCollection.Add(new Line3d(new Position(-steelwidth / 2 + webThickness1, -halfLength, 0), new Position(-steelwidth / 2, -halfLength, 0)));
                    curCollection.Add(new Line3d(new Position(-steelwidth / 2, -halfLength, 0), new Position(-steelwidth / 2, -halfLength, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(-steelwidth / 2, -halfLength, steelHeight1), new Position(-steelwidth / 2 + webThickness1, -halfLength, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(steelwidth / 2 - webThickness1, -halfLength, steelHeight1), new Position(steelwidth / 2, -halfLength, steelHeight1)));

                    var crossSection = new Projection3d(new ComplexString3d(curCollection), new Vector(0, 1, 0), beamLocation, true);
                    crossSection.Transform(matrix);
                    outputs.Add(outputName, crossSection);
                }
                if (hasExtension) //0-above 1-below
                {
                    // The comparison is exact, so any extensiontype other than 0 takes the second
                    // branch. Example: width 100 and wall 10 give extensionWidth 80, and plate
                    // thickness 6 then gives a position of -37 for type 0, against inner faces at
                    // ±40. Any other type gives -40 - 3 - 10 = -53, against outer faces at ±50.
                    if (extensiontype == 0)
                        extensionPlatePosition = -(extensionWidth / 2) + extensionPlateThickness / 2;
                    else
                        extensionPlatePosition = -(extensionWidth / 2) - extensionPlateThickness / 2 - webThickness1;

                    oHelper = new SymbolGeometryHelper();
                    // The plate base sits on the wall top, steelHeight1, which was already reduced
                    // by the gap, as in DrawBeam_T and DrawBeam_B2BL.
                    oHelper.ActivePosition = new Position(-extensionPlatePosition, extensionPlateAxialPosition, steelHeight1);
                    oHelper.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
                    Projection3d extPlate1 = oHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);

                    // This rotation about the local X axis is applied before the placement matrix.
                    // It therefore turns the plate about an axis through the local origin, not
                    // about the plate's own centre, so a plate with a nonzero axial position or
                    // base height also swings around that axis.
                    Matrix4X4 m = new Matrix4X4();
                    m.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    extPlate1.Transform(m);

                    extPlate1.Transform(matrix);
                    // The extension plate keys contain a space before the number, unlike the
                    // plate-mode keys, and anything reading the outputs must use them exactly.
                    outputs.Add(outputName + "ExtPlate 1", extPlate1);

                    oHelper = new SymbolGeometryHelper();
                    oHelper.ActivePosition = new Position(extensionPlatePosition, extensionPlateAxialPosition, steelHeight1);
                    oHelper.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
                    Projection3d extPlate2 = oHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);

                    m = new Matrix4X4();
                    m.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    extPlate2.Transform(m);

                    extPlate2.Transform(matrix);
                    outputs.Add(outputName + "ExtPlate 2", extPlate2);
                }
            }
            catch
            {
                // This error replaces any warning that was set earlier in the same call.
                base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(312, "Error in DrawBeam_W"));
            }
        }

        /// <summary>
        /// Modes are tried in order: a positive gap, then a positive shoe LegHeight, then a
        /// geometric calculation from the shoe spacings and thicknesses and the pipe diameter.
        /// </summary>
        public double VLegHeightToPipe(SmartPartComponentDefinition.ShoeInputs shoe, double pipeDiameter, double gap, ref double turnAngle)
        {
            double result;

            double angle1 = 0;
            double tanA = 0;
            double hypo = 0;
            double legHeight = 0;
            double secGen = 0;
            double alpha = 0;
            double beta = 0;
            double shoeGirderHeight = 0;
            double extraGap = 0;

            // A positive gap wins even when LegHeight is set; ShoeHeight 110 with gap 15 returns
            // 95.
            if (gap > 0) //BASED ON GAP
                result = shoe.ShoeHeight - gap;
            else if (shoe.LegHeight > 0) //PREITER INPUT
                result = shoe.LegHeight;
            else //AUTO
            {
                // Worked example: ShoeSpacing 200, LegLowerSpacing 100, ShoeHeight 110,
                // ShoeThickness2 10, ShoeThickness1 10 and pipe diameter 600 give legHeight 100,
                // tanA 50, angle1 ≈ 26.57°, hypo ≈ 11.18, secGen ≈ 122.36, extraGap ≈ 522.36,
                // alpha ≈ 128.86, beta ≈ 24.57, shoeGirderHeight ≈ 27.2 and a result of about
                // 137.2.
                legHeight = shoe.ShoeHeight - shoe.ShoeThickness2;
                // tanA is the horizontal run of one leg, half the difference between ShoeSpacing
                // and LegLowerSpacing, and angle1 is the leg's slope from vertical in degrees.
                // Equal spacings give angle1 0, and secGen below then divides by tan 0.
                tanA = shoe.ShoeSpacing / 2 - shoe.LegLowerSpacing / 2;
                angle1 = Math.Atan(tanA / legHeight) * 180 / Math.PI;
                // hypo is the horizontal width of a leg of thickness ShoeThickness1 cut at that
                // slope. secGen is how far below the lower leg ends the extended outer leg faces
                // would meet at x = 0.
                hypo = shoe.ShoeThickness1 / Math.Cos(angle1 * Math.PI / 180);
                secGen = (shoe.LegLowerSpacing / 2 + hypo) / Math.Tan(angle1 * Math.PI / 180);
                // extraGap runs from that meeting point up through the leg height and on by the
                // pipe radius to the pipe centre.
                extraGap = secGen + shoe.ShoeHeight - shoe.ShoeThickness2 + pipeDiameter / 2;
                // The sine rule gives the angle opposite extraGap, which is converted to degrees
                // and subtracted from 180. Math.Asin returns NaN when
                // its argument is outside [-1, 1], and NaN then flows through beta into the
                // result.
                alpha = 180 - Math.Asin(Math.Sin(angle1 * Math.PI / 180) * extraGap / (pipeDiameter / 2)) * 180 / Math.PI;
                beta = 180 - (alpha + angle1);
                // When beta reaches 90° the added height is capped at the pipe radius. Below that,
                // r - r·cos(beta) is the depth of the pipe arc between its lowest point and the
                // angle beta.
                if (beta >= 90)
                    shoeGirderHeight = pipeDiameter / 2;
                else
                    shoeGirderHeight = (pipeDiameter / 2) - (pipeDiameter / 2) * Math.Cos(beta * Math.PI / 180);

                result = shoe.ShoeHeight + shoeGirderHeight;
            }
            return result;
        }

        /// <summary>
        /// This overload serves callers that do not need turnAngle; it passes a local that is
        /// discarded.
        /// </summary>
        public double VLegHeightToPipe(SmartPartComponentDefinition.ShoeInputs shoe, double pipeDiameter, double gap)
        {
            double turnAngle = 0;
            return VLegHeightToPipe(shoe, pipeDiameter, gap, ref turnAngle);
        }

        /// <summary>
        /// Draws a base plate of steelWidth by flangeThickness with two legs rising from it. The
        /// legs sit lowerLegSpacing apart at the plate top and upperLegSpacing apart at
        /// steelHeight, and are drawn either as separate plates or as one projected profile.
        /// </summary>
        public void DrawBeam_Irregular(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, double upperLegSpacing, double lowerLegSpacing, bool drawAsPlates, OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape", string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0, double extensionPlateLength = 0, double extensionPlateHeight = 0, double extensionPlateThickness = 0, double extensionPlateAxialPosition = 0, double extensionGap = 0, double flangePlateLength = 0, double webPlateLength = 0, double turnAngle = 0)
        {
            try
            {
                double steelWidth1 = 0;
                double steelHeight1 = 0;
                double steelLength1 = 0;
                double flangeThickness1 = 0;
                double webThickness1 = 0;
                double profileY = 0;

                double y = 0;
                double b = 0;
                double angleat = 0;
                double gamma1 = 0;

                SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                var curCollection = new System.Collections.ObjectModel.Collection<ICurve>();

                // Catalog values are used only when none of the section strings is "No Value" or
                // empty. As in DrawBeam_W, positive arguments override them.
                if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "")
                {
                    SmartPartComponentDefinition.SteelMember member = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);

                    flangeThickness1 = member.flangeThickness;
                    webThickness1 = member.webThickness;
                    steelWidth1 = member.width;
                    steelHeight1 = member.depth;
                    if (steelWidth > 0) steelWidth1 = steelWidth;
                    if (steelHeight > 0) steelHeight1 = steelHeight;
                    if (flangeThickness > 0) flangeThickness1 = flangeThickness;
                    if (webThickness > 0) webThickness1 = webThickness;
                }
                else
                {
                    steelWidth1 = steelWidth;
                    steelHeight1 = steelHeight;
                    flangeThickness1 = flangeThickness;
                    webThickness1 = webThickness;
                }
                steelLength1 = steelLength;

                // Both plate lengths fall back to the beam length when not positive, and only
                // plate mode uses them.
                if (!(flangePlateLength > 0))
                {
                    flangePlateLength = steelLength;
                }

                if (!(webPlateLength > 0))
                {
                    webPlateLength = steelLength;
                }


                // A nonzero turnAngle is taken directly as the leg slope in degrees. Otherwise the
                // slope is derived from the legs: steelHeight 110 with flange 10 gives y 100,
                // spacings 200 and 100 give b 50, and angleat is ≈ 26.57°.
                if (turnAngle == 0)
                {
                    y = steelHeight1 - flangeThickness1;
                    b = upperLegSpacing / 2 - lowerLegSpacing / 2;
                    angleat = Math.Atan(b / y) * 180 / Math.PI;
                }
                else
                {
                    angleat = turnAngle;
                }

                // gamma1 is the horizontal width of a sloped leg whose thickness, measured square
                // to its faces, is webThickness1: 10 / cos 26.57° ≈ 11.18. It grows without bound
                // as angleat nears 90°.
                gamma1 = webThickness1 / Math.Cos(angleat * Math.PI / 180);

                profileY = -steelLength1 / 2;

                if (!(steelLength1 > 0))
                {
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(315, "Length is required"));
                }

                if (!(steelWidth1 > 0))
                {
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(316, "Width is required"));
                }

                if (lowerLegSpacing > upperLegSpacing)
                {
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(317, "Lower spacing must be less than upper leg spacing"));
                }

                if (drawAsPlates)
                {
                    // The position is set only when extensionPlateHeight is 0; otherwise the
                    // helper keeps the position it was created with.
                    if (extensionPlateHeight == 0)
                        oHelper.ActivePosition = new Position(0, 0, 0);
                    oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    // The base plate spans the full width steelWidth1 and is flangeThickness1
                    // thick.
                    Projection3d flangePlate = oHelper.CreateBox(null, steelWidth1, flangePlateLength, flangeThickness1, 5);
                    flangePlate.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate", flangePlate);

                    // Each leg plate is a closed outline of four segments. Its inner face runs
                    // from (lowerLegSpacing / 2, flangeThickness1) to (upperLegSpacing / 2,
                    // steelHeight1), its outer face is the same line moved outward by gamma1, and
                    // horizontal edges join them. The outline is projected webPlateLength along +Y
                    // from y = -webPlateLength / 2.
                    curCollection.Add(new Line3d(new Position(lowerLegSpacing / 2 + gamma1, -webPlateLength / 2, flangeThickness1), new Position(upperLegSpacing / 2 + gamma1, -webPlateLength / 2, (steelHeight1))));
                    curCollection.Add(new Line3d(new Position(upperLegSpacing / 2 + gamma1, -webPlateLength / 2, (steelHeight1)), new Position(upperLegSpacing / 2, -webPlateLength / 2, (steelHeight1))));
                    curCollection.Add(new Line3d(new Position(upperLegSpacing / 2, -webPlateLength / 2, (steelHeight1)), new Position(lowerLegSpacing / 2, -webPlateLength / 2, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(lowerLegSpacing / 2, -webPlateLength / 2, flangeThickness1), new Position(lowerLegSpacing / 2 + gamma1, -webPlateLength / 2, flangeThickness1)));

                    var web_plate_1 = new Projection3d(new ComplexString3d(curCollection), new Vector(0, 1, 0), webPlateLength, true);
                    web_plate_1.Transform(matrix);
                    outputs.Add(outputName + "WebPlate 1", web_plate_1);

                    // A new collection is needed here, because reusing the old one would add the
                    // first leg's four segments to the second outline.
                    curCollection = new System.Collections.ObjectModel.Collection<ICurve>();

                    // These segments mirror the first leg at negative x.
                    curCollection.Add(new Line3d(new Position(-(lowerLegSpacing / 2) - gamma1, -webPlateLength / 2, flangeThickness1), new Position(-(upperLegSpacing / 2) - gamma1, -webPlateLength / 2, (steelHeight1))));
                    curCollection.Add(new Line3d(new Position(-(upperLegSpacing / 2) - gamma1, -webPlateLength / 2, (steelHeight1)), new Position(-(upperLegSpacing / 2), -webPlateLength / 2, (steelHeight1))));
                    curCollection.Add(new Line3d(new Position(-(upperLegSpacing / 2), -webPlateLength / 2, (steelHeight1)), new Position(-(lowerLegSpacing / 2), -webPlateLength / 2, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(-(lowerLegSpacing / 2), -webPlateLength / 2, flangeThickness1), new Position(-(lowerLegSpacing / 2) - gamma1, -webPlateLength / 2, flangeThickness1)));

                    var web_plate_2 = new Projection3d(new ComplexString3d(curCollection), new Vector(0, 1, 0), webPlateLength, true);
                    web_plate_2.Transform(matrix);
                    outputs.Add(outputName + "WebPlate 2", web_plate_2);

                }
                else
                {
                    // The solid profile is traced at Y = -L/2 and then projected L along
                    // +Y, so like the plate mode it is centred on Y = 0.
                    curCollection.Add(new Line3d(new Position(-steelWidth1 / 2, profileY, 0), new Position(steelWidth1 / 2, profileY, 0)));
                    // From the base plate's bottom edge the segments form one closed chain. It
                    // climbs the right edge, runs in along the plate top to the right leg's outer
                    // face, goes up it and across the leg top, and comes down the inner face. It
                    // then crosses between the legs and repeats the steps mirrored on the left
                    // back to the start.
                    curCollection.Add(new Line3d(new Position(steelWidth1 / 2, profileY, 0), new Position(steelWidth1 / 2, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(steelWidth1 / 2, profileY, flangeThickness1), new Position(lowerLegSpacing / 2 + gamma1, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(lowerLegSpacing / 2 + gamma1, profileY, flangeThickness1), new Position(upperLegSpacing / 2 + gamma1, profileY, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(upperLegSpacing / 2 + gamma1, profileY, steelHeight1), new Position(upperLegSpacing / 2, profileY, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(upperLegSpacing / 2, profileY, steelHeight1), new Position(lowerLegSpacing / 2, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(lowerLegSpacing / 2, profileY, flangeThickness1), new Position(-lowerLegSpacing / 2, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(-lowerLegSpacing / 2, profileY, flangeThickness1), new Position(-upperLegSpacing / 2, profileY, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(-upperLegSpacing / 2, profileY, steelHeight1), new Position(-upperLegSpacing / 2 - gamma1, profileY, steelHeight1)));
                    curCollection.Add(new Line3d(new Position(-upperLegSpacing / 2 - gamma1, profileY, steelHeight1), new Position(-lowerLegSpacing / 2 - gamma1, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(-lowerLegSpacing / 2 - gamma1, profileY, flangeThickness1), new Position(-steelWidth1 / 2, profileY, flangeThickness1)));
                    curCollection.Add(new Line3d(new Position(-steelWidth1 / 2, profileY, flangeThickness1), new Position(-steelWidth1 / 2, profileY, 0)));

                    // The profile is projected steelLength1 along +Y; a zero or negative length is
                    // still passed through after the error above.
                    Projection3d crossSection1 = new Projection3d(new ComplexString3d(curCollection), new Vector(0, 1, 0), steelLength1, true);

                    crossSection1.Transform(matrix);
                    outputs.Add(outputName, crossSection1);
                }
            }
            catch
            {
                // This error replaces any message set by the checks above.
                base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(313, "Error in DrawBeam_Irregular"));
            }
        }

        /// <summary>
        /// Helper Function
        /// </summary>
        public void DrawStandardSection(string sectionStandard, string sectionType, string sectionName, double length, double angle, long cardinalPoint, OutputDictionary outputs, Matrix4X4 matrix, string outputName, string name = "")
        {

            // The cross section is looked up in the catalog by standard, type and name; only its
            // swept surfaces are added to the outputs.
            CrossSectionServices css = new CrossSectionServices();
            CatalogStructHelper cdHelper = new CatalogStructHelper();
            CrossSection cs = cdHelper.GetCrossSection(sectionStandard, sectionType, sectionName);

            // The sweep path runs along Y from +length/2 to -length/2, so the member is centred on
            // the origin like the other shapes here.
            Line3d line = new Line3d(new Position(0, length / 2, 0), new Position(0, -length / 2, 0));

            SweepOptions so = SweepOptions.StartEndCapped;

            // cardinalPoint is narrowed from long to int and passed on with angle and the capping
            // option; the service returns the surfaces that are placed below.
            var surfaces = css.GetProjectionSurfacesFromCrossSection(cs, line, (int)cardinalPoint, true, angle, so);

            // Keys are numbered from 1: outputName + "SecComp1", "SecComp2" and so on. Each
            // surface is cast to Geometry3d and placed with matrix before it is added.
            for (int i = 1; i <= surfaces.Count; i++)
            {
                Geometry3d SecComp = (Geometry3d)surfaces[i - 1];
                SecComp.Transform(matrix);

                outputs.Add(outputName + "SecComp" + i, SecComp);
            }
        }
    }
}
