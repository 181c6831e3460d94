/*
 * Builds the physical aspect of a support part that sits along a pipe: a Route port placed
 * relative to the pipe centerline, two attachment ports and a plate. AdditionalInputs and
 * AdditionalOutputs declare plate inputs, route port inputs, two standard ports and an IsConcave
 * value, in that order. ConstructOutputs reads these inputs back by index, so each index passed to
 * a Load call must follow that order. The Route port offsets are worked out first because the
 * optional plate-length change they cause moves the attachment ports and the plate.
 * EvaluateWeightCG separately copies the catalog dry weight and center of gravity onto the
 * component.
 */
using System;
using System.Collections.Generic;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
	/// <summary>
	/// Part or assembly to be attached along Pipe.
	/// </summary>
	[Valnovex.SP3D.Common.Middle.VariableOutputs]
	[Valnovex.SP3D.Common.Middle.Services.SymbolVersion("1.0.0.0")]
	[Valnovex.SP3D.Common.Middle.CacheOption(Valnovex.SP3D.Common.Middle.CacheOptionType.Generic)]
	public class RoutePort : SmartPartComponentDefinition, Valnovex.SP3D.Common.Middle.Services.ICustomWeightCG
	{
		#region Input
		[Valnovex.SP3D.Common.Middle.InputCatalogPart(1)]
		public Valnovex.SP3D.Common.Middle.InputCatalogPart m_PartInput;
		#endregion

		#region Aspects and Output Ports
		[Valnovex.SP3D.Common.Middle.Aspect("Symbolic", "Simple Physical Aspect", Valnovex.SP3D.Common.Middle.AspectID.SimplePhysical)]
		public Valnovex.SP3D.Common.Middle.AspectDefinition m_PhysicalAspect;
		#endregion

        public override IEnumerable<Input> AdditionalInputs
		{
			get
			{
                int inputIndex;

                List<Valnovex.SP3D.Common.Middle.Input> inputs = new List<Input>();

				// Index 1 belongs to the catalog part input, so the added inputs start at 2. Each
				// Add call returns the next free index through inputIndex, which chains the groups
				// without gaps.
				AddPlateInputs(2, out inputIndex, inputs);
                AddRoutePortInputs(inputIndex, out inputIndex, inputs);
                AddStandardPortInputs(inputIndex, 2, out inputIndex, inputs);

                inputs.Add(new InputDouble(inputIndex, "IsConcave", "IsConcave", 1, true));
				return inputs;
			}
		}

		public override IEnumerable<OutputDefinition> AdditionalOutputs(string aspectName)
		{
            List<OutputDefinition> outputs = new List<OutputDefinition>();

            AddPlateOutputs(aspectName, outputs);
            AddRoutePortOutputs(aspectName, outputs);
            // The count 2 here must match the count passed to AddStandardPortInputs and the
            // nPlateCount loop in ConstructOutputs, so each Port output has a declaration.
            AddStandardPortOutputs(aspectName, 2, outputs);

            return outputs;
		}

		protected override void ConstructOutputs()
		{
			try
			{
                Part oPart = (Part)m_PartInput.Value;
                int nPlateCount = 2;
                SmartPartComponentDefinition.PlateInputs oPlateInputs = LoadPlateData(2);
                SmartPartComponentDefinition.RoutePortInputs oRoutePortPhysical = LoadRoutePortData(24);
                SmartPartComponentDefinition.StandardPortInputs[] oAttachmentPhysical = LoadStandardPortData(29, nPlateCount);

                // The double input is truncated to int before being stored on the plate data.
                oPlateInputs.isconcave = (int)base.GetDoubleInputValue(41);

                Matrix4X4 oRotationMatrix = new Matrix4X4();
                double zOffset = 0;

                double dZOffsetFromPipeCL;
                double dYOffsetFromPipeCL;

                // The catalog codelist turns the numeric RPAdjustPlateLength value into its
                // display name, which is later compared with "YES".
                PropertyValueCodelist aPropVal = ((PropertyValueCodelist)oPart.GetPropertyValue("IJUAhsRoutePort", "RPAdjustPlateLength"));
                var aCodeList = aPropVal.PropertyInfo.CodeListInfo.GetCodelistItem((int)oRoutePortPhysical.RPAdjustPlateLength);
                string adjustPlateLength = aCodeList.DisplayName;

                if (oRoutePortPhysical.RPOffsetfromPipeCL != 0f)
                {
                    // A negative offset is shifted by the plate thickness, so it is measured from
                    // the other face of the plate.
                    if (oRoutePortPhysical.RPOffsetfromPipeCL < 0)
                    {
                        dZOffsetFromPipeCL = oRoutePortPhysical.RPOffsetfromPipeCL + oPlateInputs.thickness1;
                    }
                    else
                    {
                        dZOffsetFromPipeCL = oRoutePortPhysical.RPOffsetfromPipeCL;
                    }
                    // Once the Z offset passes the pipe radius, the Y offset is capped at the
                    // radius.
                    if (dZOffsetFromPipeCL > oRoutePortPhysical.RPDiameter / 2)
                    {
                        dYOffsetFromPipeCL = oRoutePortPhysical.RPDiameter / 2;
                    }
                    else
                    {
                        // This is the gap between the bottom of the pipe and the chord at that
                        // offset. With diameter 0.2 and offset 0.06: 0.1 - sqrt(0.01 - 0.0036) =
                        // 0.1 - 0.08 = 0.02. The raw RPOffsetfromPipeCL is used here rather than
                        // dZOffsetFromPipeCL. Math.Abs keeps Sqrt from getting a negative argument
                        // when the offset exceeds the radius.
                        dYOffsetFromPipeCL = (oRoutePortPhysical.RPDiameter / 2 - Math.Sqrt(Math.Abs((0.5 * oRoutePortPhysical.RPDiameter) * (0.5 * oRoutePortPhysical.RPDiameter) - oRoutePortPhysical.RPOffsetfromPipeCL * oRoutePortPhysical.RPOffsetfromPipeCL)));
                    }

                }
                else
                {
                    // With no offset, the Route port sits at mid-thickness of the plate and at the
                    // bottom of the pipe.
                    dZOffsetFromPipeCL = oPlateInputs.thickness1 / 2;
                    dYOffsetFromPipeCL = 0.0;
                }

                oRoutePortPhysical.XOffset = oPlateInputs.width1 / 2 + oRoutePortPhysical.RPOffsetAlongPipeCL;
                // Continuing the example, -0.1 + 0.02 gives a YOffset of -0.08.
                oRoutePortPhysical.YOffset = -oRoutePortPhysical.RPDiameter / 2 + dYOffsetFromPipeCL;
                oRoutePortPhysical.ZOffset = dZOffsetFromPipeCL;

                // The plate is lengthened by the Y offset only when there is an offset along the
                // pipe and the codelist says YES. This changes length1 before the ports and the
                // plate below use it.
                if (oRoutePortPhysical.RPOffsetAlongPipeCL != 0f)
                {
                    if (adjustPlateLength.Equals("YES", StringComparison.OrdinalIgnoreCase))
                        oPlateInputs.length1 = oPlateInputs.length1 + dYOffsetFromPipeCL;
                }

                Port oRouteOutput = null;

                // Each denominator is cos² + sin² = 1, so the secondary axis is (0, cos θ, sin θ)
                // with θ in radians. For example, θ = π/2 gives (0, 0, 1).
                if (oRoutePortPhysical.RPRotationAroundPipe != 0f)
                    oRouteOutput = new Port(OccurrenceConnection, oPart, "Route", new Position(oRoutePortPhysical.XOffset, oRoutePortPhysical.YOffset, oRoutePortPhysical.ZOffset),
                                            new Vector(1, 0, 0), new Vector(0, Math.Cos(oRoutePortPhysical.RPRotationAroundPipe) / (Math.Pow(Math.Cos(oRoutePortPhysical.RPRotationAroundPipe), 2) + Math.Pow(Math.Sin(oRoutePortPhysical.RPRotationAroundPipe), 2)), (Math.Sin(oRoutePortPhysical.RPRotationAroundPipe) / (Math.Pow(Math.Cos(oRoutePortPhysical.RPRotationAroundPipe), 2) + Math.Pow(Math.Sin(oRoutePortPhysical.RPRotationAroundPipe), 2)))));
                else
                    oRouteOutput = new Port(OccurrenceConnection, oPart, "Route", new Position(oRoutePortPhysical.XOffset, oRoutePortPhysical.YOffset, oRoutePortPhysical.ZOffset),
                                                new Vector(1, 0, 0), new Vector(0, 1, 0));


                m_PhysicalAspect.Outputs["Route"] = oRouteOutput;
                // Create ports
                for (int i = 0; i < nPlateCount; i++)
                {
                    // The first port sits on Z = 0 and the second on the plate thickness.
                    if (i > 0)
                        zOffset = oPlateInputs.thickness1;

                    // The matrix is not reset inside the loop, so the second port's rotations are
                    // applied on top of the first port's.
                    oRotationMatrix.Rotate(oAttachmentPhysical[i].Rotx, new Vector(1, 0, 0));
                    oRotationMatrix.Rotate(oAttachmentPhysical[i].Roty, new Vector(0, 1, 0));
                    oRotationMatrix.Rotate(oAttachmentPhysical[i].Rotz, new Vector(0, 0, 1));

                    // Ports are centered on the plate through width1/2 and length1/2. Their axes
                    // are taken from matrix elements 0–2 and 8–10.
                    Port port = new Port(OccurrenceConnection, oPart, "Port" + (i + 1), new Position(oPlateInputs.width1 / 2 + oAttachmentPhysical[i].XOffset, oPlateInputs.length1 / 2 + oAttachmentPhysical[i].YOffset, zOffset + oAttachmentPhysical[i].ZOffset),
                        new Vector(oRotationMatrix.GetIndexValue(0), oRotationMatrix.GetIndexValue(1), oRotationMatrix.GetIndexValue(2)), new Vector(oRotationMatrix.GetIndexValue(8), oRotationMatrix.GetIndexValue(9), oRotationMatrix.GetIndexValue(10)));

                    m_PhysicalAspect.Outputs["Port" + (i + 1)] = port;
                }
                // The matrix is reset so the plate is built with no rotation or translation.
                oRotationMatrix.SetIdentity();
                oRotationMatrix.Translate(new Vector(0, 0, 0));

                //Create Plates
                AddPlate(oPlateInputs, oRotationMatrix, m_PhysicalAspect.Outputs, "Plate");

			}
			catch
			{
				// The exception is swallowed. The null check keeps any earlier message instead of
				// replacing it.
				if (base.ToDoListMessage == null)
				{
					base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ERROR, SmartPartLocalizer.GetString(4, "Error in ConstructOutputs of RoutePort"));
				}
			}
		}


        /// <summary>
        /// Weight and CG come from the catalog part reached through the madeFrom relationship, not
        /// from symbol inputs.
        /// </summary>
        public void EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                Part oPart = (Part)supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0];
                //Get CG offsets and weight..
                double weight;
                // Each value falls back to 0.0 on its own if it is missing or of another type, so
                // one absent property does not block the others.
                try
                {
                    weight = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue;
                }
                catch
                {
                    weight = 0.0;
                }

                double cog_x;
                try
                {
                    cog_x = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue;
                }
                catch
                {
                    cog_x = 0.0;
                }

                double cog_y;
                try
                {
                    cog_y = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue;
                }
                catch
                {
                    cog_y = 0.0;
                }

                double cog_z;
                try
                {
                    cog_z = (double)((PropertyValueDouble)oPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue;
                }
                catch
                {
                    cog_z = 0.0;
                }

                //Set Wt and CG..
                SupportComponent supportComponent = (SupportComponent)supportComponentBO;
                supportComponent.SetWeightAndCOG(weight, cog_x, cog_y, cog_z);
            }
            catch
            {
                // This catch covers a missing part relationship, a failed cast or a failure in
                // SetWeightAndCOG. It records only a DEBUG message.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.DEBUG, SmartPartLocalizer.GetString(23, "Error in Weight CG of RoutePort"));
                }
            }
        }


	}

}
