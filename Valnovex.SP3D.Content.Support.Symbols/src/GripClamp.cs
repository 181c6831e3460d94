using System;
using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Content.Support.Symbols;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Only Route and Hole are declared here. ConstructOutputs passes this aspect's output
    /// collection to AddGripClamp with the name GripClamp.
    /// </summary>
    [VariableOutputs]
    [SymbolVersion("1.0.0.0")]
    [CacheOption(CacheOptionType.Cached)]
    public class GripClamp : SmartPartComponentDefinition, ICustomWeightCG
    {
        /// <summary>
        /// Input 1 is the catalog part, and every numeric input in AdditionalInputs is numbered
        /// after it.
        /// </summary>
        [InputCatalogPart(1)]
        public InputCatalogPart m_PartInput;

        [Aspect("Symbolic", "Simple Physical Aspect", AspectID.SimplePhysical)]
        [SymbolOutput("Route", "Route")]
        [SymbolOutput("Hole", "Hole")]
        public AspectDefinition m_Symbolic ;

        /// <summary>
        /// Numbers the thirteen dimension inputs 2 to 14 in listing order. Diameter1 takes 2 from
        /// the initial value and each later entry pre-increments, so Thickness2 ends at 14. Each
        /// input defaults to 0. Inserting an entry renumbers every input after it.
        /// </summary>
        public override IEnumerable<Input> AdditionalInputs
        {
            get
            {
                List<Input> inputs = new List<Input>();
                int count = 2;
                int inputNumber = count;
                inputs.Add(new InputDouble(inputNumber, "Diameter1", "Diameter1", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Height1", "Height1", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Height2", "Height2", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "RodDiameter", "RodDiameter", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Angle1", "Angle1", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Angle2", "Angle2", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Offset1", "Offset1", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Offset2", "Offset2", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Offset3", "Offset3", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Width1", "Width1", 0,false));
                inputs.Add(new InputDouble(++inputNumber, "Thickness1", "Thickness1", 0, false));
                inputs.Add(new InputDouble(++inputNumber, "Width2", "Width2",0 ,false));
                inputs.Add(new InputDouble(++inputNumber, "Thickness2", "Thickness2",0,false));

                return inputs;
            }
        }

        protected override void ConstructOutputs()
        {
            try
            {
                // Symbol definition logic to create geometry and ports for ISupportComponent goes here
                // You can use this procedure to update the geometry and/or ports 
                // based on user input values
                Part oPart = (Part)m_PartInput.Value;



                SP3DConnection oConnectionObject = null;
                oConnectionObject = this.OccurrenceConnection;


                // This is the same starting number, 2, that AdditionalInputs gives its first
                // dimension.
                int count = 2;

                int numberOfInputs;
                GripClampInputs gCInfo = LoadGripclampData(count, out numberOfInputs);


                // If an error-type message is already set at this point, no ports or geometry are
                // produced. A warning, or no message at all, lets construction continue.
                if(ToDoListMessage !=null)
                    if (ToDoListMessage.Type == ToDoMessageTypes.ToDoMessageError)
                        return;

                Port port = new Port(OccurrenceConnection, oPart, "Route", new Position(0, 0, 0), new Vector(1, 0, 0), new Vector(0, 0, 1));
                m_Symbolic.Outputs["Route"] = port;

                // Hole sits on the z axis at Height1 minus Offset3; for example, Height1 0.12 and
                // Offset3 0.02 give z 0.10. Its first direction is y, whereas Route's is x.
                Port port2 = new Port(OccurrenceConnection, oPart, "Hole", new Position(0, 0, gCInfo.Height1 - gCInfo.Offset3), new Vector(0, 1, 0), new Vector(0, 0, 1));
                m_Symbolic.Outputs["Hole"] = port2;


                // A newly constructed matrix is passed with no rotation or translation applied, so
                // the clamp is placed in the symbol's own coordinates, with Route at the origin.
                AddGripClamp(gCInfo, new Matrix4X4(), m_Symbolic.Outputs, "GripClamp");



            }
            catch
            {
                // If there is an error, display a message with the error string
                if (ToDoListMessage == null)
                {
                    // This message is set only when none exists, so a message raised earlier is
                    // kept in place of this generic error.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(4,
                        "Error in ConstructOutputs of GripClamp."));
                }
            }
        }

        #region ICustomWeightCG Members

        /// <summary>
        /// Copies the dry weight and the three dry centre-of-gravity coordinates from the first
        /// related catalog part onto the occurrence. Each value is read in its own try, so a
        /// missing or non-double property becomes 0 without discarding the others. For example, a
        /// part with DryWeight but no DryCogZ reports that weight with z 0.
        /// </summary>
        void ICustomWeightCG.EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                Valnovex.SP3D.ReferenceData.Middle.Part oCatalogPart = (Valnovex.SP3D.ReferenceData.Middle.Part)supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0];

                double mass;
                try
                {
                    mass = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    mass = 0;
                }
                double cogX;
                try
                {
                    cogX = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    cogX = 0;
                }
                double cogY;
                try
                {
                    cogY = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    cogY = 0;
                }

                double cogZ;
                try
                {
                    cogZ = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    cogZ = 0;
                }

                SupportComponent supportOccurrence = (SupportComponent)supportComponentBO;
                supportOccurrence.SetWeightAndCOG(mass, cogX, cogY, cogZ);
            }
            catch
            {
                // Reached when the relationship lookup, the cast to SupportComponent or
                // SetWeightAndCOG fails. As in ConstructOutputs, any existing message is kept.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(23,
                    "Error in Weight CG of GripClamp"));
                }
            }
        }

        #endregion
    }


    /// <summary>
    /// This class supplies only a BOM description and declares no inputs or outputs here.
    /// </summary>
    [SymbolVersion("1.0.0.0")]
    public class ZZFBOM : SmartPartComponentDefinition, ICustomHgrBOMDescription
    {
        /// <summary>
        /// Joins FigureNumber, the occurrence length in thousandths padded to four digits, and the
        /// integer Size with dots, then appends -37.2. For example, Length 0.25 and Size "12" give
        /// "&lt;figure&gt;.0250.12-37.2". A missing Length becomes 0 and prints 0000, while a
        /// length of 10 or more prints five digits.
        /// </summary>
        public string BOMDescription(BusinessObject supportOrComponent)
        {
            string strBOMDesc="";

            try
            {
                Part oPart = (Part)supportOrComponent.GetRelationship("madeFrom", "part").TargetObjects[0];
                string oSize = ((PropertyValueString)oPart.GetPropertyValue("IJUAhsFigureNumber", "FigureNumber")).PropValue;
                double oLength;
                try
                {
                    oLength = (double)((PropertyValueDouble)supportOrComponent.GetPropertyValue("IJOAHgrOccLength", "Length")).PropValue.Value;
                }
                catch
                {
                    oLength = 0;
                }
                // Size is stored as a string. A value that does not parse as an integer throws,
                // and the catch then returns an empty description.
                int oThreadSize = Convert.ToInt32(((PropertyValueString)oPart.GetPropertyValue("IJUAhsSize", "Size")).PropValue);


                strBOMDesc = oSize+ "." + (oLength * 1000).ToString("0000") + "." + oThreadSize.ToString() + "-37.2";

            }
            catch
            {
                // Unlike the other handlers, this one replaces any existing message.
                ToDoListMessage =
                    new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(407,
                    "Error in BOMDescription of ZZFBOM.cs"));
                    
                return "";
            }
            return strBOMDesc;
               
        }
    }

}
