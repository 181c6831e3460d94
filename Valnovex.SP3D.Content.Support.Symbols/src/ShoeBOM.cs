/*
 * Composes a pipe shoe's bill-of-material text from the catalog part and the support occurrence.
 * The text joins the figure number, the nominal pipe diameter and shoe height in millimetres, the
 * material type and the surface finish. Any failure yields an empty string together with a to-do
 * message.
 */
using System;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;


namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// ShoeBOM is a derived SmartPart class that builds the BOM description of a pipe shoe.
    /// </summary>
    [Valnovex.SP3D.Common.Middle.Services.SymbolVersion("1.0.0.0")]
    public class ShoeBOM : SmartPartComponentDefinition, Valnovex.SP3D.Support.Middle.ICustomHgrBOMDescription
    {
        public string BOMDescription(BusinessObject oSupportOrComponent)
        {
            string BOMDescription = "";
            try
            {
                Part oPart = (Part)oSupportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];
                string strFigureNumber = (string)((PropertyValueString)oPart.GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;
                double nomPipeDia;
                // Without the NomPipeDia interface, the diameter comes from the diameter-selection
                // NDFrom value. It is divided by 1000 when its unit type is MM, to match the meter
                // values read on the other path. For example, 100 mm becomes 0.1.
                if (oPart.SupportsInterface("IJUAhsNomPipeDia") == true)
                {
                    nomPipeDia = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsNomPipeDia", "NomPipeDia")).PropValue;
                }
                else
                {
                    nomPipeDia = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJHgrDiameterSelection", "NDFrom")).PropValue;
                    string nominalDiameterUnits = (string)((PropertyValueString)oPart.GetPropertyValue("IJHgrDiameterSelection", "NDUnitType")).PropValue;
                    if (nominalDiameterUnits.ToUpper() == "MM")
                    {
                        nomPipeDia = nomPipeDia / 1000;
                    }
                }
                double nomShoeHeight = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJUAhsNomShoeHeight", "NomShoeHeight")).PropValue;
                double matType = 0;
                // Material type is read from the catalog part when it carries the interface,
                // otherwise from the occurrence.
                if (oPart.SupportsInterface("IJUAhsWZNMaterial") == true)

                    matType = (double)((PropertyValueCodelist)oPart.GetPropertyValue("IJUAhsWZNMaterial", "MaterialType")).PropValue;

                else
                    matType = (double)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNMaterial", "MaterialType")).PropValue;

                int surfaceFinish = (int)((PropertyValueCodelist)oSupportOrComponent.GetPropertyValue("IJOAhsWZNFinish", "SurfaceFinish")).PropValue;
                // With figure number F, diameter 0.1, height 0.05, material 2 and finish 1, this
                // gives "F.0100.050-2.1". The material is a double printed with its default
                // format, and values too large for the padding print more digits.
                BOMDescription = strFigureNumber + "." + (nomPipeDia * 1000).ToString("0000") + "." + (nomShoeHeight * 1000).ToString("000") + "-" + matType + "." + surfaceFinish;
            }
            catch
            {
                // Unlike RoutePort, this replaces any existing message, and the method returns the
                // empty string it started with.
                base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.DEBUG, SmartPartLocalizer.GetString(408, "Error in BOMDescription of ShoeBOM.cs."));
            }

            return BOMDescription;
        }
    }
}
