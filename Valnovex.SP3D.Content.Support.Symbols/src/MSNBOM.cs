/*
 * Builds a bill-of-materials description for a support or component from property values on the
 * object and on the part it is made from. The values are joined into a dotted code that starts
 * with "MSN". If any read fails, the description is empty and a to-do list message is recorded
 * instead of throwing.
 */
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using ICustomHgrBOMDescription = Valnovex.SP3D.Support.Middle.ICustomHgrBOMDescription;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    [SymbolVersion("1.0.0.0")]
    public class MSNBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        /// <summary>
		/// This function allows to customize the BOM description of the support or component
		/// </summary>
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string strDescription = "";

            try
            {
                // The nominal diameter is read from the first target of the madeFrom relationship,
                // not from the support itself.
                Part objPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];

                int codelistMaterialType = ((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNMaterial", "MaterialType")).PropValue;
                double dblNominalLoad = (double)((PropertyValueDouble)oSupportOrComponent.GetPropertyValue("IJUAhsWNominalLoad", "NominalLoad")).PropValue.Value;
                double dblSpan = (double)((PropertyValueDouble)oSupportOrComponent.GetPropertyValue("IJUAhsWSpan", "Span")).PropValue.Value;
                double dblNominalDiameter = (double)((PropertyValueDouble)((BusinessObject)objPart).GetPropertyValue("IJHgrDiameterSelection", "NDFrom")).PropValue.Value;
                int codelistSurfaceFinish = ((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNFinish", "SurfaceFinish")).PropValue;
                int codelistULGVMSN = ((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJUAhsWLGV_MSN", "ULGVMSN")).PropValue;

                // Example: diameter 50, load 2000, span 0.5, ULGVMSN 3, material 1, finish 2 gives
                // "MSN 0050.002.500.003-1.2". The span uses default formatting, so fractional
                // millimetres keep their decimals.
                strDescription = "MSN " + dblNominalDiameter.ToString("0000") + "." + (dblNominalLoad / 1000).ToString("000") + "." + dblSpan * 1000 + "." + codelistULGVMSN.ToString("000") + "-" + codelistMaterialType + "." + codelistSurfaceFinish;
            }
            catch
            {
                // Sets the inherited message, and strDescription stays empty.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.General, SmartPartLocalizer.GetString(408, "Error in BOMDescription of MSNBOM.cs."));
            }

            return strDescription;
        }
    }
}
