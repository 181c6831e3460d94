/*
 * Builds the bill-of-materials designation for an FSG hanger part. It reads the occurrence's
 * length from the catalog part or from the occurrence, and clamps it to the part's MinLen/MaxLen
 * range. When the length was out of range, it posts a warning and writes the clamped value back to
 * the occurrence. It then adds RepOverLen1 and combines the length with size, travel and several
 * codelist values into a dotted code. Any failed read posts a warning and yields an empty string.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System;
    using System.Resources;

    [SymbolVersion("1.0.0.0")]
    public class FSGBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        /// <summary>
        /// entry point into UDS,responsible for returning back designation string
        /// for Hanger/Spring accessories
        /// </summary>
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            // Stays empty unless every read succeeds and the final length is positive, so callers
            // get "" rather than a partial designation.
            string bomDescription = "";
            try
            {
                // The catalog part is the first target of the "madeFrom" relationship; a missing
                // relationship throws into the outer catch.
                Part oPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];
                double l = 0;

                // A length defined on the catalog part takes precedence; otherwise the length set
                // on the placed occurrence is used.
                if (oPart.SupportsInterface("IJUAhsLength"))
                    l = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsLength", "Length")).PropValue.Value;
                else
                    l = (double)((PropertyValueDouble)oSupportOrComponent.GetPropertyValue("IJOAHgrOccLength", "Length")).PropValue.Value;

                double repOverLen1 = 0;
                // RepOverLen1 is optional on the part; a missing or unreadable value counts as 0,
                // so the length is left unchanged.
                try
                {
                    repOverLen1 = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsRepOverLen1", "RepOverLen1")).PropValue.Value;
                }
                catch
                {
                    repOverLen1 = 0;
                }
                double LenMin = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsMinLen", "MinLen")).PropValue.Value;
                double LenMax = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsMaxLen", "MaxLen")).PropValue.Value;
                string UOMstring = string.Empty;
                string LenUnit = string.Empty;
                PropertyValueCodelist lenUnitCodeList;
                // If the part has no readable BOMLenUnits codelist, the unit falls back to "in".
                try
                {
                    lenUnitCodeList = (PropertyValueCodelist)oPart.GetPropertyValue("IJUAhsBOMLenUnits", "BOMLenUnits");
                    LenUnit = lenUnitCodeList.PropertyInfo.CodeListInfo.GetCodelistItem(lenUnitCodeList.PropValue).DisplayName;
                }
                catch
                {
                    LenUnit = "in";
                }
                if (LenUnit.ToUpper() == "IN")
                    UOMstring = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, l, UnitName.DISTANCE_INCH);
                else if (LenUnit.ToUpper() == "FT")
                    UOMstring = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, l, UnitName.DISTANCE_FOOT);
                else if (LenUnit.ToUpper() == "MM")
                    UOMstring = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, l, UnitName.DISTANCE_MILLIMETER);
                else if (LenUnit.ToUpper() == "M")
                    UOMstring = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, l, UnitName.DISTANCE_METER);

                // Example: with MinLen 0.2, MaxLen 0.5 and a length of 0.6, this branch warns and
                // resets the length to 0.5.
                if (l < LenMin || l > LenMax)
                {
                    string LMax = string.Empty;
                    string LMin = string.Empty;
                    try
                    {
                        lenUnitCodeList = (PropertyValueCodelist)oPart.GetPropertyValue("IJUAhsBOMLenUnits", "BOMLenUnits");
                        LenUnit = lenUnitCodeList.PropertyInfo.CodeListInfo.GetCodelistItem(lenUnitCodeList.PropValue).DisplayName;
                    }
                    catch
                    {
                        LenUnit = "in";
                    }

                    // The range limits are formatted only for the four recognised unit names; any
                    // other name leaves LMin and LMax empty in the message.
                    if (LenUnit.ToUpper() == "IN")
                    {
                        LMin = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMin, UnitName.DISTANCE_INCH);
                        LMax = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMax, UnitName.DISTANCE_INCH);
                    }

                    else if (LenUnit.ToUpper() == "FT")
                    {
                        LMin = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMin, UnitName.DISTANCE_FOOT);
                        LMax = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMax, UnitName.DISTANCE_FOOT);
                    }

                    else if (LenUnit.ToUpper() == "MM")
                    {
                        LMin = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMin, UnitName.DISTANCE_MILLIMETER);
                        LMax = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMax, UnitName.DISTANCE_MILLIMETER);
                    }
                    else if (LenUnit.ToUpper() == "M")
                    {
                        LMin = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMin, UnitName.DISTANCE_METER);
                        LMax = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.Distance, LenMax, UnitName.DISTANCE_METER);
                    }

                    // This warning can later be replaced by the catch-block warning if a
                    // subsequent read fails.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(389, "Length of the strut must be between " + LMin + " and " + LMax + ""));

                    // Only one of these two bounds can apply, because MinLen is not expected to
                    // exceed MaxLen.
                    if (l < LenMin)
                        l = LenMin;
                    if (l > LenMax)
                        l = LenMax;

                    // A failed write-back is ignored, and the designation still uses the clamped
                    // length.
                    try
                    {
                        oSupportOrComponent.SetPropertyValue(l, "IJOAHgrOccLength", "Length");
                    }
                    catch
                    {
                    }
                }
                // The overlength is added after clamping and write-back, so the stored occurrence
                // length excludes it but the designation includes it.
                l = l + repOverLen1;


                // A zero or negative total length leaves the designation empty without a warning.
                if (l > 0)
                {
                    // Size is stored as a string and parsed here; a non-numeric value throws into
                    // the outer catch.
                    int iSize = Convert.ToInt32((string)((PropertyValueString)oPart.GetPropertyValue("IJUAhsSize", "Size")).PropValue);
                    int iLenUnitsULGVFSG = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWLGV_FSG", "ULGVFSG")).PropValue;
                    int iSurfaceFinish = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWZNFinish", "SurfaceFinish")).PropValue;
                    int iThrdConnection = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWThrdConnection", "ThrdConnection")).PropValue;
                    int iTravelStop = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWTravelStop", "TravelStop")).PropValue;
                    double nominalTravel = (double)((PropertyValueDouble)oSupportOrComponent.GetPropertyValue("IJUAhsWNominalTravel", "NominalTravel")).PropValue.Value;
                    bomDescription = "FSG " + iSize.ToString("00") + "." + nominalTravel + "." + (l * 1000).ToString("0000") + "-"
                                    + iLenUnitsULGVFSG.ToString("000") + "." + iTravelStop + "." + iThrdConnection + "."
                                    + iSurfaceFinish;
                }
            }
            catch
            {
                // Reached on any unhandled read or cast failure; bomDescription is still ""
                // because it is assigned only at the end of the try block.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(408, "Error in BOMDescription of FSGBOM.cs."));
            }
            return bomDescription;
        }

    }
}
