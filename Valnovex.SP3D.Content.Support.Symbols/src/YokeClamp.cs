/*
 * Defines a yoke-clamp support component symbol. The shared base class helpers declare its extra
 * inputs and outputs, load its dimensions and draw the clamp body. ConstructOutputs places a Route
 * port at the origin and a Pin port raised by the rod take-out, then adds the clamp geometry.
 * EvaluateWeightCG copies dry weight and centre of gravity from the catalog part, treating each
 * missing value as 0.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Collections.Generic;

    [SymbolVersion("1.0.0.0")]
    [VariableOutputs]
    [CacheOption(CacheOptionType.NonCached)]
    public class YokeClamp : SmartPartComponentDefinition, ICustomWeightCG
    {
        /// <summary>
        /// The catalog part occupies input index 1, which is why the yoke-clamp inputs start at
        /// index 2.
        /// </summary>
        [InputCatalogPart(1)]
        public InputCatalogPart m_PartInput;

        [Aspect("Symbolic", "Simple Physical Aspect", AspectID.SimplePhysical)]
        [SymbolOutput("Route", "Route")]
        [SymbolOutput("Pin", "Pin")]
        public AspectDefinition m_PhysicalAspect;

        /// <summary>
        /// Inputs are rebuilt on every get; the rotation count returned by the helper is not used
        /// by this symbol.
        /// </summary>
        public override IEnumerable<Input> AdditionalInputs
        {
            get
            {
                int rotations;

                List<Input> inputs = new List<Input>();

                AddYokeClampInputs(2, out rotations, inputs);

                return inputs;
            }
        }

        public override IEnumerable<OutputDefinition> AdditionalOutputs(string aspectName)
        {
            List<OutputDefinition> outputs = new List<OutputDefinition>();

            // Only the "Symbolic" aspect gains yoke-clamp outputs; any other aspect name gets an
            // empty list.
            if (aspectName == "Symbolic")
            {
                AddYokeClampOutputs(outputs);
            }

            return outputs;
        }
        protected override void ConstructOutputs()
        {
            try
            {
                Part oExtensionComponentPart = (Part)m_PartInput.Value;
                SP3DConnection oPartConnection = null;

                oPartConnection = OccurrenceConnection;

                // Index 2 must match the start index used in AdditionalInputs, so both read the
                // same input slots.
                SmartPartComponentDefinition.YokeClampInputs oYokeClampInputs = LoadYokeClampData(2, oExtensionComponentPart);
                // An error raised while loading the data stops construction before any port is
                // created; warnings let it continue.
                if (ToDoListMessage != null)
                    if (ToDoListMessage.Type == ToDoMessageTypes.ToDoMessageError)
                        return;

                // Route sits at the symbol origin with X as its primary direction and Z as its
                // secondary direction.
                Port oRoutePort = new Port(oPartConnection, oExtensionComponentPart, "Route", new Position(0, 0, 0),
                    new Vector(1, 0, 0), new Vector(0, 0, 1));

                m_PhysicalAspect.Outputs["Route"] = oRoutePort;


                //Pin
                Port oPinPort = new Port(oPartConnection, oExtensionComponentPart, "Pin", new Position(0, 0, oYokeClampInputs.RodTakeOut),
                    new Vector(1, 0, 0), new Vector(0, 0, 1));

                // Pin shares Route's orientation but is offset along Z by RodTakeOut, so the rod
                // attaches that distance above the route.
                m_PhysicalAspect.Outputs["Pin"] = oPinPort;

                //Pipe Clamp
                Matrix4X4 oMtxPipExt = new Matrix4X4();
                // The clamp body is drawn in the same frame as the Route port because its matrix
                // is placed at the origin.
                oMtxPipExt.Origin = new Position(0, 0, 0);
                AddYokeClamp(oYokeClampInputs, oMtxPipExt, m_PhysicalAspect.Outputs, "YokeClamp");
            }
            catch
            {
                // An earlier, more specific message is kept rather than overwritten by this
                // generic error.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(4, "Error in ConstructOutputs of YokeClamp"));
                }
            }
        }
        void ICustomWeightCG.EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                Part part = (Part)supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0];

                double weight, cogX, cogY, cogZ;
                // Each weight and centre-of-gravity property is read separately, so one missing
                // value becomes 0 without discarding the others.
                try
                {
                    weight = (double)((PropertyValueDouble)part.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    weight = 0;
                }
                try
                {
                    cogX = (double)((PropertyValueDouble)part.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    cogX = 0;
                }
                try
                {
                    cogY = (double)((PropertyValueDouble)part.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    cogY = 0;
                }
                try
                {
                    cogZ = (double)((PropertyValueDouble)part.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    cogZ = 0;
                }
                // The cast throws if the object is not a SupportComponent, which sends control to
                // the warning below.
                SupportComponent sc = (SupportComponent)supportComponentBO;
                sc.SetWeightAndCOG(weight, cogX, cogY, cogZ);
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(23, "Error in Weight CG of YokeClamp"));
                }
            }
        }

    }
}
