/*
 * Reads steel cross-section properties from the catalog, computes shoe leg geometry, and draws a
 * T-beam into a symbol's output dictionary. GetSectionDataFromSection fills a SteelMember record
 * from the catalog. DrawBeam_T calls it only when all three section identifiers are given, then
 * lets positive explicit arguments override the catalog values. It then builds either two plate
 * boxes or one extruded T profile, plus an optional extension plate, and transforms each shape by
 * the caller's matrix before adding it under a name derived from outputName. GetLegWidthOnTop and
 * LegHeightToPipe are standalone calculations on shoe inputs and plain numbers.
 */
using System;
using System.Collections.ObjectModel;
using System.Text;
// Common Assemblies
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Structure.Middle.Services;
using Valnovex.SP3D.Support.Middle;

#pragma warning disable 618
namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Beam Function
        /// <summary>
        /// Looks the section up by sectionStandard and sectionName only; sectionType is copied into
        /// the result but plays no part in the lookup.
        /// </summary>
        public SteelMember GetSectionDataFromSection(string sectionStandard, string sectionType, string sectionName)
        {
            SmartPartComponentDefinition.SteelMember toReturn = new SmartPartComponentDefinition.SteelMember();
            // partNumber is always empty in the returned record.
            toReturn.partNumber = "";
            toReturn.sectionStandard = sectionStandard;
            toReturn.sectionName = sectionName;
            toReturn.sectionType = sectionType;
            CatalogStructHelper catalogHelper = new CatalogStructHelper();
            CrossSection section = catalogHelper.GetCrossSection(toReturn.sectionStandard, toReturn.sectionName);
            // Depth and width have no guard, so a missing section or property throws to the
            // caller; DrawBeam_T turns that into an error message.
            toReturn.depth = (double)((PropertyValueDouble)section.GetPropertyValue("IStructCrossSectionDimensions", "Depth")).PropValue.Value;
            toReturn.width = (double)((PropertyValueDouble)section.GetPropertyValue("IStructCrossSectionDimensions", "Width")).PropValue.Value;
            // Each optional property below falls back to 0 when its read or cast throws, so a
            // caller cannot tell an absent value from a real zero.
            try { toReturn.webThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedSectionDimensions", "tw")).PropValue.Value; }
            catch { toReturn.webThickness = 0; }
            try { toReturn.flangeThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedSectionDimensions", "tf")).PropValue.Value; }
            catch { toReturn.flangeThickness = 0; }
            try { toReturn.unitWeight = (double)((PropertyValueDouble)section.GetPropertyValue("IStructCrossSectionUnitWeight", "UnitWeight")).PropValue.Value; }
            catch { toReturn.unitWeight = 0; }
            try { toReturn.webDepth = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedSectionDimensions", "d")).PropValue.Value; }
            catch { toReturn.webDepth = 0; }
            try { toReturn.flangeWidth = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedSectionDimensions", "bf")).PropValue.Value; }
            catch { toReturn.flangeWidth = 0; }
            try { toReturn.centroidX = (double)((PropertyValueDouble)section.GetPropertyValue("IStructCrossSectionDesignProperties", "CentroidX")).PropValue.Value; }
            catch { toReturn.centroidX = 0; }
            try { toReturn.centroidY = (double)((PropertyValueDouble)section.GetPropertyValue("IStructCrossSectionDesignProperties", "CentroidY")).PropValue.Value; }
            catch { toReturn.centroidY = 0; }
            //build up
            try { toReturn.B2B_Config = (int)((PropertyValueCodelist)section.GetPropertyValue("IJUA2L", "bbConfiguration")).PropValue; }
            catch { toReturn.B2B_Config = 0; }
            // The back-to-back values come from IJUA2L; the configuration just above is cast from
            // a codelist to int rather than read as a double.
            try { toReturn.B2B_Spacing = (double)((PropertyValueDouble)section.GetPropertyValue("IJUA2L", "bb")).PropValue.Value; }
            catch { toReturn.B2B_Spacing = 0; }
            // Only the single flange width read is guarded by SupportsInterface; the other IJUA2L
            // reads rely on their catch blocks alone.
            if (section.SupportsInterface("IJUA2L"))
            {
                try { toReturn.B2B_SingleFlangeWidth = (double)((PropertyValueDouble)section.GetPropertyValue("IJUA2L", "b")).PropValue.Value; }
                catch { toReturn.B2B_SingleFlangeWidth = 0; }
            }
            //HSS:
            try { toReturn.HSS_NominalWallThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSS", "tnom")).PropValue.Value; }
            catch { toReturn.HSS_NominalWallThickness = 0; }
            // The two hollow-section wall thicknesses are read separately, and each defaults to 0
            // on its own.
            try { toReturn.HSS_DesignWallThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSS", "tdes")).PropValue.Value; }
            catch { toReturn.HSS_DesignWallThickness = 0; }
            //HSS Rectangle:
            try { toReturn.HSSR_RatioWidthperThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSSR", "b_t")).PropValue.Value; }
            catch { toReturn.HSSR_RatioWidthperThickness = 0; }
            // Rectangular and round hollow-section ratios are stored as read and are not
            // recomputed from other dimensions.
            try { toReturn.HSSR_RatioHeightperThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSSR", "h_t")).PropValue.Value; }
            catch { toReturn.HSSR_RatioHeightperThickness = 0; }
            //HSS Round:
            try { toReturn.HSSC_OuterDiameter = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSSC", "OD")).PropValue.Value; }
            catch { toReturn.HSSC_OuterDiameter = 0; }
            try { toReturn.HSSC_RatioDepthPerThickness = (double)((PropertyValueDouble)section.GetPropertyValue("IJUAHSSC", "D_t")).PropValue.Value; }
            catch { toReturn.HSSC_RatioDepthPerThickness = 0; }
            //flanged bolt gage
            try { toReturn.FB_FlangeGage = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedBoltGage", "gf")).PropValue.Value; }
            catch { toReturn.FB_FlangeGage = 0; }
            // Flange and web bolt gages fall back to 0 independently, so a section can end up with
            // one gage and not the other.
            try { toReturn.FB_WebGage = (double)((PropertyValueDouble)section.GetPropertyValue("IStructFlangedBoltGage", "gw")).PropValue.Value; }
            catch { toReturn.FB_WebGage = 0; }
            //angle bolt gage
            try { toReturn.AB_LongSideGage = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "lsg")).PropValue.Value; }
            catch { toReturn.AB_LongSideGage = 0; }
            // The long-side and short-side angle gages follow the same pattern, each with its own
            // fallback to 0.
            try { toReturn.AB_LongSideGage1 = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "lsg1")).PropValue.Value; }
            catch { toReturn.AB_LongSideGage1 = 0; }
            try { toReturn.AB_LongSideGage2 = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "lsg2")).PropValue.Value; }
            catch { toReturn.AB_LongSideGage2 = 0; }
            try { toReturn.AB_ShortSideGage = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "ssg")).PropValue.Value; }
            catch { toReturn.AB_ShortSideGage = 0; }
            try { toReturn.AB_ShortSideGage1 = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "ssg1")).PropValue.Value; }
            catch { toReturn.AB_ShortSideGage1 = 0; }
            try { toReturn.AB_ShortSideGage2 = (double)((PropertyValueDouble)section.GetPropertyValue("IStructAngleBoltGage", "ssg2")).PropValue.Value; }
            catch { toReturn.AB_ShortSideGage2 = 0; }
            // The record is returned even if every optional property fell back to 0.
            return toReturn;
        }
        /// <summary>
        /// Picks a width from ShoeType and HasExtension. Type 1 returns a plate thickness, types 5,
        /// 6, 8, 9 and 4 work from ShoeWidth, and any other type works from the spacing computed
        /// first.
        /// </summary>
        public double GetLegWidthOnTop(SmartPartComponentDefinition.ShoeInputs shoe)
        {
            // tempSpacing1 is used only in the final branch. With ShoeSpacingFrm 1 the spacing is
            // doubled. With 2 it is derived from the width: ShoeWidth 200, spacing 20 and
            // thickness 10 give 200 - (30 * 2) = 140. Any other value uses the spacing unchanged.
            double tempSpacing1 = 0;
            if (shoe.ShoeSpacingFrm == 1) { tempSpacing1 = shoe.ShoeSpacing * 2; }
            else if (shoe.ShoeSpacingFrm == 2) { tempSpacing1 = shoe.ShoeWidth - ((shoe.ShoeSpacing + shoe.ShoeThickness1) * 2); }
            else { tempSpacing1 = shoe.ShoeSpacing; }
            // Type 1 returns TopPlateThickness when extended and ShoeThickness1 otherwise, not a
            // width sum.
            if (shoe.ShoeType == 1)
            {
                if (shoe.HasExtension) { return shoe.TopPlateThickness; }
                else { return shoe.ShoeThickness1; }
            }
            else if (shoe.ShoeType == 5 || shoe.ShoeType == 6)
            {
                if (shoe.HasExtension)
                {
                    // ExtensionType 0 narrows by two leg thicknesses and any other value widens by
                    // them: width 150 and thickness 10 give 130 or 170.
                    if (shoe.ExtensionType == 0) { return shoe.ShoeWidth - (shoe.ShoeThickness1 * 2); }
                    else { return shoe.ShoeWidth + (shoe.ShoeThickness1 * 2); }
                }
                else
                {
                    return shoe.ShoeWidth;
                }
            }
            else if (shoe.ShoeType == 8 || shoe.ShoeType == 9)
            {
                return shoe.ShoeWidth;
            }
            else if (shoe.ShoeType == 4)
            {
                if (shoe.HasExtension)
                {
                    // Type 4 differs from types 5 and 6 only when widening, where it adds
                    // TopPlateThickness instead of ShoeThickness1.
                    if (shoe.ExtensionType == 0) { return shoe.ShoeWidth - (shoe.ShoeThickness1 * 2); }
                    else { return shoe.ShoeWidth + (shoe.TopPlateThickness * 2); }
                }
                else
                {
                    return shoe.ShoeWidth;
                }
            }
            else
            {
                if (shoe.HasExtension)
                {
                    // With tempSpacing1 140, ShoeThickness1 10 and TopPlateThickness 8, this
                    // returns 140 for ExtensionType 0 and 140 + 20 + 16 = 176 for any other type;
                    // without an extension the result is 160.
                    if (shoe.ExtensionType == 0) { return tempSpacing1; }
                    else { return tempSpacing1 + (shoe.ShoeThickness1 * 2) + (shoe.TopPlateThickness * 2); }
                }
                else
                {
                    return tempSpacing1 + (shoe.ShoeThickness1 * 2);
                }
            }
        }
        /// <summary>
        /// The cases are checked in order. A positive gap returns shoeHeight - gap, otherwise a
        /// positive legHeight is returned unchanged, and otherwise the shoe height is raised by how
        /// far the pipe surface dips at the leg width.
        /// </summary>
        public double LegHeightToPipe(double width, double pipeDiaameter, double shoeHeight, double legHeight, double gap)
        {
            double tempdecimalRad = 0; double tempDecimalHei = 0; double mycal = 0;
            if (gap > 0)
            {
                return shoeHeight - gap;
            }
            else if (legHeight > 0)
            {
                return legHeight;
            }
            else
            {
                // When the legs are at least as wide as the pipe, the full radius is added. A zero
                // diameter with a non-negative width also takes this branch, which avoids dividing
                // by zero below.
                if (width >= pipeDiaameter)
                {
                    mycal = pipeDiaameter / 2;
                }
                else
                {
                    // The degree conversion here is undone on the next line, so the result is the
                    // circular segment height r - r*cos(asin(w/2r)). For width 100 and diameter
                    // 200: asin(0.5) is 30 degrees, cos 30 * 100 is 86.6, and 13.4 is added to
                    // shoeHeight.
                    tempdecimalRad = Math.Asin((width / 2) / (pipeDiaameter / 2)) * (180 / Math.PI);
                    tempDecimalHei = Math.Cos(tempdecimalRad * (Math.PI / 180)) * (pipeDiaameter / 2);
                    mycal = ((pipeDiaameter / 2) - tempDecimalHei);
                }
                return (shoeHeight + mycal);
            }
        }
        /// <summary>
        /// Draws a T-Beam. If drawAsPlates is false, use steelWidth, steelHeight, and steelLength. Otherwise use steelWidth, steelHeight, flangePlateLegnth, webPlateLength.
        /// </summary>
        public void DrawBeam_T(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, bool drawAsPlates, OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape", string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0, double extensionPlateLength = 0, double extensionPlateHeight = 0, double extensionPlateThickness = 0, double extensionPlateAxialPosition = 0, double extensionGap = 0, double extensionPlateAngle = 0, double extensionOffset = 0, double diameter = 0, double flangePlateLength = 0, double webPlateLength = 0)
        {
            // Any exception, including one from the catalog lookup, becomes a single TDL_ERROR
            // message. Shapes already added to outputs before the failure stay there.
            try
            {
                double[] temppos = new double[3];
                double beamWidth = 0, steelDepth = 0, flangeT = 0, webT = 0, tempExtensionX = 0, BotPos = 0;
                SymbolGeometryHelper symGeomHelper = new SymbolGeometryHelper();
                Collection<ICurve> curves = new Collection<ICurve>();

                // The catalog is used only when none of the three identifiers is null, empty or
                // "No Value". Arguments override catalog values only when they are positive, so
                // passing 0 keeps the catalog value.
                if ((sectionStandard != "No Value") && (sectionType != "No Value") && (sectionName != "No Value") && (sectionStandard != "") && (sectionType != "") && (sectionName != "") && (sectionStandard != null) && (sectionType != null) && (sectionName != null))
                {
                    SmartPartComponentDefinition.SteelMember temp = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
                    flangeT = temp.flangeThickness;
                    webT = temp.webThickness;
                    beamWidth = temp.width;
                    steelDepth = temp.depth;
                    if (steelWidth > 0) { beamWidth = steelWidth; }
                    if (steelHeight > 0) { steelDepth = steelHeight; }
                    if (flangeThickness > 0) { flangeT = flangeThickness; }
                    if (webThickness > 0) { webT = webThickness; }
                }
                else
                {
                    // Without a section, the arguments are used exactly as given, zeros included.
                    beamWidth = steelWidth;
                    steelDepth = steelHeight;
                    flangeT = flangeThickness;
                    webT = webThickness;
                }
                // The separate plate lengths default to steelLength when they are not positive,
                // and they are used only when drawing as plates.
                if (!(flangePlateLength > 0)) { flangePlateLength = steelLength; }//This is the length of the flange plate
                if (!(webPlateLength > 0)) { webPlateLength = steelLength; }//This is the length of the web plate

                // Only a warning is set here; drawing goes on with the zero width.
                if (!(beamWidth > 0)) { this.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.TDL_WARNING, SmartPartLocalizer.GetString(305, "Width is required")); }
                // With an extension, the beam depth is reduced by extensionGap, so depth 150 and
                // gap 10 draw a 140 deep T. The extension plate is later placed at this reduced
                // depth.
                if (hasExtension)
                {
                    if (extensionPlateAngle > 0)
                        steelDepth = steelDepth - extensionGap;
                    else
                        steelDepth = steelDepth - extensionGap;
                }
                if (drawAsPlates)
                {
                    Vector vectorTemp = new Vector(1, 0, 0);
                    // The flange box is beamWidth by flangePlateLength by flangeT, and its
                    // position is offset by half the width and half the thickness.
                    symGeomHelper = new SymbolGeometryHelper {ActivePosition = new Position(-beamWidth / 2, 0, flangeT / 2)};
                    symGeomHelper.SetOrientation(vectorTemp, vectorTemp.GetOrthogonalVector());
                    Projection3d capPlate = symGeomHelper.CreateBox(null, beamWidth, flangePlateLength, flangeT) as Projection3d;
                    capPlate.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate", capPlate);
                    vectorTemp = new Vector(1, 0, 0);
                    // The web box is steelDepth - flangeT tall so that it stands on the flange:
                    // depth 140 and flange 10 give a 130 web.
                    symGeomHelper = new SymbolGeometryHelper {ActivePosition = new Position(-webT / 2, 0, (steelDepth / 2) + (flangeT / 2))};
                    symGeomHelper.SetOrientation(vectorTemp, vectorTemp.GetOrthogonalVector());
                    Projection3d webPlate = symGeomHelper.CreateBox(null, webT, webPlateLength, steelDepth - flangeT) as Projection3d;
                    webPlate.Transform(matrix);
                    outputs.Add(outputName + "WebPlate", webPlate);
                }
                else
                {
                    // As with the width, a missing length only raises a warning.
                    if (!(steelLength > 0)) { this.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.TDL_WARNING, SmartPartLocalizer.GetString(306, "Length is required")); }
                    // The profile is drawn at y = -L/2 and projected L along +Y, so the beam is
                    // centred on the local origin along its length.
                    BotPos = -steelLength / 2;
                    // These eight lines trace one closed T outline in the XZ plane, ending where
                    // they began. The flange runs from z 0 to flangeT, and the web runs from
                    // flangeT up to steelDepth.
                    curves.Add(new Line3d(new Position(beamWidth / 2, BotPos, 0), new Position(-beamWidth / 2, BotPos, 0)));
                    curves.Add(new Line3d(new Position(-beamWidth / 2, BotPos, 0), new Position(-beamWidth / 2, BotPos, flangeT)));
                    curves.Add(new Line3d(new Position(-beamWidth / 2, BotPos, flangeT), new Position(-webT / 2, BotPos, flangeT)));
                    curves.Add(new Line3d(new Position(-webT / 2, BotPos, flangeT), new Position(-webT / 2, BotPos, steelDepth)));
                    curves.Add(new Line3d(new Position(-webT / 2, BotPos, steelDepth), new Position(webT / 2, BotPos, steelDepth)));
                    curves.Add(new Line3d(new Position(webT / 2, BotPos, steelDepth), new Position(webT / 2, BotPos, flangeT)));
                    curves.Add(new Line3d(new Position(webT / 2, BotPos, flangeT), new Position(beamWidth / 2, BotPos, flangeT)));
                    curves.Add(new Line3d(new Position(beamWidth / 2, BotPos, flangeT), new Position(beamWidth / 2, BotPos, 0)));
                    Projection3d profileTemp = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), steelLength, true);
                    profileTemp.Transform(matrix);
                    outputs.Add(outputName, profileTemp);
                }
                if (hasExtension)
                {
                    // Type 0 puts the plate on the +X face of the web and any other type puts it
                    // on the -X face. The centre offset is half the web plus half the plate, so
                    // webT 8 and a plate 10 thick give plus or minus 9.
                    if (extensiontype == 0)
                        tempExtensionX = (webT / 2) + (extensionPlateThickness / 2);
                    else
                        tempExtensionX = -(webT / 2) - (extensionPlateThickness / 2);
                    // A zero height is derived as (offset + gap) * cos(angle): offset 20, gap 10
                    // and 60 degrees give 30 * 0.5 = 15.
                    if (extensionPlateHeight == 0)
                        extensionPlateHeight = (extensionOffset + extensionGap) * System.Math.Cos(extensionPlateAngle * (System.Math.PI / 180));

                    symGeomHelper = new SymbolGeometryHelper();
                    Matrix4X4 extensionMatrix = new Matrix4X4();
                    extensionMatrix.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    // Subtracting half the plate thickness again gives x = webT/2 for type 0 and
                    // -(webT/2) - thickness otherwise; z is the top of the reduced web.
                    symGeomHelper.ActivePosition = new Position(tempExtensionX - (extensionPlateThickness / 2), extensionPlateAxialPosition, steelDepth);
                    symGeomHelper.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0));
                    Projection3d extensionPlate = symGeomHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight) as Projection3d;
                    // The angle rotation about local X is applied before the caller's matrix, so
                    // it acts in the beam's own frame about its local origin.
                    extensionPlate.Transform(extensionMatrix);
                    extensionPlate.Transform(matrix);
                    // Each shape is keyed by outputName plus a fixed suffix, so two calls with the
                    // same outputName on one dictionary would reuse the same keys.
                    outputs.Add(outputName + "ExtPlate", extensionPlate);
                }
            }
            catch { this.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.TDL_ERROR, SmartPartLocalizer.GetString(307, "Error in DrawBeam_T")); }
        }
        #endregion
    }
}
#pragma warning restore 618
