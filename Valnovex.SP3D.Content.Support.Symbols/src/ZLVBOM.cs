/*
 * Builds a BOM designation for a ZLV part from the catalog figure number and Length1, plus the
 * occurrence's LGV type, material and surface finish. Any failed read or cast posts a warning and
 * returns an empty string.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Resources;

    [SymbolVersion("1.0.0.0")]
    public class ZLVBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        /// <summary>
        /// The designation is assigned only after every read succeeds, so a failure never returns a
        /// partial string.
        /// </summary>
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string bomDescription = "";

            try
            {
                Part oPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];

                string FigureNo = ((PropertyValueString)((BusinessObject)oPart).GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;

                // Length1 comes from the catalog part, not from the placed occurrence.
                double length1 = (double)((PropertyValueDouble)((BusinessObject)oPart).GetPropertyValue("IJUAhsLength1", "Length1")).PropValue.Value;
                int materialType = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWZNMaterial", "MaterialType")).PropValue;
                int iSurfaceFinish = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNFinish", "SurfaceFinish")).PropValue;
                int lgvtype = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWLGV", "ULGV")).PropValue;

                // Example: figure number F, LGV type 3, Length1 0.12, material 2 and finish 1 give
                // "F 03.120-2.1"; values of 1000 or more after scaling print extra digits.
                bomDescription = FigureNo + " " + lgvtype.ToString("00") + "." + (length1 * 1000).ToString("000") + "-" + materialType + "." + iSurfaceFinish;

            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(408, "Error in BOMDescription of ZLVBOM.cs."));
            }
            return bomDescription;
        }

    }
}
