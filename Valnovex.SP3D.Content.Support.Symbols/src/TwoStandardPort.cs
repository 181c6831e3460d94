/*
 * Defines a support symbol made of one plate carrying two standard ports. The input and output
 * lists are built with the base helpers for a two-port count. ConstructOutputs then loads the
 * plate and port data, places each port relative to the plate centre, and adds the plate to the
 * physical aspect. EvaluateWeightCG copies the catalog dry weight and centre of gravity onto the
 * support component. Failures in either method become a to-do message instead of an exception.
 */
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using System.Collections.Generic;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    [CacheOption(CacheOptionType.Cacheable)]
    [VariableOutputs]
    [SymbolVersion("1.0.0.0")]
    public class TwoStandardPort : SmartPartComponentDefinition, ICustomWeightCG
    {
        [InputCatalogPart(1)]
        public InputCatalogPart m_PartInput;

        [Aspect("Symbolic", "Simple Physical Aspect", AspectID.SimplePhysical)]
        public AspectDefinition m_PhysicalAspect;

        public override IEnumerable<Input> AdditionalInputs
        {
            get
            {
                int iProperty_index;
                List<Input> inputList = new List<Input>();
                // The port count of 2 is set separately here, in AdditionalOutputs and in
                // ConstructOutputs, so all three must be changed together.
                int CorrNoPorts = 2;

                
                AddPlateInputs(CorrNoPorts, out iProperty_index, inputList);
                // AddPlateInputs returns the next free property index through iProperty_index, and
                // the port inputs start from it, so the plate inputs must be added first.
                AddStandardPortInputs(iProperty_index, CorrNoPorts, out iProperty_index, inputList);
                return inputList;
            }
        }
        public override IEnumerable<OutputDefinition> AdditionalOutputs(string aspectName)
        {
            List<OutputDefinition> outputs = new List<OutputDefinition>();
            #region "Outputs for Physical Aspect"

            int CorrNoPorts = 2;


            AddStandardPortOutputs(aspectName, CorrNoPorts, outputs);
            AddPlateOutputs(aspectName, outputs);
            #endregion

            return outputs;
        }

        protected override void ConstructOutputs()
        {
            try
            {
                /* Construct and initialize the symbol geometry collections (e.g. ProjectionCollection)
                    as well as the Boundary and Connection Output's graphic elements inside ConstructOutputs. */

                Part oPart;
                // The catalog part is needed as the owner of every port created below.
                oPart = (Part)m_PartInput.Value;

                int CorrNoPorts = 2;
                // 1. Load PlateInputs
                PlateInputs plate1 = LoadPlateData(2);
                // 2. Load StanadardPortInputs
                StandardPortInputs[] port = LoadStandardPortData(24, CorrNoPorts);

                // 3. Construct the Physical Aspect

                #region "Construct  Plate"
                Matrix4X4 oMat1 = new Matrix4X4();
                // Stays 0 for the first port, so Port1 sits on the plate's bottom face.
                double thickness1 = 0;
                for (int item_index = 0; item_index < CorrNoPorts; item_index++)
                {
                    double[] portOrientation = new double[6] { 0, 0, 0, 0, 0, 0 };
                // From the second port on, the z position uses the plate thickness. With a
                // thickness of 10 and a ZOffset of 0, Port1 is at z 0 and Port2 at z 10.
                if (item_index > 0)
                        thickness1 = plate1.thickness1;
                    Vector oRotVec = new Vector();
                    Vector oDirVec = new Vector();
                    // oRotVec and oDirVec are passed to RotatePort before their components are
                    // read into the port's axes.
                    RotatePort(port[item_index], oRotVec, oDirVec);
                    // x and y are measured from the plate centre. For a width of 200, a length of
                    // 100 and zero offsets, the port is at (100, 50).
                    Port portOut = new Port(OccurrenceConnection, oPart, "Port" + (item_index + 1), new Position((((plate1.width1) / 2) + port[item_index].XOffset), (((plate1.length1) / 2) + port[item_index].YOffset), (thickness1+port[item_index].ZOffset)), new Vector(oRotVec.X, oRotVec.Y, oRotVec.Z), new Vector(oDirVec.X, oDirVec.Y, oDirVec.Z));
                    
                    // Output names are Port1, Port2 and so on, built from the 1-based loop index.
                    m_PhysicalAspect.Outputs["Port" + (item_index + 1)] = portOut;
                }

                oMat1 = new Matrix4X4();
                // A zero translation keeps the plate at the symbol origin, which is the frame the
                // port positions above assume.
                oMat1.Translate(new Vector(0, 0, (0)));
                AddPlate(plate1, oMat1, m_PhysicalAspect.Outputs, "Plate");


                #endregion


            }
            catch
            {
                /* If there is an Error/Warning, create a ToDoListMessage */
                if (this.ToDoListMessage == null)
                {
                    // A message is created only if none exists yet, so an earlier message is kept.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(4, "Error in ConstructOutputs of TwoStandardPort"));
                }
            }

        }

        #region "Aspect Re-definition methods"

        #region ICustomWeightCG Members
        public void EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                Part oPart;
                // Weight data is taken from the first target of the madeFrom relationship.
                oPart = (Part)(supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0]);

                double DArea;
                try
                {
                    // Each catalog value is read in its own try, so a missing or failing property
                    // becomes 0.0 without blocking the others.
                    DArea = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    DArea = 0.0;

                }

                double DArea1;
                try
                {
                    DArea1 = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    DArea1 = 0.0;

                }

                double DArea2;
                try
                {
                    DArea2 = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    DArea2 = 0.0;

                }
                double DArea3;
                try
                {
                    DArea3 = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    DArea3 = 0.0;

                }

                SupportComponent oSupport = (SupportComponent)supportComponentBO;
                // The arguments are the dry weight followed by the X, Y and Z centre of gravity.
                oSupport.SetWeightAndCOG(DArea, DArea1, DArea2, DArea3);
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    // Unlike the construction error, this failure is reported with the information
                    // message type.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeInformation, SmartPartLocalizer.GetString(23, "Error in Weight CG of TwoStandardPort"));
                }
            }

        }
        #endregion

        #endregion
    }
}
