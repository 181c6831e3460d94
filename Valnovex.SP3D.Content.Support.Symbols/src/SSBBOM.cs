/*
 * Builds the bill-of-material description for a strut support as a dotted code made of load, strut
 * number, length and design. The length comes from the part or the support occurrence, is clamped
 * to the part's MinLen..MaxLen range and then has an optional over-length added. When clamping
 * happens, an information to-do message is set and the clamped length is written back to the
 * occurrence. Any failure that is not caught locally is caught at the end of the method, which
 * sets a to-do message and returns an empty string.
 */
using System;
using System.Text;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
namespace Valnovex.SP3D.Content.Support.Symbols
{
/// <summary>
 /// This symbol provides the hanger BOM description for OBDAZO SSB series struts.
 /// </summary>
    [SymbolVersion("1.0.0.0")]
    public class SSBBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        #region ICustomHgrBOMDescription Members

        /// <summary>
        /// The argument is used as the support occurrence, and its part is the first target of the
        /// madeFrom relationship; the result stays "" when the final length is not positive or any
        /// unguarded read or cast throws.
        /// </summary>
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string sBOMDesc = "";

            try
            {
                BusinessObject oSupport = oSupportOrComponent;
                //Retrieve the part for the bill of material description.
                Part oPart = (Part)oSupport.GetRelationship("madeFrom", "part").TargetObjects[0];

                double dLength;
                // A length stored on the part wins over the occurrence's own Length property.
                if (oPart.SupportsInterface("IJUAhsLength"))
                {
                    dLength = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsLength", "Length")).PropValue;
                }
                else
                {
                    dLength = (double)((PropertyValueDouble)oSupport.GetPropertyValue("IJOAHgrOccLength", "Length")).PropValue;
                }
                

                // RepOverLen1 is optional: if the read or cast throws, the added over-length stays
                // 0.
                double dRepOver = 0;
                try
                {
                    dRepOver = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsRepOverLen1", "RepOverLen1")).PropValue;
                }
                catch { }
                // MinLen and MaxLen are not guarded, so a part lacking either falls to the outer
                // catch and yields an empty description.
                double dMinLen = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsMinLen", "MinLen")).PropValue;
                double dMaxLen = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsMaxLen", "MaxLen")).PropValue;

                string sLength = String.Empty;
                string sLenUnit = String.Empty;

                try
                {
                    // The unit name comes from the part's BOMLenUnits codelist item and falls back
                    // to "in" on any failure; the tests below are case-insensitive, and a name
                    // other than IN, FT, MM or M leaves the formatted text empty.
                    PropertyValueCodelist oCodelist = (PropertyValueCodelist)(oPart.GetPropertyValue("IJUAhsBOMLenUnits", "BOMLenUnits"));
                    sLenUnit = ((NameInfo)oCodelist.PropertyInfo.CodeListInfo.GetCodelistItem(oCodelist.PropValue)).DisplayName;
                }
                catch
                {
                    sLenUnit = "in";
                } // sLength format should be same as SSR-HAL

                if (sLenUnit.ToUpper() == "IN")
                    sLength = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dLength, UnitName.DISTANCE_INCH);
                else if (sLenUnit.ToUpper() == "FT")
                    sLength = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dLength, UnitName.DISTANCE_FOOT);
                else if (sLenUnit.ToUpper() == "MM")
                    sLength = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dLength, UnitName.DISTANCE_MILLIMETER);
                else if (sLenUnit.ToUpper() == "M")
                    sLength = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dLength, UnitName.DISTANCE_METER);

                // Lengths equal to MinLen or MaxLen count as in range and skip this block.
                if (dLength < dMinLen || dLength > dMaxLen)
                {
                    //If dLength is less than dMin, the strut would be created with dLength as dMin.
                    //If dLength is more than dMax, the strut would be created with dLength as dMax.
                    //A ToDoRecord is also generated with details.
                    string sLength1 = String.Empty;
                    string sLength2 = String.Empty;

                    try
                    {
                        PropertyValueCodelist oCodelist = (PropertyValueCodelist)(oPart.GetPropertyValue("IJUAhsBOMLenUnits", "BOMLenUnits"));
                        sLenUnit = ((NameInfo)oCodelist.PropertyInfo.CodeListInfo.GetCodelistItem(oCodelist.PropValue)).DisplayName;
                    }
                    catch
                    {
                        sLenUnit = "in";
                    } // sLength format should be same as SSR-HAL

                    if (sLenUnit.ToUpper() == "IN")
                    {
                        sLength1 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMinLen, UnitName.DISTANCE_INCH);
                        sLength2 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMaxLen, UnitName.DISTANCE_INCH);

                    }
                    else if (sLenUnit.ToUpper() == "FT")
                    {
                        sLength1 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMinLen, UnitName.DISTANCE_FOOT);
                        sLength2 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMaxLen, UnitName.DISTANCE_FOOT);
                    }
                    else if (sLenUnit.ToUpper() == "MM")
                    {
                        sLength1 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMinLen, UnitName.DISTANCE_MILLIMETER);
                        sLength2 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMaxLen, UnitName.DISTANCE_MILLIMETER);
                    }
                    else if (sLenUnit.ToUpper() == "M")
                    {
                        sLength1 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMinLen, UnitName.DISTANCE_METER);
                        sLength2 = MiddleServiceProvider.UOMMgr.FormatUnit(UnitType.DISTANCE, dMaxLen, UnitName.DISTANCE_METER);
                    }

                    // The English text is the default passed with localizer key 389, built from
                    // the range limits formatted in the same unit as above.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_TYPE_INFORMATION_MESSAGE, SmartPartLocalizer.GetString(389, "Length of the strut must be between " + sLength1 + " and " + sLength2));


                    // Example: MinLen 0.3, MaxLen 1.5 and length 0.2 give 0.3, while length 1.8
                    // gives 1.5; only one of the two tests can change the value.
                    if (dLength < dMinLen)
                        dLength = dMinLen;

                    if (dLength > dMaxLen)
                        dLength = dMaxLen;

                    try
                    {
                        // A failed write-back is ignored so the description is still built from
                        // the clamped value.
                        oSupport.SetPropertyValue(dLength, "IJOAHgrOccLength", "Length");
                    }
                    catch { }
                }

                // The over-length is added after clamping, so the length in the description can
                // exceed MaxLen.
                dLength = dLength + dRepOver;

                if (dLength > 0.0)
                {
                    // Example: NominalLoad 3000, StrutNumber 6, length 1.2 and Design "4" give
                    // 3000/1000 = 3 as "0003", "06", and 1.2*1000 = 1200 as "1200", so the result
                    // is "SSB 0003.06.1200.4"; the "0000" format rounds to a whole number and pads
                    // it to four digits.
                    int iNumber = (int)((PropertyValueInt)oPart.GetPropertyValue("IJUAhsWStrutNumber", "StrutNumber")).PropValue;
                    string sDesign = (string)((PropertyValueString)oSupport.GetPropertyValue("IJUAhsWDesign", "Design")).PropValue;
                    double dLoad = (double)((PropertyValueDouble)oSupport.GetPropertyValue("IJUAhsWNominalLoad", "NominalLoad")).PropValue;


                    // Construct the string for BOM desc Like SSB 0003.06.1200.4    (No unitconversion done)
                    sBOMDesc = "SSB " + (dLoad / 1000).ToString("0000") + "." + iNumber.ToString("00") + "." + (dLength * 1000).ToString("0000") + "." + sDesign;

                }
            }
            catch
            {
                // Key 408 marks any unexpected failure, such as a missing relationship target or
                // property; sBOMDesc keeps whatever it held, which is "" because it is only
                // assigned as the last step of the try.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_TYPE_INFORMATION_MESSAGE, SmartPartLocalizer.GetString(408, "Error in BOMDescription of SSBBOM.cs."));
            }

            // An empty string tells the caller that no description could be built.
            return sBOMDesc;
        }
        #endregion
    }
}
