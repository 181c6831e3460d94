/*
 * Defines a smart support part built from a plate, one planar standard port and one hole port. Its
 * inputs begin with the catalog part, and the plate, port and hole inputs follow in sequence.
 * Outputs are declared only for the "Symbolic" aspect. ConstructOutputs loads plate data, places
 * the port and the hole using rotations that build up in one shared matrix, then adds the plate at
 * the origin. EvaluateWeightCG copies dry weight and centre of gravity from the catalog part onto
 * the support component, using zero for any value it cannot read.
 */
using System.Collections.Generic;
using System.Reflection;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    [SymbolVersion("1.0.0.0")]
    [Valnovex.SP3D.Common.Middle.VariableOutputs]
    // Assembly Role: A 1Std Part with 1Hole Part.
    [CacheOption(CacheOptionType.Cached)]
    public class OneStdOneHole : SmartPartComponentDefinition, ICustomWeightCG
    {
        #region Aspect Definitions
        /// <summary>
        /// The catalog part takes input index 1, which is why the plate inputs below start at index
        /// 2.
        /// </summary>
        [InputCatalogPart(1)]
        public InputCatalogPart m_PartInput;

        [Aspect("Symbolic", "Simple Physical Aspect", AspectID.SimplePhysical)]
        public AspectDefinition m_PhysicalAspect;
        #endregion

        #region Input Definitions
        public override IEnumerable<Input> AdditionalInputs
        {
            get
            {
                // Each Add call writes the index after its own inputs through the out parameter,
                // and the next call starts from it. Keep the order plate, port, hole.
                int currentIndex;
                List<Input> inputs = new List<Input>();

                // Plate Inputs
                AddPlateInputs(2, out currentIndex, inputs);

                // StandardPort(Planar) Inputs
                AddStandardPortInputs(currentIndex, 1, out currentIndex, inputs);

                // HolePort Inputs
                AddHolePortInputs(currentIndex, 1, out currentIndex, inputs);

                return inputs;
            }
        }
        #endregion

        #region Output Definition
        public override IEnumerable<OutputDefinition> AdditionalOutputs(string aspectName)
        {
            List<OutputDefinition> outputs = new List<OutputDefinition>();

            // Any aspect name other than "Symbolic" gets an empty list.
            if (aspectName == "Symbolic")
            {
                // Plate Output
                AddPlateOutputs(aspectName, outputs);

                // StandardPort(Planar) Outputs
                AddStandardPortOutputs(aspectName, 1, outputs);

                // HolePort Outputs
                AddHolePortOutputs(aspectName, 1, outputs);
            }

            return outputs;
        }
        #endregion

        #region Construct Outputs
        /// <summary>
        /// Construct the output graphics
        /// </summary>
        protected override void ConstructOutputs()
        {
            try
            {
                //Get Catalog Part
                Valnovex.SP3D.ReferenceData.Middle.Part catalogPart = (Valnovex.SP3D.ReferenceData.Middle.Part)this.m_PartInput.Value;

                #region Port Creation
                // These counts must match the 1 passed in AdditionalInputs and AdditionalOutputs,
                // because outputs are stored under the declared names Port1 and Hole1.
                int nPorts = 1;
                int nHole = 1;

                SmartPartComponentDefinition.PlateInputs plateData = LoadPlateData(2);
                SmartPartComponentDefinition.StandardPortInputs[] portData = LoadStandardPortData(24, nPorts);

                // The matrix is not reset between the port loop and the hole loop, so the hole's
                // rotations are applied on top of the port's. It is reset only before the plate is
                // added.
                Matrix4X4 m = new Matrix4X4();
                double holeOffset = 0;

                for (int i = 0; i < nPorts; i++)
                {
                    // With nPorts = 1, i is only ever 0, so holeOffset stays 0 and the port's z is
                    // just ZOffset.
                    if (i > 0)
                    {
                        holeOffset = plateData.thickness1;
                    }
                    m.Rotate(portData[i].Rotx, new Vector(1, 0, 0));
                    m.Rotate(portData[i].Roty, new Vector(0, 1, 0));
                    m.Rotate(portData[i].Rotz, new Vector(0, 0, 1));

                    // X and Y are the plate centre plus offsets, e.g. width1 0.2 and length1 0.1
                    // with zero offsets give (0.1, 0.05). The two vectors come from matrix entries
                    // 0–2 and 8–10.
                    Port portPar = new Port(base.OccurrenceConnection, catalogPart, "Port" + (i + 1),
                                    new Position(plateData.width1 / 2 + portData[i].XOffset, plateData.length1 / 2 + portData[i].YOffset, holeOffset + portData[i].ZOffset),
                                    new Vector(m.GetIndexValue(0), m.GetIndexValue(1), m.GetIndexValue(2)),
                                    new Vector(m.GetIndexValue(8), m.GetIndexValue(9), m.GetIndexValue(10)));

                    // Set the output
                    m_PhysicalAspect.Outputs["Port" + (i + 1)] = portPar;
                }
                #endregion

                SmartPartComponentDefinition.HolePortInputs[] holeData = LoadHolePortData(30, nHole);

                for (int i = 0; i < nHole; i++)
                {
                    if (i > 0)
                    {
                        holeOffset = plateData.thickness1;
                    }
                    m.Rotate(holeData[i].Rotx, new Vector(1, 0, 0));
                    m.Rotate(holeData[i].Roty, new Vector(0, 1, 0));
                    m.Rotate(holeData[i].Rotz, new Vector(0, 0, 1));
                    // Unlike the port, X and Y are taken directly from PosX/PosY, and z is half
                    // the thickness plus Size, e.g. thickness1 0.02 and Size 0.01 give z = 0.02.
                    // The vectors read the matrix entries in the order 0, 2, 1 and 8, 10, 9.
                    Port holePort = new Port(base.OccurrenceConnection, catalogPart, "Hole" + (i + 1),
                                    new Position(holeData[i].PosX, holeData[i].PosY, plateData.thickness1 / 2 + holeData[i].Size),
                                    new Vector(m.GetIndexValue(0), m.GetIndexValue(2), m.GetIndexValue(1)),
                                    new Vector(m.GetIndexValue(8), m.GetIndexValue(10), m.GetIndexValue(9)));
                    m_PhysicalAspect.Outputs["Hole" + (i + 1)] = holePort;
                }

                // Plate Creation
                m.SetIdentity();
                // Translating by a zero vector leaves the identity, so the plate is placed at the
                // local origin.
                m.Translate(new Vector(0, 0, 0));
                AddPlate(plateData, m, m_PhysicalAspect.Outputs, "Plate");
            }
            catch
            {
                // The exception is swallowed and only the first message is kept. Outputs already
                // set before the failure stay in place.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(4, "Error in ConstructOutputs of OneStdOneHole"));
                }
            }
        }
        #endregion

        #region ICustomWeightCG Members
        public void EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                // The first target of the madeFrom relationship is used. If it is missing or not a
                // Part, the outer catch records a warning and no weight is set.
                Valnovex.SP3D.ReferenceData.Middle.Part partBo1 = (Valnovex.SP3D.ReferenceData.Middle.Part)(supportComponentBO.GetRelationship("madeFrom", "part")).TargetObjects[0];

                double weight = 0;
                try
                {
                    // Each property is read in its own try, so one missing value falls back to 0
                    // without discarding the others.
                    weight = (double)((PropertyValueDouble)partBo1.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    weight = 0;
                }

                double xCG = 0;
                try
                {
                    xCG = (double)((PropertyValueDouble)partBo1.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    xCG = 0;
                }

                double yCG = 0;
                try
                {
                    yCG = (double)((PropertyValueDouble)partBo1.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    yCG = 0;
                }

                double zCG = 0;
                try
                {
                    zCG = (double)((PropertyValueDouble)partBo1.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    zCG = 0;
                }

                // If the object is not a SupportComponent, this cast throws and the outer handler
                // runs.
                SupportComponent supportComponent = (SupportComponent)supportComponentBO;
                supportComponent.SetWeightAndCOG(weight, xCG, yCG, zCG);
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    // A warning rather than an error is raised here, and it does not replace an
                    // existing message.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(23, "Error in Weight CG of OneStdOneHole"));
                }
            }
        }
        #endregion
    }
}
