using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Content.Support.Symbols;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using System;
using System.Linq;


namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// SmartPartComponentDefinition derives from HangerComponentSymbolDefinition and contains helper methods needed to create the Symbol Definition for a
    /// Smart Part schema
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region "Helper Methods for Catalog Data"
        /// <summary>
        /// This function loads the properties /inputs from the /iconectPropertySet selected by the user for a pipe clamp
        /// </summary>
        public PipeClampInputs LoadPipeClampDataByQuery(string refShapeName)
        {
            // The result object is created before any lookup and is returned on every path,
            // including the error path. Callers therefore always get an object, and any field that
            // was never read keeps whatever value the constructor gave it.
            PipeClampInputs mean;
            mean = new PipeClampInputs();

            // Every attribute read below has its own catch. This outer try therefore mainly covers
            // the guard and the catalog lookup chain. If either fails, the method returns the
            // object as constructed.
            try
            {
                // Skips the catalog for an empty name, the "No Value" sentinel or null. The ==
                // comparisons against string literals are safe on null, so the null test can come
                // last. Example: refShapeName = "No Value" returns a fresh PipeClampInputs without
                // touching the catalog.
                if ((refShapeName != "") && (refShapeName != "No Value") && (refShapeName != null))
                {
                    // The catalog is reached through the active site and its active plant. An
                    // exception anywhere in that chain goes to the outer catch.
                    var objCatolog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    // The name is resolved to a catalog business object. If the lookup yields
                    // null, each GetPropertyValue call below throws NullReferenceException, each
                    // local catch stores 0, and the method returns an all-zero clamp without a
                    // to-do message.
                    Valnovex.SP3D.Common.Middle.BusinessObject pipeClampProperties = objCatolog.GetNamedObject(refShapeName);

                    // This is the pattern for every read in this method. The cast to
                    // PropertyValueDouble fails if the attribute holds another kind of value, and
                    // reading .Value fails if the value is empty. Either case lands in the catch,
                    // so a missing interface, a missing attribute and an empty value all look the
                    // same to the caller.
                    try
                    {
                        // The first argument is the interface name and the second is the attribute
                        // name on that interface. Both must match the catalog as written, or the
                        // read falls back to its default.
                        mean.Diameter1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsDiameter1", "Diameter1")).PropValue.Value;
                    }
                    catch
                    {
                        // Zero stands for "not present", so later geometry code cannot tell an
                        // absent Diameter1 from one stored as 0.
                        mean.Diameter1 = 0;
                    }

                    try
                    {
                        mean.Thickness1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Thickness1 = 0;
                    }

                    try
                    {
                        mean.Width1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width1 = 0;
                    }

                    try
                    {
                        mean.Width2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width2 = 0;
                    }

                    try
                    {
                        mean.Height1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Height1 = 0;
                    }

                    try
                    {
                        mean.Height2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsHeight2", "Height2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Height2 = 0;
                    }

                    try
                    {
                        mean.Gap1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsGap1", "Gap1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Gap1 = 0;
                    }

                    try
                    {
                        mean.Gap2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsGap2", "Gap2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Gap2 = 0;
                    }

                    try
                    {
                        mean.Angle1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsAngle1", "Angle1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle1 = 0;
                    }

                    try
                    {
                        // Pin1Diameter and Pin1Length come from the same IJUAhsPin1 interface
                        // under different attribute names. If that interface is missing, both end
                        // up 0.
                        mean.Pin1Diameter = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Pin1Diameter = 0;
                    }

                    try
                    {
                        mean.Pin1Length = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Pin1Length = 0;
                    }

                    // There are six bolt rows, each with four values. Offset comes from
                    // IJUAhsOffsetN, while MultiQty, MultiLocateBy and MultiLocation come from
                    // IJUAhsMultiN, where N is the row number. A row whose interfaces are both
                    // absent ends with all four values at 0.
                    try
                    {
                        mean.BoltRow1.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow1.Offset = 0;
                    }
                    try
                    {
                        // The quantity is kept as a double here. The shield reader truncates its
                        // Multi1Qty to int instead.
                        mean.BoltRow1.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow1.MultiQty = 0;
                    }
                    try
                    {
                        // LocateBy is a codelist attribute. Its PropValue is converted straight to
                        // double without .Value, so codelist settings and dimensions share the
                        // same numeric storage. A failed cast stores 0.
                        mean.BoltRow1.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow1.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow1.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow1.MultiLocation = 0;
                    }

                    // Row 2 repeats row 1 with suffix 2. The suffix in the interface name, the
                    // attribute name and the BoltRow field must stay in step; a mismatch reads
                    // another row's value or silently stores 0.
                    try
                    {
                        mean.BoltRow2.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset2", "Offset2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow2.Offset = 0;
                    }
                    try
                    {
                        mean.BoltRow2.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti2", "Multi2Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow2.MultiQty = 0;
                    }
                    try
                    {
                        mean.BoltRow2.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti2", "Multi2LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow2.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow2.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti2", "Multi2Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow2.MultiLocation = 0;
                    }

                    // Row 3 follows the same four-value layout, with Offset3 and the Multi3
                    // attributes.
                    try
                    {
                        mean.BoltRow3.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset3", "Offset3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow3.Offset = 0;
                    }

                    try
                    {
                        mean.BoltRow3.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti3", "Multi3Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow3.MultiQty = 0;
                    }
                    try
                    {
                        mean.BoltRow3.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti3", "Multi3LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow3.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow3.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti3", "Multi3Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow3.MultiLocation = 0;
                    }

                    // Row 4 follows the same four-value layout, with Offset4 and the Multi4
                    // attributes.
                    try
                    {
                        mean.BoltRow4.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset4", "Offset4")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow4.Offset = 0;
                    }
                    try
                    {
                        mean.BoltRow4.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti4", "Multi4Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow4.MultiQty = 0;
                    }
                    try
                    {
                        mean.BoltRow4.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti4", "Multi4LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow4.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow4.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti4", "Multi4Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow4.MultiLocation = 0;
                    }

                    // Row 5 follows the same four-value layout, with Offset5 and the Multi5
                    // attributes.
                    try
                    {
                        mean.BoltRow5.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset5", "Offset5")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow5.Offset = 0;
                    }
                    try
                    {
                        mean.BoltRow5.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti5", "Multi5Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow5.MultiQty = 0;
                    }
                    try
                    {
                        mean.BoltRow5.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti5", "Multi5LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow5.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow5.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti5", "Multi5Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow5.MultiLocation = 0;
                    }

                    // Row 6 is the last bolt row read. Catalog attributes for any further rows are
                    // not picked up by this method.
                    try
                    {
                        mean.BoltRow6.Offset = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsOffset6", "Offset6")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow6.Offset = 0;
                    }
                    try
                    {
                        mean.BoltRow6.MultiQty = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti6", "Multi6Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow6.MultiQty = 0;
                    }
                    try
                    {
                        mean.BoltRow6.MultiLocateBy = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJUAhsMulti6", "Multi6LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.BoltRow6.MultiLocateBy = 0;
                    }
                    try
                    {
                        mean.BoltRow6.MultiLocation = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsMulti6", "Multi6Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.BoltRow6.MultiLocation = 0;
                    }

                    try
                    {
                        // ClampCfg is read from an IJOAhs interface rather than an IJUAhs one, as
                        // a codelist converted to double. A missing value stores 0.
                        mean.ClampCfg = (double)((PropertyValueCodelist)pipeClampProperties.GetPropertyValue("IJOAhsClampCfg", "ClampCfg")).PropValue;
                    }
                    catch
                    {
                        mean.ClampCfg = 0;
                    }

                    // The reads are independent of one another, so their order does not matter.
                    // Angle3 is read here and Angle2 at the very end.
                    try
                    {
                        mean.Angle3 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsAngle3", "Angle3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle3 = 0;
                    }

                    try
                    {
                        mean.Width3 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width3 = 0;
                    }

                    try
                    {
                        mean.Height3 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsHeight3", "Height3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Height3 = 0;
                    }

                    try
                    {
                        mean.Length = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsLength", "Length")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Length = 0;
                    }

                    try
                    {
                        mean.Dim1 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsDim1", "Dim1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Dim1 = 0;
                    }

                    try
                    {
                        mean.Dim2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsDim2", "Dim2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Dim2 = 0;
                    }


                    // From here to the end of the guarded block, each read is still optional and
                    // falls back to 0 on any failure.
                    try
                    {
                        mean.Thickness2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Thickness2 = 0;
                    }
                    try
                    {
                        mean.Diameter4 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsDiameter4", "Diameter4")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Diameter4 = 0;
                    }
                    try
                    {
                        mean.Width4 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth4", "Width4")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width4 = 0;
                    }
                    try
                    {
                        // ShapeType is read as a double attribute, not a codelist. If the catalog
                        // stores it as a codelist, the cast fails and the value becomes 0.
                        mean.ShapeType = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsShapeType", "ShapeType")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShapeType = 0;
                    }
                    try
                    {
                        mean.Thickness3 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Thickness3 = 0;
                    }
                    try
                    {
                        mean.Width5 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth5", "Width5")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width5 = 0;
                    }
                    try
                    {
                        mean.Width6 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsWidth6", "Width6")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width6 = 0;
                    }
                    try
                    {
                        mean.Angle2 = (double)((PropertyValueDouble)pipeClampProperties.GetPropertyValue("IJUAhsAngle2", "Angle2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle2 = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the first error is recorded. If a to-do message already exists, for
                // instance from an earlier failed shoe load on this instance, it is kept and this
                // failure adds nothing.
                if (ToDoListMessage == null)
                {
                    // The message text comes from the localizer under id 207, with the given
                    // English text as the fallback.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TodoUser, SmartPartLocalizer.GetString(207, "Error in LoadPipeClampDataByQuery"));
                }
            }
            // On the error path the caller still gets the object, with whatever fields were filled
            // before the exception.
            return mean;
        }

        /// <summary>
        /// This function loads the properties /inputs from the /iconectPropertySet selected by the user for a shoe
        /// </summary>
        public ShoeInputs LoadShoeDataByQuery(string refShapeName)
        {
            // As with the clamp, the object is created up front so that both the success path and
            // the error path can return it.
            ShoeInputs mean;
            mean = new ShoeInputs();

            // Unlike the clamp reader, ShoeType and ShoeHeight have no local catch. A failure on
            // either one reaches this outer try and ends all further reads.
            try
            {
                // Only the empty string and the "No Value" sentinel skip the catalog lookup here.
                if ((refShapeName != "") && (refShapeName != "No Value"))
                {
                    var objCatolog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    Valnovex.SP3D.Common.Middle.BusinessObject ShoeProperties = objCatolog.GetNamedObject(refShapeName);
                    // ShoeType and ShoeHeight are required. Example: if ShoeHeight is missing,
                    // ShoeType is already set, every later field keeps its constructed value, and
                    // the outer catch adds message 326.
                    mean.ShoeType = (double)((PropertyValueCodelist)ShoeProperties.GetPropertyValue("IJUAhsShoeType", "ShoeType")).PropValue;
                    mean.ShoeHeight = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeHeight", "ShoeHeight")).PropValue.Value;

                    try
                    {
                        // From ShoeWidth onward, each attribute is optional and falls back
                        // locally, so a missing one no longer stops the rest.
                        mean.ShoeWidth = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeWidth", "ShoeWidth")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShoeWidth = 0;
                    }

                    try
                    {
                        mean.ShoeLength = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeLength", "ShoeLength")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShoeLength = 0;
                    }

                    try
                    {
                        // The interface name is abbreviated (IJUAhsHorPlLen) while the attribute
                        // name is spelled out. Both strings must match the catalog exactly as
                        // written.
                        mean.HorizontalPlateLength = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsHorPlLen", "HorizontalPlateLength")).PropValue.Value;
                    }
                    catch
                    {
                        mean.HorizontalPlateLength = 0;
                    }

                    try
                    {
                        mean.VerticalPlateLength = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsVertPlLen", "VerticalPlateLength")).PropValue.Value;
                    }
                    catch
                    {
                        mean.VerticalPlateLength = 0;
                    }

                    try
                    {
                        mean.ShoeThickness1 = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeThickness1", "ShoeThickness1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShoeThickness1 = 0;
                    }

                    try
                    {
                        mean.ShoeThickness2 = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeThickness2", "ShoeThickness2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShoeThickness2 = 0;
                    }

                    try
                    {
                        // IJUAhsTopPlate holds several attributes: thickness, length, height,
                        // offset, gap, the Extension flag and the Inside codelist. If that
                        // interface is missing, all of them take their defaults.
                        mean.TopPlateThickness = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "TopPlateThickness")).PropValue.Value;
                    }
                    catch
                    {
                        mean.TopPlateThickness = 0;
                    }

                    try
                    {
                        mean.TopPlateLength = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "TopPlateLength")).PropValue.Value;
                    }
                    catch
                    {
                        mean.TopPlateLength = 0;
                    }

                    try
                    {
                        mean.TopPlateHeight = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "TopPlateHeight")).PropValue.Value;
                    }
                    catch
                    {
                        mean.TopPlateHeight = 0;
                    }

                    try
                    {
                        mean.ShoeSpacing = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsShoeSpacing", "ShoeSpacing")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ShoeSpacing = 0;
                    }

                    try
                    {
                        // The three steel section strings default to "No Value", the same sentinel
                        // the guards test for. A caller can pass them on to another query, and
                        // that query will skip the lookup.
                        mean.SectionName = (String)((PropertyValueString)ShoeProperties.GetPropertyValue("IJUAhsSteelSection", "SteelName")).PropValue;
                    }
                    catch
                    {
                        mean.SectionName = "No Value";
                    }

                    try
                    {
                        mean.SectionType = (String)((PropertyValueString)ShoeProperties.GetPropertyValue("IJUAhsSteelSection", "SteelType")).PropValue;
                    }
                    catch
                    {
                        mean.SectionType = "No Value";
                    }

                    try
                    {
                        mean.SectionStandard = (String)((PropertyValueString)ShoeProperties.GetPropertyValue("IJUAhsSteelSection", "SteelStandard")).PropValue;
                    }
                    catch
                    {
                        mean.SectionStandard = "No Value";
                    }

                    try
                    {
                        // LegLowerSpacing comes from IJUAhsVerticalLeg, not from an interface
                        // named after the attribute.
                        mean.LegLowerSpacing = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsVerticalLeg", "LegLowerSpacing")).PropValue.Value;
                    }
                    catch
                    {
                        mean.LegLowerSpacing = 0;
                    }

                    try
                    {
                        mean.TopPlateOffset = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "TopPlateOffset")).PropValue.Value;
                    }
                    catch
                    {
                        mean.TopPlateOffset = 0;
                    }

                    try
                    {
                        mean.TopPlateGap = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "TopPlateGap")).PropValue.Value;
                    }
                    catch
                    {
                        mean.TopPlateGap = 0;
                    }

                    try
                    {
                        mean.SlopeAngle = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsSlopeAngle", "SlopeAngle")).PropValue.Value;
                    }
                    catch
                    {
                        mean.SlopeAngle = 0;
                    }

                    try
                    {
                        // The Extension flag is read as a boolean. Any failure, including an empty
                        // value, leaves HasExtension false.
                        mean.HasExtension = (bool)((PropertyValueBoolean)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "Extension")).PropValue.Value;
                    }
                    catch
                    {
                        mean.HasExtension = false;
                    }

                    try
                    {
                        // ExtensionType is read from the codelist attribute named Inside on the
                        // top plate interface and converted to double. A missing value stores 0.
                        mean.ExtensionType = (double)((PropertyValueCodelist)ShoeProperties.GetPropertyValue("IJUAhsTopPlate", "Inside")).PropValue;
                    }
                    catch
                    {
                        mean.ExtensionType = 0;
                    }

                    try
                    {
                        // The interface name and the attribute name are both spelled Continous, to
                        // match the catalog and the field name.
                        mean.Continous = (double)((PropertyValueCodelist)ShoeProperties.GetPropertyValue("IJUAhsContinous", "Continous")).PropValue;
                    }
                    catch
                    {
                        mean.Continous = 0;

                    }

                    try
                    {
                        mean.LegHeight = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsLegHeight", "LegHeight")).PropValue.Value;
                    }
                    catch
                    {
                        mean.LegHeight = 0;
                    }

                    try
                    {
                        mean.ExtensionPlateAxialOffset = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhsExtPltOff", "ExtensionPlateAxialOffset")).PropValue.Value;
                    }
                    catch
                    {
                        mean.ExtensionPlateAxialOffset = 0;
                    }

                    try
                    {
                        // The interface name has a lowercase "s" in steelAngle. Lookups use the
                        // exact string, so it must stay as written.
                        mean.SteelAngle = (double)((PropertyValueDouble)ShoeProperties.GetPropertyValue("IJUAhssteelAngle", "SteelAngle")).PropValue.Value;
                    }
                    catch
                    {
                        mean.SteelAngle = 0;
                    }

                    try
                    {
                        // SteelCpoint is a codelist stored as double. A missing value gives 0.
                        mean.SteelCpoint = (double)((PropertyValueCodelist)ShoeProperties.GetPropertyValue("IJUAhsSteelCPoint", "SteelCpoint")).PropValue;
                    }
                    catch
                    {
                        mean.SteelCpoint = 0;
                    }

                    try
                    {
                        // ShoeSpacingFrm is read from the ShoeSpaceFrm codelist. Note the
                        // attribute and field names differ.
                        mean.ShoeSpacingFrm = (double)((PropertyValueCodelist)ShoeProperties.GetPropertyValue("IJUAhsShoeSpaceFrm", "ShoeSpaceFrm")).PropValue;
                    }
                    catch
                    {
                        mean.ShoeSpacingFrm = 0;
                    }
                }
                // The result is returned from inside the try here, and the catch returns the same
                // object. The caller gets it either way.
                return mean;
            }
            catch (Exception ex)
            {
                // As in the clamp reader, an existing to-do message is not overwritten.
                if (ToDoListMessage == null)
                {
                    // The message comes from localizer id 326, with the English fallback text.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TodoUser, SmartPartLocalizer.GetString(326, "Error in LoadShoeDataByQuery"));
                }
                return mean;
            }
        }

        /// <summary>
        /// This function loads the properties /inputs from the /iconectPropertySet selected by the user for a sheild
        /// </summary>
        public ShieldInputs LoadSheildDataByQuery(string refShapeName)
        {
            // The object is created before the try so that the catch can return it partly filled.
            ShieldInputs mean;
            mean = new ShieldInputs();

            try
            {
                // As with the shoe, only the empty string and the "No Value" sentinel skip the
                // lookup.
                if ((refShapeName != "") && (refShapeName != "No Value"))
                {
                    var objCatolog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    Valnovex.SP3D.Common.Middle.BusinessObject sheildProterties = objCatolog.GetNamedObject(refShapeName);

                    #region Shields

                    // PipeOD comes from an IJOAhs interface and has no local catch. If it is
                    // missing, the shield read stops here, the outer catch records message 329,
                    // and every field keeps its constructed value.
                    mean.PipeOD = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJOAhsPipeOD", "PipeOD")).PropValue.Value;

                    #region "Sheild Size"

                    try
                    {
                        // The attribute name includes the square brackets, "[SIZE]". A missing or
                        // non-string value leaves Size at "No Value".
                        mean.Size = (String)((PropertyValueString)sheildProterties.GetPropertyValue("IJUAhsSize", "[SIZE]")).PropValue;
                    }
                    catch
                    {
                        mean.Size = "No Value";
                    }

                    #endregion "Sheild Size"

                    #region "Thickness"

                    // Thickness1 is required. If it fails, PipeOD and Size are already set, but
                    // every field after this point keeps its constructed value.
                    mean.Thickness1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;

                    try
                    {
                        mean.Thickness2 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Thickness2 = 0;
                    }

                    try
                    {
                        // The target field is written thickness3, in lowercase, while the catalog
                        // attribute is Thickness3.
                        mean.thickness3 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.thickness3 = 0;
                    }

                    #endregion "Thickness"

                    #region "Length"

                    // Length1 is required and has no local catch. A failure here skips all the
                    // remaining reads.
                    mean.Length1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsLength1", "Length1")).PropValue.Value;

                    try
                    {
                        mean.Length2 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsLength2", "Length2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Length2 = 0;
                    }

                    try
                    {
                        mean.Length3 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsLength3", "Length3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Length3 = 0;
                    }

                    #endregion "Length"

                    #region "Angle"

                    // Angle1 is the last required read. After it, every attribute has its own
                    // fallback.
                    mean.Angle1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsAngle1", "Angle1")).PropValue.Value;

                    try
                    {
                        mean.Angle2 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsAngle2", "Angle2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle2 = 0;
                    }

                    try
                    {
                        mean.Angle3 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsAngle3", "Angle3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle3 = 0;
                    }

                    try
                    {
                        mean.Angle4 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsAngle4", "Angle4")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle4 = 0;
                    }

                    try
                    {
                        mean.Angle5 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsAngle5", "Angle5")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Angle5 = 0;
                    }

                    #endregion "Angle"

                    #region "Width"

                    try
                    {
                        // The four widths are optional, and each falls back to 0 on its own.
                        mean.Width1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width1 = 0;
                    }

                    try
                    {
                        mean.Width2 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width2 = 0;
                    }

                    try
                    {
                        mean.Width3 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width3 = 0;
                    }

                    try
                    {
                        mean.Width4 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsWidth4", "Width4")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Width4 = 0;
                    }

                    #endregion "Width"

                    try
                    {
                        // Height1 is optional and falls back to 0.
                        mean.Height1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Height1 = 0;
                    }

                    #region "Multi"

                    try
                    {
                        // The double value is truncated toward zero by the int cast. Example: a
                        // stored 2.9 gives 2, and -1.5 gives -1.
                        mean.Multi1Qty = (int)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsMulti1", "Multi1Qty")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Multi1Qty = 0;
                    }

                    try
                    {
                        // The codelist value is converted to double. A missing value stores 0.
                        mean.Multi1LocateBy = (double)((PropertyValueCodelist)sheildProterties.GetPropertyValue("IJUAhsMulti1", "Multi1LocateBy")).PropValue;
                    }
                    catch
                    {
                        mean.Multi1LocateBy = 0;
                    }

                    try
                    {
                        // Multi1Location is a double attribute on the same IJUAhsMulti1 interface
                        // as the quantity and the LocateBy codelist.
                        mean.Multi1Location = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsMulti1", "Multi1Location")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Multi1Location = 0;
                    }

                    #endregion "Multi"

                    try
                    {
                        // Diameter1 is optional and falls back to 0.
                        mean.Diameter1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsDiameter1", "Diameter1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Diameter1 = 0;
                    }

                    try
                    {
                        // Offset1 is the last optional read. Its failure affects only this field.
                        mean.Offset1 = (double)((PropertyValueDouble)sheildProterties.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    }
                    catch
                    {
                        mean.Offset1 = 0;
                    }

                    #endregion Shields
                }
                // The object is returned whether or not the name passed the guard.
                return mean;
            }
            catch (Exception ex)
            {
                // The message is set only when none exists, so the first error recorded on this
                // instance wins.
                if (ToDoListMessage == null)
                {
                    // The message comes from localizer id 329, with the English fallback text.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TodoUser, SmartPartLocalizer.GetString(329, "Error in LoadSheildDataByQuery"));
                }
                return mean;
            }
        }
        #endregion

    }
}
