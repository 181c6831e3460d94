using System;
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.Structure.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : Valnovex.SP3D.Support.Middle.HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Builds a DummyLegShapeInputs from the catalog part named refShapeName. An empty name or
        /// "No Value" skips the lookup, so every field keeps its default: numbers are 0 and the
        /// string fields are null, not empty. Attributes read inside their own try fall back to 0
        /// when missing. The others (shape, width, cardinal point, section strings, diameter, plate
        /// shape, bolt flag, locate-by) are required: a failure on any of them jumps to the outer
        /// catch, which keeps the fields already read and leaves all later ones at their defaults.
        /// </summary>
        public SmartPartComponentDefinition.DummyLegShapeInputs LoadDummyLegShapeDataByQuery(string refShapeName)
        {
            SmartPartComponentDefinition.DummyLegShapeInputs dummyLegShape;
            // Every path returns this struct, so any field the code never reaches stays 0 or null.
            dummyLegShape = default(SmartPartComponentDefinition.DummyLegShapeInputs);
            try
            {
                // Only the two sentinel strings are filtered here; a null name is not tested and
                // goes on to the catalog lookup.
                if (!(refShapeName == "") && !(refShapeName == "No Value"))
                {
                    // The catalog is taken from the active site and plant on each call, so the
                    // lookup follows whichever plant is active at that moment.
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject shapePart = catalog.GetNamedObject(refShapeName);
                    // Each cast names a specific PropertyValue type, so an attribute stored with
                    // another type throws; outside an inner try, that ends the whole load.
                    dummyLegShape.dummyShape = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsDummyShape", "DummyShape")).PropValue;
                    try
                    {
                        // PropValue is read through .Value, so an unset height throws and is
                        // caught just below, giving 0.
                        dummyLegShape.dummyHeight = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsDummyHeight", "DummyHeight")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.dummyHeight = 0d;
                    }
                    dummyLegShape.dummyWidth = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsDummyWidth", "DummyWidth")).PropValue.Value;
                    try
                    {
                        dummyLegShape.dummyDepth = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsDummyDepth", "DummyDepth")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.dummyDepth = 0d;
                    }
                    dummyLegShape.steelCpoint = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsSteelCPoint", "SteelCpoint")).PropValue;
                    try
                    {
                        dummyLegShape.steelAngle = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhssteelAngle", "SteelAngle")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.steelAngle = 0d;
                    }
                    // Section strings can come back null; each one is normalised to empty right
                    // after it is read, so callers can compare them without null checks.
                    dummyLegShape.steelStandard = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelStandard")).PropValue;

                    if (dummyLegShape.steelStandard == null)
                    {
                        dummyLegShape.steelStandard = "";
                    }
                    dummyLegShape.steelType = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelType")).PropValue;
                    if (dummyLegShape.steelType == null)
                        dummyLegShape.steelType = "";
                    dummyLegShape.steelName = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelName")).PropValue;
                    if (dummyLegShape.steelName == null)
                    {
                        dummyLegShape.steelName = "";
                    }
                    // Diameter has no fallback. If it is unset the load stops here, and plate
                    // shape, bolt flag, pins and bolt row keep their defaults.
                    dummyLegShape.diameter = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsDummyDia", "Diameter")).PropValue.Value;
                    dummyLegShape.plateShape = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsDummyPlate", "PlateShape")).PropValue;
                    if (dummyLegShape.plateShape == null)
                    {
                        dummyLegShape.plateShape = "";
                    }
                    dummyLegShape.includeBolts = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsIncludeBolts", "IncludeBolts")).PropValue;
                    try
                    {
                        // Pin and bolt-row values are optional: each has its own fallback of 0, so
                        // a part without bolts still loads.
                        dummyLegShape.pinDia = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.pinDia = 0d;
                    }
                    try
                    {
                        dummyLegShape.pinLen = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.pinLen = 0d;
                    }
                    try
                    {
                        dummyLegShape.BoltRow1.Offset = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.BoltRow1.Offset = 0d;
                    }
                    try
                    {
                        dummyLegShape.BoltRow1.MultiQty = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.BoltRow1.MultiQty = 0d;
                    }
                    // Locate-by is the one bolt-row value without a fallback; if it fails,
                    // MultiLocation is never read and stays 0.
                    dummyLegShape.BoltRow1.MultiLocateBy = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    try
                    {
                        dummyLegShape.BoltRow1.MultiLocation = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        dummyLegShape.BoltRow1.MultiLocation = 0d;
                    }
                }
            }
            catch
            {
                // The message is set only when none exists yet, so an earlier message survives.
                // The method never throws to its caller and returns whatever was filled before the
                // failure.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(344, "Error in LoadDummyLegShapeDataByQuery"));
                }

            }
            return dummyLegShape;
        }
        /// <summary>
        /// Same pattern as the dummy-leg loader, for StanchionShapeInputs, with differences that
        /// matter to callers. A null name is also treated as no part, and in that case the else
        /// branch sets all five string fields to empty. Height, width, depth and the section
        /// strings are optional here. Shape, cardinal point, both plate shapes, the bolt flag and
        /// locate-by are required.
        /// </summary>
        public SmartPartComponentDefinition.StanchionShapeInputs LoadStanchShapeDataByQuery(string refShapeName)
        {
            SmartPartComponentDefinition.StanchionShapeInputs stanchionShape;
            stanchionShape = default(SmartPartComponentDefinition.StanchionShapeInputs);
            try
            {
                // The null test comes after the sentinel comparisons; string == against a literal
                // returns false for null without throwing, so the order does no harm.
                if (!(refShapeName == "") && !(refShapeName == "No Value") && refShapeName != null)
                {
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject shapePart = catalog.GetNamedObject(refShapeName);
                    // Shape is required: a failure here skips every other field and leaves the
                    // strings null rather than empty.
                    stanchionShape.stanShape = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsStanShape", "StanShape")).PropValue;
                    try
                    {
                        stanchionShape.stanHeight = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsStanHeight", "StanHeight")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.stanHeight = 0d;
                    }
                    try
                    {
                        stanchionShape.stanWidth = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsStanWidth", "StanWidth")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.stanWidth = 0d;
                    }
                    try
                    {
                        stanchionShape.stanDepth = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsStanDepth", "StanDepth")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.stanDepth = 0d;
                    }
                    stanchionShape.steelCpoint = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsSteelCPoint", "SteelCpoint")).PropValue;
                    try
                    {
                        stanchionShape.steelAngle = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhssteelAngle", "SteelAngle")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.steelAngle = 0d;

                    }
                    // steelStandard and steelType are reset to empty only when the read throws; a
                    // null value read without error stays null, unlike steelName just below.
                    try
                    {
                        stanchionShape.steelStandard = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelStandard")).PropValue;
                    }
                    catch
                    {
                        stanchionShape.steelStandard = "";
                    }
                    try
                    {
                        stanchionShape.steelName = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelName")).PropValue;
                        if (stanchionShape.steelName == null)
                        {
                            stanchionShape.steelName = "";
                        }
                    }
                    catch
                    {
                        stanchionShape.steelName = "";
                    }
                    try
                    {
                        stanchionShape.steelType = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsSteelSection", "SteelType")).PropValue;
                    }
                    catch
                    {
                        stanchionShape.steelType = "";
                    }
                    // Plate shapes have no inner try: a failure here ends the load, with both
                    // plate strings and every later field left at their defaults.
                    stanchionShape.plate1Shape = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsStanPlate1", "Plate1Shape")).PropValue;
                    if (stanchionShape.plate1Shape == null)
                    {
                        stanchionShape.plate1Shape = "";
                    }
                    stanchionShape.plate2Shape = ((PropertyValueString)shapePart.GetPropertyValue("IJUAhsStanPlate2", "Plate2Shape")).PropValue;
                    if (stanchionShape.plate2Shape == null)
                    {
                        stanchionShape.plate2Shape = "";
                    }
                    stanchionShape.includeBolts = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsIncludeBolts", "IncludeBolts")).PropValue;
                    try
                    {
                        stanchionShape.pinDia = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.pinDia = 0d;
                    }
                    try
                    {
                        stanchionShape.pinLen = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.pinLen = 0d;
                    }
                    try
                    {
                        stanchionShape.BoltRow1.Offset = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.BoltRow1.Offset = 0d;
                    }
                    try
                    {
                        stanchionShape.BoltRow1.MultiQty = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.BoltRow1.MultiQty = 0d;
                    }
                    stanchionShape.BoltRow1.MultiLocateBy = ((PropertyValueCodelist)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    try
                    {
                        stanchionShape.BoltRow1.MultiLocation = ((PropertyValueDouble)shapePart.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        stanchionShape.BoltRow1.MultiLocation = 0d;
                    }
                }
                else
                {
                    // With no part named, the strings are set to empty so later string comparisons
                    // behave as they would for a part with blank attributes.
                    stanchionShape.plate1Shape = "";
                    stanchionShape.plate2Shape = "";
                    stanchionShape.steelName = "";
                    stanchionShape.steelType = "";
                    stanchionShape.steelStandard = "";
                }
            }
            catch
            {
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(343, "Error in LoadStanchShapeDataByQuery"));
                }

            }
            return stanchionShape;
        }
        /// <summary>
        /// Draws a plate and, when qty is not 0, two mirrored rows of bolts, all moved by matrix.
        /// The plate is drawn with a shift first and then transformed, so matrix acts on the
        /// already shifted shape. Both rows are built by AddBoltsByRow and then looked up by name
        /// and transformed one by one.
        /// </summary>
        public void AddPlateShapeWithBolts(SmartPartComponentDefinition.PlateInputs plate1, Matrix4X4 matrix, OutputDictionary outputs, string outputName, double qty = 0d, double width = 0d, double locateBy = 1d, double distance = 0d, double pinDiameter = 0d, double pinLength = 0d, double offset = 0d, double angle1 = 0d, double row = 1d, double rotAngle = 1d, bool isRiser = false, double zOffset = 0d)
        {
            try
            {
                Matrix4X4 centring = new Matrix4X4();
                // Shift by half of width1 and length1 before drawing; for width1 200 and length1
                // 100 the shift is (-100, -50, 0).
                centring.Translate(new Vector(-plate1.width1 / 2d, -plate1.length1 / 2d, 0d));
                AddPlate(plate1, centring, outputs, outputName + "Plate1Shape");
                // AddPlate stores its result in outputs under outputName + "Plate1Shape"; it is
                // read back by that key so the final matrix can be applied.
                Projection3d plate = (Projection3d)outputs[outputName + "Plate1Shape"];
                plate.Transform(matrix);
                // A qty of 0 means plate only, with no bolts.
                if (qty == 0d)
                {
                    return;
                }
                // Both rows get the same quantity, spacing, pin and angle settings; only the sign
                // of offset and the name prefix differ, which places them on opposite sides.
                AddBoltsByRow(width, qty, locateBy, distance, pinDiameter, pinLength, offset, angle1, row, outputs, outputName + "LeftBotBolt", outputName + "LeftBotBolt", rotAngle, isRiser, zOffset);
                AddBoltsByRow(width, qty, locateBy, distance, pinDiameter, pinLength, -offset, angle1, row, outputs, outputName + "RightBotBolt", outputName + "RightBotBolt", rotAngle, isRiser, zOffset);
                // The loop runs while boltNumber <= qty, so a fractional qty rounds down: qty 2.5
                // transforms bolts 1 and 2.
                for (int boltNumber = 1; boltNumber <= qty; boltNumber++)
                {
                    // The key is the row name, then "1", then a zero-based bolt index. For
                    // outputName "Base" and qty 2 the left keys are "BaseLeftBotBolt10" and
                    // "BaseLeftBotBolt11", and they must match the names AddBoltsByRow produced.
                    Projection3d leftBolt = (Projection3d)outputs[outputName + "LeftBotBolt" + System.Convert.ToString(1) + System.Convert.ToString(boltNumber - 1)];
                    leftBolt.Transform(matrix);
                    Projection3d rightBolt = (Projection3d)outputs[outputName + "RightBotBolt" + System.Convert.ToString(1) + System.Convert.ToString(boltNumber - 1)];
                    rightBolt.Transform(matrix);
                }
            }
            catch
            {
                // As in the loaders, an existing message is kept and nothing is thrown.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(343, "Error in AddPlateShapeWithBolts"));
                }

            }
        }
        /// <summary>
        /// Builds a closed rectangle centred on cp in the plane z = cp.Z, with width along X and
        /// depth along Y. For cp at the origin, width 4 and depth 2, the corners are (-2,1), (2,1),
        /// (2,-1) and (-2,-1), joined in that order and back to the first.
        /// </summary>
        public ComplexString3d CreChamBoxLine(Position cp, double width, double depth, bool centerAxisUpward)
        {
            Collection<ICurve> edges = new Collection<ICurve>();
            try
            {
                // Index 0 is left unset; the corners are numbered 1 to 4.
                Position[] corners = new Position[5];

                corners[1] = new Position(cp.X - width / 2d, cp.Y + depth / 2d, cp.Z);
                corners[2] = new Position(cp.X + width / 2d, cp.Y + depth / 2d, cp.Z);
                corners[3] = new Position(cp.X + width / 2d, cp.Y - depth / 2d, cp.Z);
                corners[4] = new Position(cp.X - width / 2d, cp.Y - depth / 2d, cp.Z);
                edges.Add(new Line3d(corners[1], corners[2]));
                edges.Add(new Line3d(corners[2], corners[3]));
                edges.Add(new Line3d(corners[3], corners[4]));
                edges.Add(new Line3d(corners[4], corners[1]));

            }
            catch
            {
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(353, "Error in CreChamBoxLine"));
                }

            }
            // The string is built even after a failure, from whatever edges were added, so it can
            // hold fewer than four lines.
            return new ComplexString3d(edges);
        }
        /// <summary>
        /// Sweeps a catalog steel section along a line of the given length and adds each resulting
        /// surface to outputs. The axis runs along Y and is centred on the origin, so length 500
        /// gives a line from (0,250,0) to (0,-250,0). angle and cardinalPoint are passed to the
        /// cross-section service, which sweeps with TranslateAndRotate.
        /// </summary>
        public void DrawStandardSection(string sectionStandard, string sectionType, string sectionName, double length, double angle, long cardinalPoint, OutputDictionary outputs, Matrix4X4 matrix, string outputName)
        {
            try
            {
                CrossSectionServices crossSectionServices = new CrossSectionServices();
                CatalogStructHelper catalogStructHelper = new CatalogStructHelper();
                CrossSection crossSection = catalogStructHelper.GetCrossSection(sectionStandard, sectionType, sectionName);

                Line3d geometryCoAxis = new Line3d(new Position(0d, length / 2d, 0d), new Position(0d, -length / 2d, 0d));
                SweepOptions sweepOption = SweepOptions.TranslateAndRotate;
                Collection<ISurface> projectionSurfaces = crossSectionServices.GetProjectionSurfacesFromCrossSection(crossSection, geometryCoAxis, (int)cardinalPoint, true, angle, sweepOption);
                // Surface names use a 1-based suffix (outputName + "SecComp1", "SecComp2" and so
                // on), while the list is 0-based, hence surfaceNumber - 1.
                for (int surfaceNumber = 1; !(surfaceNumber > projectionSurfaces.Count); surfaceNumber += 1)
                {
                    Geometry3d surface = (Geometry3d)projectionSurfaces[surfaceNumber - 1];
                    // Each surface is moved by matrix before it is added, so outputs hold final
                    // positions.
                    surface.Transform(matrix);
                    outputs.Add(outputName + "SecComp" + surfaceNumber, surface);
                }
            }
            catch
            {
                // Unlike the other catches here, this one replaces any existing message.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(324, "Error in DrawStandardSection"));
            }
        }
        /// <summary>
        /// Draws one pipe shoe. Width and plate thicknesses come from the typed shoe values or from
        /// the looked-up section, and leg spacing is derived from ShoeSpacingFrm. ShoeType,
        /// truncated to int, then selects a drawing routine. Types 1 to 9 first compute a leg
        /// height from the pipe diameter and gap, type 10 sweeps the named section instead, and 0
        /// or any unlisted type draws nothing.
        /// </summary>
        public void AddShoe(SmartPartComponentDefinition.ShoeInputs shoe, double gap, Matrix4X4 matrix, OutputDictionary outputs, double diameter = 0d, string outputName = "ShoeShape", string name = "None")
        {
            try
            {
                bool drawAsPlates;
                bool hasSection;
                SmartPartComponentDefinition.SteelMember section;
                section = default(SmartPartComponentDefinition.SteelMember);
                double width = 0d;
                double legWidthOnTop = 0d;
                double extensionPlateThickness = 0d;
                double extensionGap = 0d;
                double extensionPlateAxialPosition = 0d;
                double webThickness = 0d;
                double flangeThickness = 0d;
                double turnAngle = 0d;
                double legHeight = 0d;
                // A Continous value of exactly 1 means continuous (drawAsPlates false). Every other
                // value, including 0, is treated as not continuous.
                if (shoe.Continous == 1d)
                    drawAsPlates = false;
                else
                    drawAsPlates = true;
                // hasSection records whether a usable section was named. When it is true, the section
                // is looked up and its dimensions can replace the typed ones.
                if ((shoe.SectionStandard != "") && (shoe.SectionName != "No Value") && (shoe.SectionName != "") && (shoe.SectionStandard != "No Value") && (shoe.SectionType != "") && (shoe.SectionType != "No Value") && ((shoe.SectionStandard != null) && (shoe.SectionName != null)))
                {
                    // The section is fetched once here; its web and flange values are used further
                    // down only for continuous shoes.
                    hasSection = true;
                    section = GetSectionDataFromSection(shoe.SectionStandard, shoe.SectionType, shoe.SectionName);
                    // Type 10 is the swept-section shoe, so its width is the section's flange
                    // width rather than the typed ShoeWidth.
                    if (shoe.ShoeType == 10d)
                    {
                        width = section.flangeWidth;
                    }
                    else
                    {
                        width = shoe.ShoeWidth;
                    }
                }
                else
                {
                    hasSection = false;
                    // Without a section, the section is still the default struct, so type 10
                    // gets a width of 0 here.
                    if (shoe.ShoeType == 10d)
                    {
                        width = section.flangeWidth;
                    }
                    else
                    {
                        width = shoe.ShoeWidth;
                    }
                }
                extensionGap = shoe.TopPlateGap;
                // Plate-built shoes always use the typed thicknesses; only a continuous shoe with
                // a section takes web and flange thickness from the section.
                if (drawAsPlates == true)
                {
                    webThickness = shoe.ShoeThickness1;
                    flangeThickness = shoe.ShoeThickness2;
                }
                else
                {
                    if (hasSection == true)
                    {
                        webThickness = section.webThickness;
                        flangeThickness = section.flangeThickness;
                    }
                    else
                    {
                        webThickness = shoe.ShoeThickness1;
                        flangeThickness = shoe.ShoeThickness2;
                    }
                }
                // A nonzero TopPlateThickness wins. Otherwise a continuous shoe uses the section
                // web thickness, which is 0 when no section was found, and a plate-built shoe
                // keeps 0. Without an extension, both thickness and axial position stay 0.
                if (shoe.HasExtension == true)
                {
                    if (!(shoe.TopPlateThickness == 0d))
                        extensionPlateThickness = shoe.TopPlateThickness;
                    else
                    {
                        if (drawAsPlates == false)
                            extensionPlateThickness = section.webThickness;
                        else
                            extensionPlateThickness = shoe.TopPlateThickness;
                    }
                    extensionPlateAxialPosition = shoe.ExtensionPlateAxialOffset;
                }
                // A height of 0 or less, or NaN, posts an error message but does not stop drawing;
                // the switch below still runs.
                if (!(shoe.ShoeHeight > 0d))
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Err, SmartPartLocalizer.GetString(267, "Height is required"));
                }

                // legSpacing is used only by the cradle types 3 and 9. Mode 1 doubles ShoeSpacing,
                // so 50 gives 100. Mode 2 takes ShoeWidth less both legs' spacing and thickness,
                // so width 300, spacing 40 and thickness 10 give 300 - 2*(40+10) = 200. Any other
                // mode uses ShoeSpacing as it is.
                double legSpacing;
                if (shoe.ShoeSpacingFrm == 1d)
                    legSpacing = shoe.ShoeSpacing * 2d;
                else if (shoe.ShoeSpacingFrm == 2d)
                    legSpacing = shoe.ShoeWidth - (shoe.ShoeSpacing + shoe.ShoeThickness1) * 2d;
                else
                    legSpacing = shoe.ShoeSpacing;
                // The cast truncates, so 3.7 selects type 3; values with no case fall out of the
                // switch without drawing.
                switch ((int)shoe.ShoeType)
                {
                    case 0:
                        break;

                    case 1:
                        // GetLegWidthOnTop reads the shoe, so it must run after any change to
                        // shoe.ShoeSpacing, as in types 4, 6 and 8.
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_T(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, diameter, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 2:
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_B2BL(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, shoe.ShoeSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 3:
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_Cradle(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, legSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 4:
                        // Spacing is forced to the inner width between the two webs, so width 200
                        // and web 10 give 180, and that value reaches both GetLegWidthOnTop and
                        // the draw call.
                        shoe.ShoeSpacing = width - 2d * webThickness;
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_C(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, shoe.ShoeSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 5:
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_W(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, 0d);
                        break;

                    case 6:
                        shoe.ShoeSpacing = width - 2d * webThickness;
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_2L(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, shoe.ShoeSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, 0d);
                        break;

                    case 7:
                        // turnAngle is filled by VLegHeightToPipe through ref and passed on to the
                        // irregular-leg drawing.
                        legHeight = VLegHeightToPipe(shoe, diameter, gap, ref turnAngle);
                        DrawBeam_Irregular(width, legHeight, shoe.ShoeLength, flangeThickness, webThickness, shoe.ShoeSpacing, shoe.LegLowerSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, extensionPlateThickness, extensionPlateAxialPosition, extensionGap, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, turnAngle);
                        break;

                    case 8:
                        // This is an exact comparison of doubles: any difference from ShoeLength
                        // less two web thicknesses, even from rounding, logs the warning and
                        // resets the spacing to that value.
                        if (!(shoe.ShoeSpacing == shoe.ShoeLength - 2d * webThickness))
                        {
                            MiddleServiceProvider.ErrorLogger.Log(LogLevel.Information, "", "", "USERWARNINGMESSAGE", "AddShoe(): WARNING: You have entered an invalid value for Vetical Leg SpacingvbCrLfIt will now be updated to a valid value", "", "SmartPartComponentDefinition.cs", 1);
                            shoe.ShoeSpacing = shoe.ShoeLength - 2d * webThickness;
                        }
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        // The caller's matrix is discarded: types 8 and 9 draw with a fresh
                        // 90-degree rotation about Z only. They also pass ShoeLength and width in
                        // swapped positions and turn the extension off.
                        matrix = new Matrix4X4();
                        matrix.Rotate(Math.PI / 2d, new Vector(0d, 0d, 1d));
                        DrawBeam_C(shoe.ShoeLength, legHeight, width, flangeThickness, webThickness, shoe.ShoeSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, false, shoe.ExtensionType, 0d, 0d, extensionPlateThickness, 0d, 0d, 0d, 0d, width, width);
                        break;

                    case 9:
                        legWidthOnTop = GetLegWidthOnTop(shoe);
                        legHeight = LegHeightToPipe(legWidthOnTop, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        matrix = new Matrix4X4();
                        matrix.Rotate(Math.PI / 2d, new Vector(0d, 0d, 1d));
                        // Like type 8, this drops the extension and passes width for both plate
                        // lengths.
                        DrawBeam_Cradle(shoe.ShoeLength, legHeight, width, flangeThickness, webThickness, legSpacing, drawAsPlates, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, false, shoe.ExtensionType, 0d, 0d, 0d, 0d, 0d, 0d, 0d, width, width);
                        break;

                    case 10:
                        // The section is swept along ShoeLength with the shoe's steel angle and
                        // cardinal point; DrawStandardSection reports its own failures.
                        DrawStandardSection(shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.ShoeLength, shoe.SteelAngle, (long)(int)shoe.SteelCpoint, outputs, matrix, outputName);
                        break;

                }
            }
            catch
            {
                // Any unhandled failure replaces an existing message with an error, including the
                // height message set above.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Err, SmartPartLocalizer.GetString(325, "Error in Shoe"));
            }
        }
        /// <summary>
        /// Returns 0 when the part lacks the interface. Otherwise the part only gates the read: the
        /// value comes from this symbol's input at index through GetDoubleorDefaultValue, which
        /// already turns any failure into 0.
        /// </summary>
        public double GetDoubleorDefaultValueonPart(Part part, string interfaceName, string propertyName, int index)
        {
            double value;
            if (part.SupportsInterface(interfaceName))
            {
                try
                {
                    value = GetDoubleorDefaultValue(index);
                }
                catch (InvalidOperationException)
                {
                    value = 0d;
                }
            }
            else
                value = 0d;
            return value;
        }
        /// <summary>
        /// String counterpart: returns "No Value" when the part lacks the interface or the input
        /// read throws InvalidOperationException; other exception types are not caught here and
        /// reach the caller. This is the same sentinel the loaders and AddShoe test for.
        /// </summary>
        public string GetstringorDefaultValueonPart(Part part, string interfaceName, string propertyName, int index)
        {
            string value;
            if (part.SupportsInterface(interfaceName))
            {
                try
                {
                    value = base.GetStringInputValue(index);
                }
                catch (InvalidOperationException)
                {
                    value = "No Value";
                }
            }
            else
                value = "No Value";
            return value;
        }
        /// <summary>
        /// Reads a double input by index; any failure gives 0, so a missing input cannot be told
        /// apart from a real 0.
        /// </summary>
        public double GetDoubleorDefaultValue(int index)
        {
            double value = 0d;
            try
            {
                value = base.GetDoubleInputValue(index);
            }
            catch
            {
                value = 0d;
            }
            return value;
        }
        /// <summary>
        /// Starts from empty but returns "No Value" on any read failure, which matches the sentinel
        /// used by the shape checks.
        /// </summary>
        public string GetStringeorDefaultValue(int index)
        {
            string value = string.Empty;
            try
            {
                value = base.GetStringInputValue(index);
            }
            catch
            {
                value = "No Value";
            }
            return value;
        }
        /// <summary>
        /// Returns the largest of up to five values. Unsupplied values default to 0 and take part
        /// in the comparison, so GetGreaterValue(-5, -3) returns 0, not -3. Ties keep the earlier
        /// value, and a NaN in Val1 is returned unchanged because every comparison with NaN is
        /// false.
        /// </summary>
        public double GetGreaterValue(double Val1, double Val2, double Val3 = 0d, double Val4 = 0d, double Val5 = 0d)
        {
            double greatest = Val1;
            if (Val2 > greatest)
            {
                greatest = Val2;
            }
            if (Val3 > greatest)
            {
                greatest = Val3;
            }
            if (Val4 > greatest)
            {
                greatest = Val4;
            }
            if (Val5 > greatest)
            {
                greatest = Val5;
            }
            return greatest;
        }
    }
}
