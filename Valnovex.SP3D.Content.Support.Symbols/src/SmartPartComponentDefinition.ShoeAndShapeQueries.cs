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
        /// Returns a default struct when refShapeName is "" or "No Value". In that case the string
        /// fields stay null, unlike the stanchion loader, which sets them to "".
        /// </summary>
        public SmartPartComponentDefinition.DummyLegShapeInputs LoadDummyLegShapeDataByQuery(string refShapeName)
        {
            SmartPartComponentDefinition.DummyLegShapeInputs inputs_1;
            inputs_1 = default(SmartPartComponentDefinition.DummyLegShapeInputs);
            // Fields wrapped in their own try fall back to 0 when they are missing. Reads without
            // a guard (shape, width, cpoint, section strings, diameter, plate shape, bolts,
            // locate-by) abort the rest of the load, so any fields not yet read keep their default
            // values.
            try
            {
                if (!(refShapeName == "") && !(refShapeName == "No Value"))
                {
                    Catalog catalog_1 = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject bo_1 = (BusinessObject)((SP3DConnection)catalog_1).GetNamedObject(refShapeName);
                    inputs_1.dummyShape = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsDummyShape", "DummyShape")).PropValue;
                    try
                    {
                        inputs_1.dummyHeight = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsDummyHeight", "DummyHeight")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.dummyHeight = 0d;
                    }
                    inputs_1.dummyWidth = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsDummyWidth", "DummyWidth")).PropValue.Value;
                    try
                    {
                        inputs_1.dummyDepth = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsDummyDepth", "DummyDepth")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.dummyDepth = 0d;
                    }
                    inputs_1.steelCpoint = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsSteelCPoint", "SteelCpoint")).PropValue;
                    try
                    {
                        inputs_1.steelAngle = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhssteelAngle", "SteelAngle")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.steelAngle = 0d;
                    }
                    inputs_1.steelStandard = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelStandard")).PropValue;

                    // A null section string is replaced with "", so callers can compare it to ""
                    // without a null check.
                    if (((object)inputs_1.steelStandard) == null)
                    {
                        inputs_1.steelStandard = "";
                    }
                    inputs_1.steelType = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelType")).PropValue;
                    if (((object)inputs_1.steelType) == null)
                        inputs_1.steelType = "";
                    inputs_1.steelName = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelName")).PropValue;
                    if (((object)inputs_1.steelName) == null)
                    {
                        inputs_1.steelName = "";
                    }
                    inputs_1.diameter = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsDummyDia", "Diameter")).PropValue.Value;
                    inputs_1.plateShape = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsDummyPlate", "PlateShape")).PropValue;
                    if (((object)inputs_1.plateShape) == null)
                    {
                        inputs_1.plateShape = "";
                    }
                    inputs_1.includeBolts = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsIncludeBolts", "IncludeBolts")).PropValue;
                    try
                    {
                        inputs_1.pinDia = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.pinDia = 0d;
                    }
                    try
                    {
                        inputs_1.pinLen = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.pinLen = 0d;
                    }
                    try
                    {
                        inputs_1.BoltRow1.Offset = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.Offset = 0d;
                    }
                    try
                    {
                        inputs_1.BoltRow1.MultiQty = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.MultiQty = 0d;
                    }
                    inputs_1.BoltRow1.MultiLocateBy = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    try
                    {
                        inputs_1.BoltRow1.MultiLocation = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.MultiLocation = 0d;
                    }
                }
            }
            catch
            {
                // Only sets a message when none is set yet, so an earlier to-do message is kept.
                if (((object)base.ToDoListMessage) == null)
                {
                    base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(344, "Error in LoadDummyLegShapeDataByQuery"));
                }

            }
            return inputs_1;
        }
        public SmartPartComponentDefinition.StanchionShapeInputs LoadStanchShapeDataByQuery(string refShapeName)
        {
            SmartPartComponentDefinition.StanchionShapeInputs inputs_1;
            inputs_1 = default(SmartPartComponentDefinition.StanchionShapeInputs);
            try
            {
                // Empty, "No Value" and null names all go to the else branch and never reach the
                // catalog.
                if (!(refShapeName == "") && !(refShapeName == "No Value") && ((object)refShapeName) != null)
                {
                    Catalog catalog_1 = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject bo_1 = (BusinessObject)((SP3DConnection)catalog_1).GetNamedObject(refShapeName);
                    inputs_1.stanShape = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsStanShape", "StanShape")).PropValue;
                    try
                    {
                        inputs_1.stanHeight = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsStanHeight", "StanHeight")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.stanHeight = 0d;
                    }
                    try
                    {
                        inputs_1.stanWidth = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsStanWidth", "StanWidth")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.stanWidth = 0d;
                    }
                    try
                    {
                        inputs_1.stanDepth = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsStanDepth", "StanDepth")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.stanDepth = 0d;
                    }
                    inputs_1.steelCpoint = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsSteelCPoint", "SteelCpoint")).PropValue;
                    try
                    {
                        inputs_1.steelAngle = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhssteelAngle", "SteelAngle")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.steelAngle = 0d;

                    }
                    // The section strings are each guarded separately, so a missing section
                    // interface does not stop the plate and bolt data from loading.
                    try
                    {
                        // Unlike steelName, a null read here is left as null.
                        inputs_1.steelStandard = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelStandard")).PropValue;
                    }
                    catch
                    {
                        inputs_1.steelStandard = "";
                    }
                    try
                    {
                        inputs_1.steelName = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelName")).PropValue;
                        if (((object)inputs_1.steelName) == null)
                        {
                            inputs_1.steelName = "";
                        }
                    }
                    catch
                    {
                        inputs_1.steelName = "";
                    }
                    try
                    {
                        inputs_1.steelType = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsSteelSection", "SteelType")).PropValue;
                    }
                    catch
                    {
                        inputs_1.steelType = "";
                    }
                    inputs_1.plate1Shape = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsStanPlate1", "Plate1Shape")).PropValue;
                    if (((object)inputs_1.plate1Shape) == null)
                    {
                        inputs_1.plate1Shape = "";
                    }
                    inputs_1.plate2Shape = ((PropertyValueString)bo_1.GetPropertyValue("IJUAhsStanPlate2", "Plate2Shape")).PropValue;
                    if (((object)inputs_1.plate2Shape) == null)
                    {
                        inputs_1.plate2Shape = "";
                    }
                    inputs_1.includeBolts = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsIncludeBolts", "IncludeBolts")).PropValue;
                    try
                    {
                        inputs_1.pinDia = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.pinDia = 0d;
                    }
                    try
                    {
                        inputs_1.pinLen = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.pinLen = 0d;
                    }
                    try
                    {
                        inputs_1.BoltRow1.Offset = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.Offset = 0d;
                    }
                    try
                    {
                        inputs_1.BoltRow1.MultiQty = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.MultiQty = 0d;
                    }
                    inputs_1.BoltRow1.MultiLocateBy = ((PropertyValueCodelist)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    try
                    {
                        inputs_1.BoltRow1.MultiLocation = (double)((PropertyValueDouble)bo_1.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        inputs_1.BoltRow1.MultiLocation = 0d;
                    }
                }
                else
                {
                    // Gives the string fields "" rather than null when no shape is named, so
                    // comparisons against "" work in callers.
                    inputs_1.plate1Shape = "";
                    inputs_1.plate2Shape = "";
                    inputs_1.steelName = "";
                    inputs_1.steelType = "";
                    inputs_1.steelStandard = "";
                }
            }
            catch
            {
                // Keeps any earlier to-do message. Only the first failure is reported.
                if (((object)base.ToDoListMessage) == null)
                {
                    base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(343, "Error in LoadStanchShapeDataByQuery"));
                }

            }
            return inputs_1;
        }
        public void AddPlateShapeWithBolts(SmartPartComponentDefinition.PlateInputs plate1, Matrix4X4 matrix, OutputDictionary outputs, string outputName, double qty = 0d, double width = 0d, double locateBy = 1d, double distance = 0d, double pinDiameter = 0d, double pinLength = 0d, double offset = 0d, double angle1 = 0d, double row = 1d, double rotAngle = 1d, bool isRiser = false, double zOffset = 0d)
        {
            try
            {
                // The plate is first moved so its centre sits at the origin. For example, width1
                // 200 and length1 100 give a shift of (-100, -50, 0). Only after that is the
                // caller's matrix applied, so the matrix places the plate by its centre.
                Matrix4X4 matrix_1 = new Matrix4X4();
                matrix_1.Translate(new Vector(-plate1.width1 / 2d, -plate1.length1 / 2d, 0d));
                AddPlate(plate1, matrix_1, outputs, outputName + "Plate1Shape");
                Projection3d projection3d_1 = (Projection3d)outputs[outputName + "Plate1Shape"];
                ((Geometry3d)projection3d_1).Transform(matrix);
                // With qty 0 only the plate is drawn and no bolt outputs are created.
                if (qty == 0d)
                {
                    return;
                }
                // The two rows mirror each other across the plate centre through +offset and
                // -offset. Both use the same parameters otherwise.
                AddBoltsByRow(width, qty, locateBy, distance, pinDiameter, pinLength, offset, angle1, row, outputs, outputName + "LeftBotBolt", outputName + "LeftBotBolt", rotAngle, isRiser, zOffset);
                AddBoltsByRow(width, qty, locateBy, distance, pinDiameter, pinLength, -offset, angle1, row, outputs, outputName + "RightBotBolt", outputName + "RightBotBolt", rotAngle, isRiser, zOffset);
                // Output names are built as prefix + "LeftBotBolt" + "1" + zero-based index. For
                // example, outputName "P" with qty 3 looks up "PLeftBotBolt10", "PLeftBotBolt11"
                // and "PLeftBotBolt12". A fractional qty such as 2.5 runs the loop for 1 and 2
                // only.
                for (int num_2 = 1; num_2 <= qty; num_2++)
                {
                    // The bolts are moved by the same matrix as the plate after they are created,
                    // so the rows stay placed relative to the plate.
                    Projection3d projection3d_2 = (Projection3d)outputs[outputName + "LeftBotBolt" + System.Convert.ToString(1) + System.Convert.ToString(num_2 - 1)];
                    ((Geometry3d)projection3d_2).Transform(matrix);
                    Projection3d projection3d_3 = (Projection3d)outputs[outputName + "RightBotBolt" + System.Convert.ToString(1) + System.Convert.ToString(num_2 - 1)];
                    ((Geometry3d)projection3d_3).Transform(matrix);
                }
            }
            catch
            {
                if (((object)base.ToDoListMessage) == null)
                {
                    base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(343, "Error in AddPlateShapeWithBolts"));
                }

            }
        }
        /// <summary>
        /// Builds a closed rectangle centred on cp in the plane z = cp.Z. For example, cp (0,0,0),
        /// width 4 and depth 2 give the corners (-2,1), (2,1), (2,-1) and (-2,-1).
        /// </summary>
        public ComplexString3d CreChamBoxLine(Position cp, double width, double depth, bool centerAxisUpward)
        {
            Collection<ICurve> collection_1 = new Collection<ICurve>();
            try
            {
                SymbolGeometryHelper symbolGeometryHelper_1 = new SymbolGeometryHelper();

                // Slot 0 is not used. Corners sit at indexes 1 to 4 in order around the rectangle.
                Position[] position_1 = new Position[5];

                position_1[1] = new Position(cp.X - width / 2d, cp.Y + depth / 2d, cp.Z);
                position_1[2] = new Position(cp.X + width / 2d, cp.Y + depth / 2d, cp.Z);
                position_1[3] = new Position(cp.X + width / 2d, cp.Y - depth / 2d, cp.Z);
                position_1[4] = new Position(cp.X - width / 2d, cp.Y - depth / 2d, cp.Z);
                collection_1.Add(new Line3d(position_1[1], position_1[2]));
                collection_1.Add(new Line3d(position_1[2], position_1[3]));
                collection_1.Add(new Line3d(position_1[3], position_1[4]));
                // The last edge returns to the first corner, which closes the loop.
                collection_1.Add(new Line3d(position_1[4], position_1[1]));

            }
            catch
            {
                if (((object)base.ToDoListMessage) == null)
                {
                    base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(353, "Error in CreChamBoxLine"));
                }

            }
            // Built outside the try, so after a failure the string holds only the lines added
            // before the error.
            ComplexString3d complexString3d_2 = new ComplexString3d(collection_1);
            return complexString3d_2;
        }
        public void DrawStandardSection(string sectionStandard, string sectionType, string sectionName, double length, double angle, long cardinalPoint, OutputDictionary outputs, Matrix4X4 matrix, string outputName)
        {
            try
            {
                CrossSectionServices crossSectionServices_1 = new CrossSectionServices();
                CatalogStructHelper catalogStructHelper_1 = new CatalogStructHelper();
                CrossSection crossSection_1 = catalogStructHelper_1.GetCrossSection(sectionStandard, sectionType, sectionName);

                // The sweep axis runs along Y from +length/2 to -length/2, so the section is
                // centred on the origin before the matrix is applied.
                Line3d geometryCoAxis_1 = new Line3d(new Position(0d, length / 2d, 0d), new Position(0d, -length / 2d, 0d));
                SweepOptions sweepOption_1 = (SweepOptions)SweepOptions.TranslateAndRotate;
                Collection<ISurface> projectionSurfaces_1 = crossSectionServices_1.GetProjectionSurfacesFromCrossSection(crossSection_1, (ICurve)geometryCoAxis_1, (int)cardinalPoint, true, angle, sweepOption_1);
                // Surfaces are named with a 1-based suffix: "SecComp1", "SecComp2", and so on.
                for (int num_1 = 1; !(num_1 > projectionSurfaces_1.Count); num_1 += 1)
                {
                    Geometry3d geometry3d_1 = (Geometry3d)projectionSurfaces_1[num_1 - 1];
                    geometry3d_1.Transform(matrix);
                    outputs.Add(outputName + "SecComp" + num_1, geometry3d_1);
                }
            }
            catch
            {
                // Unlike most helpers here, this replaces any existing to-do message.
                base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Inf, SmartPartLocalizer.GetString(324, "Error in DrawStandardSection"));
            }
        }
        public void AddShoe(SmartPartComponentDefinition.ShoeInputs shoe, double gap, Matrix4X4 matrix, OutputDictionary outputs, double diameter = 0d, string outputName = "ShoeShape", string name = "None")
        {
            try
            {
                bool flag_1;
                bool flag_2;
                SmartPartComponentDefinition.SteelMember steelMember_1;
                steelMember_1 = default(SmartPartComponentDefinition.SteelMember);
                double num_1 = 0d;
                double num_2 = 0d;
                double num_3 = 0d;
                double num_4 = 0d;
                double num_5 = 0d;
                double num_6 = 0d;
                double num_7 = 0d;
                double num_8 = 0d;
                double num_9 = 0d;
                double num_10 = 0d;
                double[] numArray_1 = new double[3];
                // A Continous value of exactly 1 means continuous (flag_1 false). Every other
                // value, including 0, is treated as not continuous.
                if (shoe.Continous == 1d)
                    flag_1 = false;
                else
                    flag_1 = true;
                // flag_2 records whether a usable section was named. When it is true, the section
                // is looked up and its dimensions can replace the typed ones.
                if ((shoe.SectionStandard != "") && (shoe.SectionName != "No Value") && (shoe.SectionName != "") && (shoe.SectionStandard != "No Value") && (shoe.SectionType != "") && (shoe.SectionType != "No Value") && ((((object)shoe.SectionStandard) != null) && (((object)shoe.SectionName) != null)))
                {
                    flag_2 = true;
                    steelMember_1 = GetSectionDataFromSection(shoe.SectionStandard, shoe.SectionType, shoe.SectionName);
                    if (shoe.ShoeType == 10d)
                    {
                        num_1 = steelMember_1.flangeWidth;
                        num_2 = steelMember_1.webDepth + steelMember_1.webThickness;
                    }
                    else
                    {
                        num_1 = shoe.ShoeWidth;
                        num_2 = shoe.ShoeHeight;
                    }
                }
                else
                {
                    flag_2 = false;
                    // Without a section, steelMember_1 is still the default struct, so type 10
                    // gets width and height of 0 here.
                    if (shoe.ShoeType == 10d)
                    {
                        num_1 = steelMember_1.flangeWidth;
                        num_2 = steelMember_1.webDepth + steelMember_1.webThickness;
                    }
                    else
                    {
                        num_1 = shoe.ShoeWidth;
                        num_2 = shoe.ShoeHeight;
                    }
                }
                num_5 = shoe.TopPlateGap;
                // A non-continuous shoe always uses the typed thicknesses. A continuous shoe takes
                // web and flange thickness from the section when one is available.
                if (flag_1 == true)
                {
                    num_7 = shoe.ShoeThickness1;
                    num_8 = shoe.ShoeThickness2;
                }
                else
                {
                    if (flag_2 == true)
                    {
                        num_7 = steelMember_1.webThickness;
                        num_8 = steelMember_1.flangeThickness;
                    }
                    else
                    {
                        num_7 = shoe.ShoeThickness1;
                        num_8 = shoe.ShoeThickness2;
                    }
                }
                if (shoe.HasExtension == true)
                {
                    // A nonzero typed top plate thickness always wins. Only a zero value on a
                    // continuous shoe falls back to the section web thickness.
                    if (!(shoe.TopPlateThickness == 0d))
                        num_4 = shoe.TopPlateThickness;
                    else
                    {
                        if (flag_1 == false)
                            num_4 = steelMember_1.webThickness;
                        else
                            num_4 = shoe.TopPlateThickness;
                    }
                    num_6 = shoe.ExtensionPlateAxialOffset;
                }
                // Records an error for a zero or negative height but still goes on to draw.
                if (!(shoe.ShoeHeight > 0d))
                {
                    base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Err, SmartPartLocalizer.GetString(267, "Height is required"));
                }

                // Works out the leg spacing from the measure-from mode. For example, with spacing
                // 50: mode 1 gives 100. Mode 2 with width 300 and thickness1 10 gives 300 - (50 +
                // 10) * 2 = 180. Any other mode gives 50.
                double num_11;
                if (shoe.ShoeSpacingFrm == 1d)
                    num_11 = shoe.ShoeSpacing * 2d;
                else if (shoe.ShoeSpacingFrm == 2d)
                    num_11 = shoe.ShoeWidth - (shoe.ShoeSpacing + shoe.ShoeThickness1) * 2d;
                else
                    num_11 = shoe.ShoeSpacing;
                // The shoe type picks the drawing routine. Type 0 and any value not listed draw
                // nothing.
                switch ((int)shoe.ShoeType)
                {
                    case 0:
                        break;

                    case 1:
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_T(num_1, num_10, shoe.ShoeLength, num_8, num_7, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, diameter, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 2:
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_B2BL(num_1, num_10, shoe.ShoeLength, num_8, num_7, shoe.ShoeSpacing, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 3:
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_Cradle(num_1, num_10, shoe.ShoeLength, num_8, num_7, num_11, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 4:
                        // The typed spacing is overridden so that the legs sit flush inside the
                        // width. For example, width 200 and thickness 10 give 180.
                        shoe.ShoeSpacing = num_1 - 2d * num_7;
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_C(num_1, num_10, shoe.ShoeLength, num_8, num_7, shoe.ShoeSpacing, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength);
                        break;

                    case 5:
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_W(num_1, num_10, shoe.ShoeLength, num_8, num_7, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, 0d);
                        break;

                    case 6:
                        shoe.ShoeSpacing = num_1 - 2d * num_7;
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        DrawBeam_2L(num_1, num_10, shoe.ShoeLength, num_8, num_7, shoe.ShoeSpacing, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.SlopeAngle, shoe.TopPlateOffset, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, 0d);
                        break;

                    case 7:
                        num_10 = VLegHeightToPipe(shoe, diameter, gap, ref num_9);
                        DrawBeam_Irregular(num_1, num_10, shoe.ShoeLength, num_8, num_7, shoe.ShoeSpacing, shoe.LegLowerSpacing, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.HasExtension, shoe.ExtensionType, shoe.TopPlateLength, shoe.TopPlateHeight, num_4, num_6, num_5, shoe.HorizontalPlateLength, shoe.VerticalPlateLength, num_9);
                        break;

                    case 8:
                        // For type 8 the spacing must equal length minus two thicknesses. Any
                        // other value is logged and replaced.
                        if (!(shoe.ShoeSpacing == shoe.ShoeLength - 2d * num_7))
                        {
                            MiddleServiceProvider.ErrorLogger.Log(LogLevel.Information, "", "", "USERWARNINGMESSAGE", "AddShoe(): WARNING: You have entered an invalid value for Vetical Leg SpacingvbCrLfIt will now be updated to a valid value", "", "SmartPartComponentDefinition.cs", 1);
                            shoe.ShoeSpacing = shoe.ShoeLength - 2d * num_7;
                        }
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        // Types 8 and 9 ignore the caller's matrix and use a fresh 90 degree turn
                        // about Z. Because of that turn, length and width are swapped in the draw
                        // call.
                        matrix = new Matrix4X4();
                        matrix.Rotate(Math.PI / 2d, new Vector(0d, 0d, 1d));
                        DrawBeam_C(shoe.ShoeLength, num_10, num_1, num_8, num_7, shoe.ShoeSpacing, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, false, shoe.ExtensionType, 0d, 0d, num_4, 0d, 0d, 0d, 0d, num_1, num_1);
                        break;

                    case 9:
                        num_3 = GetLegWidthOnTop(shoe);
                        num_10 = LegHeightToPipe(num_3, diameter, shoe.ShoeHeight, shoe.LegHeight, gap);
                        matrix = new Matrix4X4();
                        matrix.Rotate(Math.PI / 2d, new Vector(0d, 0d, 1d));
                        DrawBeam_Cradle(shoe.ShoeLength, num_10, num_1, num_8, num_7, num_11, flag_1, outputs, matrix, outputName, name, shoe.SectionStandard, shoe.SectionType, shoe.SectionName, false, shoe.ExtensionType, 0d, 0d, 0d, 0d, 0d, 0d, 0d, num_1, num_1);
                        break;

                    case 10:
                        // Type 10 sweeps the catalog section over the shoe length instead of
                        // drawing plates.
                        DrawStandardSection(shoe.SectionStandard, shoe.SectionType, shoe.SectionName, shoe.ShoeLength, shoe.SteelAngle, (long)(int)shoe.SteelCpoint, outputs, matrix, outputName);
                        break;

                }
            }
            catch
            {
                // Any failure in the shoe replaces the to-do message with an error.
                base.ToDoListMessage = new ToDoListMessage((ToDoMessageTypes)ToDoMessageTypes.Err, SmartPartLocalizer.GetString(325, "Error in Shoe"));
            }
        }
        /// <summary>
        /// Returns 0 when the part lacks the interface or the input cannot be read. The value comes
        /// from the symbol input at index.
        /// </summary>
        public double GetDoubleorDefaultValueonPart(Part part, string interfaceName, string propertyName, int index)
        {
            double num_1;
            if (((BusinessObject)part).SupportsInterface(interfaceName))
            {
                try
                {
                    num_1 = GetDoubleorDefaultValue(index);
                }
                catch (InvalidOperationException)
                {
                    num_1 = 0d;
                }
            }
            else
                num_1 = 0d;
            return num_1;
        }
        /// <summary>
        /// Returns "No Value" when the interface is missing or the read fails. This is the same
        /// marker the shape loaders treat as empty.
        /// </summary>
        public string GetstringorDefaultValueonPart(Part part, string interfaceName, string propertyName, int index)
        {
            string string_1;
            if (((BusinessObject)part).SupportsInterface(interfaceName))
            {
                try
                {
                    string_1 = base.GetStringInputValue(index);
                }
                catch (InvalidOperationException)
                {
                    string_1 = "No Value";
                }
            }
            else
                string_1 = "No Value";
            return string_1;
        }
        /// <summary>
        /// Any failure reading the input gives 0, so a missing input cannot be told apart from a
        /// real zero.
        /// </summary>
        public double GetDoubleorDefaultValue(int index)
        {
            double num_1 = 0d;
            try
            {
                num_1 = base.GetDoubleInputValue(index);
            }
            catch
            {
                num_1 = 0d;
            }
            return num_1;
        }
        /// <summary>
        /// Returns "No Value" on failure. A successful read may still return "" or null.
        /// </summary>
        public string GetStringeorDefaultValue(int index)
        {
            string string_1 = string.Empty;
            try
            {
                string_1 = base.GetStringInputValue(index);
            }
            catch
            {
                string_1 = "No Value";
            }
            return string_1;
        }
        /// <summary>
        /// Omitted arguments default to 0 and take part in the comparison, so the result is never
        /// below 0 unless all five values are given. For example, GetGreaterValue(-5, -3) returns
        /// 0.
        /// </summary>
        public double GetGreaterValue(double Val1, double Val2, double Val3 = 0d, double Val4 = 0d, double Val5 = 0d)
        {
            double num_1 = Val1;
            if (Val2 > num_1)
            {
                num_1 = Val2;
            }
            if (Val3 > num_1)
            {
                num_1 = Val3;
            }
            if (Val4 > num_1)
            {
                num_1 = Val4;
            }
            if (Val5 > num_1)
            {
                num_1 = Val5;
            }
            return num_1;
        }
    }
}
