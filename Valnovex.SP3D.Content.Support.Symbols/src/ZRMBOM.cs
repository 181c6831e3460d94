/*
 * Builds a BOM designation for a ZRM part from the catalog figure number and the occurrence's
 * length, LGV type and surface finish. Any failed read posts a warning and returns an empty
 * string.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Resources;

    [SymbolVersion("1.0.0.0")]
    public class ZRMBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string bomDescription = "";

            try
            {
                Part oPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];

                string FigureNo = ((PropertyValueString)((BusinessObject)oPart).GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;

                // The length comes from the placed occurrence, so it reflects the length set on
                // each instance.
                double length = (double)((PropertyValueDouble)oSupportOrComponent.GetPropertyValue("IJOAHgrOccLength", "Length")).PropValue.Value;

                int iSurfaceFinish = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWZNFinish", "SurfaceFinish")).PropValue;

                int lgvtype = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWLGV", "ULGV")).PropValue;

                // Example: figure number F, LGV type 4, length 0.25 and finish 1 give "F
                // 04.0250-1"; the scaled length is rounded and padded to four digits.
                bomDescription = FigureNo + " " + lgvtype.ToString("00") + "." + (length * 1000).ToString("0000") + "-" + iSurfaceFinish;

            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(408, "Error in BOMDescription of ZRMBOM.cs."));
            }
            return bomDescription;
        }

    }
}
