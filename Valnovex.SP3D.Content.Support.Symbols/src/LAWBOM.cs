/*
 * Forms a BOM designation from the catalog part's figure number followed by the occurrence's
 * surface-finish codelist value. Any failure posts a warning and returns an empty string.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Resources;

    [SymbolVersion("1.0.0.0")]
    public class LAWBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string bomDescription = "";

            try
            {
                Part oPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];

                string FigureNo = ((PropertyValueString)((BusinessObject)oPart).GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;

                int iSurfaceFinish = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNFinish", "SurfaceFinish")).PropValue;

                // Example: figure number F with finish value 2 gives "F.2".
                bomDescription = FigureNo + "." + iSurfaceFinish;

            }
            catch
            {
                // Assignment to bomDescription happens only after both reads succeed, so this path
                // always returns "".
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(408, "Error in BOMDescription of LAWBOM.cs."));
            }
            return bomDescription;
        }

    }
}
