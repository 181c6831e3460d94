/*
 * Computes the weight and center of gravity of a spreader beam support component from its catalog
 * part and stores them on the component. It follows the "madeFrom" relationship to the part, reads
 * dry weight and the three dry CoG offsets, then passes all four to SetWeightAndCOG. Each value
 * falls back to 0.0 on its own if its read fails. Any other failure leaves a warning to-do
 * message, unless one is already set.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;

    public partial class SpreaderBeam : SmartPartComponentDefinition, ICustomWeightCG
    {
        /// <summary>
        /// Evaluating the custom Weight and CG.
        /// </summary>
        /// <param name="supportComponentBO">The support component to get the CG of.</param>
        public void EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                // Takes the first target of "madeFrom" as the catalog part; if the relationship
                // has no targets, the outer catch runs and no weight is set.
                Part partBase = (Part)supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0];
                double totalWeight;
                double xOffset;
                double yOffset;
                double zOffset;

                // Weight Defaults
                try
                {
                    // A failure in the cast or in reading the value sends control to the catch,
                    // which uses 0.0, so one missing property does not stop the others.
                    totalWeight = ((PropertyValueDouble)partBase.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    totalWeight = 0.0;
                }

                // X Offset Defaults
                try
                {
                    xOffset = ((PropertyValueDouble)partBase.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    xOffset = 0.0;
                }

                // Y Offset Defaults
                try
                {
                    yOffset = ((PropertyValueDouble)partBase.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    yOffset = 0.0;
                }

                // Z Offset Defaults
                try
                {
                    zOffset = ((PropertyValueDouble)partBase.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    zOffset = 0.0;
                }

                // Set Data
                SupportComponent supComp = (SupportComponent)supportComponentBO;
                // Values go through unchanged, e.g. DryWeight 12.5 with no DryCogZ gives (12.5, x,
                // y, 0.0).
                supComp.SetWeightAndCOG(totalWeight, xOffset, yOffset, zOffset);
            }
            catch
            {
                // An existing message is kept, not overwritten.
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(
                        ToDoMessageTypes.ToDoMessageWarning,
                        SmartPartLocalizer.GetString(23, "Error in Weight CG of SpreaderBeam"));
                }
            }
        }
    }
}
