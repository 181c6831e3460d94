/*
 * Builds a bill-of-materials description for a hanger from the figure number and size on its
 * catalog part and the rod diameter and total travel on the support or component, returning an
 * empty string with an error message when any lookup fails.
 */
using System;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    [SymbolVersion("1.0.0.0")]
    public class ConstantBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        /// <summary>
        /// For example, figure "F", size 3, travel 0.05 and rod diameter 0.012 give "F 03.050.12".
        /// </summary>
        public string BOMDescription(BusinessObject supportOrComponent)
        {
            string BOMDescription = "";
            Part partInfo;
            try
            {
                // Takes the first object on the "madeFrom" relationship, and an empty list throws
                // into the catch.
                partInfo = (Part)supportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];
                var figureNumber = ((PropertyValueString)((BusinessObject)partInfo).GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;
                // A missing value throws here, and the catch turns any failure into an empty
                // description and a to-do error.
                var rodDiameter = (double)((PropertyValueDouble)supportOrComponent.GetPropertyValue("IJUAhsRodDiameter", "RodDiameter")).PropValue.Value;
                // Size is stored as text, so a non-numeric value fails this conversion.
                var size = Convert.ToInt32(((PropertyValueString)((BusinessObject)partInfo).GetPropertyValue("IJUAhsSize", "Size")).PropValue);
                var totalTravel = (double)((PropertyValueDouble)supportOrComponent.GetPropertyValue("IJUAhsTotalTravel", "TotalTravel")).PropValue.Value;

                // Travel and rod diameter are multiplied by 1000 and zero-padded to three and two
                // digits.
                BOMDescription = figureNumber + " " + size.ToString("00") + "." + (totalTravel * 1000).ToString("000") + "." + (rodDiameter * 1000).ToString("00");

            }
            catch
            {
                // The error goes into the inherited message property instead of being rethrown.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(407, "Error in BOMDescription of ConstantBOM.cs"));
                return "";
            }
            return BOMDescription;
        }
    }
}
