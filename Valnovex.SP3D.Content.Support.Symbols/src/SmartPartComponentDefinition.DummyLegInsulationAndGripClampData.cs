using System;
using System.Collections.ObjectModel;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
		/// <summary>
		/// Add DummyLeg Insulation Shape to DummyLeg
		/// </summary>
		/// <param name="dummyLegShape">Suuport connection taper dummy leg shape</param>
		/// <param name="pipeOD">PIPEDIAMETER value that the dummyleg is assosiated with</param>
		/// <param name="elbowRadius">The bend radius of the pipe which the dummyleg is assosiated with, 0 if pipe is not bend</param>
		/// <param name="offset1">OFFSET1 value of the supporting steel</param>
		/// <param name="matrix">Matrix that will be used to move the dummyleg body to correct location</param>
		/// <param name="outputs">Collects all the output graphic objects that will be placed in the model with proper representation and output port name</param>
		/// <param name="outputName">Output port name that the symbol may expose the dummyleg insualtion shape</param>
		/// <param name="fixedlength">Fixedlength user defined input for support connection taper dummy leg symbol</param>
		/// <param name="insulationThickness">User Thickness for DummyLeg Insulation</param>
		/// <param name="insulationLength">User Length for DummyLeg Insulation</param>
		public void AddDummyLegInsulationShape(DummyLegShapeInputs dummyLegShape, double pipeOD, double elbowRadius, double offset1, Matrix4X4 matrix, OutputDictionary outputs, string outputName, bool fixedlength, double insulationThickness, ref double insulationLength)
        {
            // Anything thrown while building geometry ends in the outer catch at the bottom, which
            // leaves any message already set and otherwise reports a generic error.
            try
            {
                Surface3d globalShape;
                // The empty collection is only a placeholder, because Intersect hands back its own
                // collection through the out argument.
                Collection<ICurve> curves = new Collection<ICurve>();
                GeometryIntersectionType intersectionType = default(GeometryIntersectionType);

                // Start and end Z are levels along the leg axis in local coordinates, before the
                // placement matrix is applied.
                double dummylegInsuStartZ = 0;
                double dummylegInsuEndZ = 0;
                // Geometry is built only when the thickness is non-zero and the length is at least
                // the thickness. For example, thickness 0.05 and length 0.03 skip the geometry and
                // fall to the error branch below, while thickness 0 draws nothing.
                if (!HgrCompareDoubleService.cmpdbl(insulationThickness, 0.0) && !(insulationLength < insulationThickness))
                {
                    // A leg shorter than the pipe radius, or than the elbow radius plus the pipe
                    // radius, would end inside the pipe, so its height is forced to -(elbowRadius
                    // + pipeOD). For example, pipeOD 0.2, elbowRadius 0.3 and height -0.35 give
                    // 0.35 < 0.4, so the height becomes -0.5.
                    if (Math.Abs(dummyLegShape.dummyHeight) < pipeOD / 2 || Math.Abs(dummyLegShape.dummyHeight) < (elbowRadius + (pipeOD / 2)))
                    {
                        dummyLegShape.dummyHeight = -(elbowRadius + pipeOD);
                    }
                    // This equals Math.PI, and only PI / 2 is used, as the sweep angle of the
                    // elbow revolution.
                    double PI = 4 * Math.Atan(1);
                    SymbolGeometryHelper oSGHelper = new SymbolGeometryHelper();
                    // The sign of the start level flips with fixedlength, matching the 180° turn
                    // that the elbow gets in the fixed-length case.
                    if (!fixedlength)
                    {
                        dummylegInsuStartZ = -insulationThickness;
                    }
                    else
                    {
                        dummylegInsuStartZ = insulationThickness;
                    }
                    // For a straight pipe the insulated surface is a cylinder along X with radius
                    // diameter / 2 + thickness. Its length is three times the larger leg
                    // dimension, centred on x = -offset1. For example, depth 0.1 and width 0.15
                    // give length 0.45, running from -0.225 - offset1 to 0.225 - offset1.
                    if (HgrCompareDoubleService.cmpdbl(elbowRadius, 0) == true)
                    {
                        oSGHelper = new SymbolGeometryHelper();
                        double circleyAxisPosition = Math.Max(dummyLegShape.dummyDepth, dummyLegShape.dummyWidth) * 3;

                        Circle3d pipeShape = new Circle3d(new Position(-circleyAxisPosition / 2 - offset1, 0.0, 0.0), new Vector(1.0, 0.0, 0.0), (dummyLegShape.diameter / 2) + insulationThickness);
                        Projection3d surface = new Projection3d(pipeShape, new Vector(1.0, 0.0, 0.0), circleyAxisPosition, false);

                        globalShape = surface;
                    }
                    else
                    {
                        // For an elbow, a circle of radius pipeOD / 2 + thickness in the XY plane
                        // is swept a quarter turn about a -Y axis through (-elbowRadius, 0, 0),
                        // which gives a quarter torus. With fixedlength it is turned 180° about X,
                        // so the bend moves to the opposite Z side.
                        Matrix4X4 rotationM = new Matrix4X4();
                        rotationM.SetIdentity();
                        if (fixedlength)
                        {
                            rotationM.Rotate(Math.PI, new Vector(1, 0, 0));
                        }
                        // The pipe is widened to 1 mm more than the leg, so the leg body fits
                        // inside the pipe section; for example, width 0.2 and pipeOD 0.15 give
                        // pipeOD 0.201. The length limits below use this adjusted value.
                        if (pipeOD <= dummyLegShape.dummyWidth)
                        {
                            pipeOD = dummyLegShape.dummyWidth + 0.001;
                        }
                        Revolution3d fittingRevolution = new Revolution3d(new Circle3d(new Position(0.0, 0.0, 0.0), new Vector(0.0, 0.0, 1.0), pipeOD / 2 + insulationThickness), new Vector(0.0, -1.0, 0.0), new Position(-elbowRadius, 0.0, 0.0), PI / 2, true);
                        fittingRevolution.Transform(rotationM);
                        globalShape = fittingRevolution;
                    }
                    // The length is capped so that pipe radius + elbow radius + length never
                    // passes the leg height, and because the parameter is ref the caller sees the
                    // capped value. For example, pipeOD 0.2, elbow 0.3, length 0.4 and height -0.6
                    // give 0.8 > 0.6, so the length becomes 0.2.
                    if ((pipeOD / 2) + elbowRadius + insulationLength > Math.Abs(dummyLegShape.dummyHeight))
                    {
                        insulationLength = Math.Abs(dummyLegShape.dummyHeight) - (pipeOD / 2) - elbowRadius;
                    }
                    // Round leg: the width becomes the insulated diameter, so width 0.1 with
                    // thickness 0.025 gives 0.15.
                    if (dummyLegShape.dummyShape == 1)
                    {
                        oSGHelper = new SymbolGeometryHelper();
                        dummyLegShape.dummyWidth = dummyLegShape.dummyWidth + (2 * insulationThickness);

                        Circle3d bCircle = new Circle3d(new Position(-offset1, 0.0, dummylegInsuStartZ), new Vector(0.0, 0.0, 1.0), dummyLegShape.dummyWidth / 2);
                        // This long cylinder is only a cutting tool for finding where the
                        // insulated leg meets the insulated pipe, and it is never output itself.
                        Projection3d surfaceB = new Projection3d(bCircle, new Vector(0.0, 0.0, -1.0), (3 * dummyLegShape.dummyHeight) + dummylegInsuStartZ, false);

                        // The end level lies pipe radius + elbow radius + length from the origin,
                        // on +Z when not fixed and on -Z when fixed. For example, 0.2, 0.3 and 0.2
                        // give ±0.6.
                        if (!fixedlength)
                        {
                            dummylegInsuEndZ = insulationLength + (pipeOD / 2) + elbowRadius;
                        }
                        else
                        {
                            dummylegInsuEndZ = -(insulationLength + (pipeOD / 2) + elbowRadius);
                        }

                        // If the end level still lies beyond the leg height, it becomes
                        // -dummyHeight in both orientations.
                        if ((insulationLength + (pipeOD / 2) + elbowRadius) > Math.Abs(dummyLegShape.dummyHeight))
                        {
                            dummylegInsuEndZ = -dummyLegShape.dummyHeight;
                        }
                        Circle3d bCurve = new Circle3d(new Position(-offset1, 0.0, dummylegInsuEndZ), new Vector(0.0, 0.0, 1.0), dummyLegShape.dummyWidth / 2);
                        ICurve bottomCurve = bCurve;
                        try
                        {
                            // Intersect may throw, and LINQ First throws on an empty result, so
                            // both cases reach the catch fallback. When several curves come back,
                            // the one whose centroid has the lowest Z is used.
                            globalShape.Intersect(surfaceB, out curves, out intersectionType);
                            ICurve projectionCurve;
                            if (curves.Count == 1)
                            {
                                projectionCurve = curves.First();
                            }
                            else
                            {
                                projectionCurve = curves.First();
                                for (int i = 1; i < curves.Count; i++)
                                {
                                    ICurve curve = curves[i];
                                    if (curve.Centroid.Z < projectionCurve.Centroid.Z)
                                    {
                                        projectionCurve = curve;
                                    }
                                }
                            }       
                            // The ruled surface between the end circle and the intersection curve
                            // forms the insulation sleeve, and it is placed into model position
                            // only after it has been built.
                            Ruled3d ruledsurfaceU1 = new Ruled3d(bottomCurve, projectionCurve, true);
                            ruledsurfaceU1.Transform(matrix);

                            outputs.Add(outputName + "Shape", ruledsurfaceU1);
                        }
                        catch
                        {
                            // The fallback is a straight projection of the insulated section that
                            // ignores insulationLength. With offset1 >= 0 it starts at Z =
                            // -elbowRadius and the height is reduced by the elbow radius, so
                            // height -0.6 and elbow 0.3 give start -0.3 and length -0.9. Otherwise
                            // it starts at 0 with the full height.
                            double dummyHeight;
                            double dummyElbow;
                            if (offset1 >= 0)
                            {
                                dummyHeight = dummyLegShape.dummyHeight - elbowRadius;
                                dummyElbow = elbowRadius;
                            }
                            else
                            {
                                dummyHeight = dummyLegShape.dummyHeight;
                                dummyElbow = 0;
                            }
                            Circle3d fCircle = new Circle3d(new Position(-offset1, 0.0, -dummyElbow), new Vector(0.0, 0.0, 1.0), dummyLegShape.dummyWidth / 2);
                            Projection3d surfaceF = new Projection3d(fCircle, new Vector(0.0, 0.0, -1.0), dummyHeight, true);
                            surfaceF.Transform(matrix);

                            outputs.Add(outputName + "Shape", surfaceF);
                        }
                    }
                    else if (dummyLegShape.dummyShape == 2)
                    {
                        // Box leg: a depth of zero or less falls back to the width, and then both
                        // sides grow by twice the thickness. For example, width 0.1, depth 0 and
                        // thickness 0.02 give 0.14 by 0.14.
                        if (dummyLegShape.dummyDepth <= 0)
                        {
                            dummyLegShape.dummyDepth = dummyLegShape.dummyWidth;
                        }
                        dummyLegShape.dummyDepth = dummyLegShape.dummyDepth + (2 * insulationThickness);
                        dummyLegShape.dummyWidth = dummyLegShape.dummyWidth + (2 * insulationThickness);

                        // This prism of the chamfered outline at Z = 0 is used only for the
                        // intersection below.
                        Projection3d surfaceE = new Projection3d(CreChamBoxLine(new Position(-offset1, 0.0, 0.0), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, true), new Vector(0.0, 0.0, -1.0), dummyLegShape.dummyHeight, true);
                        if (!fixedlength)
                        {
                            dummylegInsuEndZ = insulationLength + (pipeOD / 2) + elbowRadius;
                        }
                        else
                        {
                            dummylegInsuEndZ = -(insulationLength + (pipeOD / 2) + elbowRadius);
                        }

                        // Unlike the round case, the capped end level keeps the sign chosen by
                        // fixedlength.
                        if ((insulationLength + (pipeOD / 2) + elbowRadius) > Math.Abs(dummyLegShape.dummyHeight))
                        {
                            if (!fixedlength)
                            {
                                dummylegInsuEndZ = dummyLegShape.dummyHeight;
                            }
                            else
                            {
                                dummylegInsuEndZ = -dummyLegShape.dummyHeight;
                            }
                        }
                        // The end outline sits at the end level and is built with the flag set to
                        // false, unlike the cutting and fallback prisms.
                        ComplexString3d fInsuBoxLine = CreChamBoxLine(new Position(-offset1, 0.0, dummylegInsuEndZ), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, false);
                        Curve3d bottomline = fInsuBoxLine;
                        try 
                        {
                            globalShape.Intersect(surfaceE, out curves, out intersectionType);
                            ICurve projectionCurve;
                            if (curves.Count == 1)
                            {
                                projectionCurve = curves.First();
                            }
                            else
                            {
                                projectionCurve = curves.First();
                                for (int i = 1; i < curves.Count; i++)
                                {
                                    ICurve curve = curves[i];
                                    if (curve.Centroid.Z < projectionCurve.Centroid.Z)
                                    {
                                        projectionCurve = curve;
                                    }
                                }
                            }
                            // Here the intersection curve is the first edge of the ruled surface
                            // and the end outline is the second, which is the reverse of the round
                            // case.
                            Ruled3d ruledsurfaceU1 = new Ruled3d(projectionCurve, bottomline, true);
                            ruledsurfaceU1.Transform(matrix); 
                            
                            outputs.Add(outputName + "Shape", ruledsurfaceU1); 
                        }
                        catch
                        {          
                            // Same fallback as the round leg, but it projects the chamfered box
                            // outline instead of a circle.
                            double dummyHeight;
                            double dummyElbow;
                            if (offset1 >= 0)
                            {
                                dummyHeight = dummyLegShape.dummyHeight - elbowRadius;
                                dummyElbow = elbowRadius;
                            }
                            else
                            {
                                dummyHeight = dummyLegShape.dummyHeight;
                                dummyElbow = 0;
                            }
                            Projection3d surfaceF = new Projection3d(CreChamBoxLine(new Position(-offset1, 0.0, -dummyElbow), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, true), new Vector(0.0, 0.0, -1.0), dummyHeight, true);
                            surfaceF.Transform(matrix);

                            outputs.Add(outputName + "Shape", surfaceF);
                        }
                    }
                    else if (dummyLegShape.dummyShape == 3)
                    {
                        // Shape 3 only raises an error. A dummyShape outside 1 to 3 produces
                        // neither geometry nor a message.
                        base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(351, "DummyLeg shape cannot be created for standard steel"));
                    }
                }
                else if (insulationLength < insulationThickness)
                {
                    // This is reached only when the guard above fails because the length is
                    // shorter than the thickness, and not merely because the thickness is zero.
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(436, "Insulation Length canot be less than insulation thickness"));
                }
            }
            catch
            {
                // A message set earlier, such as the shape 3 or length error, is kept in
                // preference to this generic one.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(346, "Error in AddDummyLegShape"));
                }
            }
        }

        /// <summary>
		/// This methoed load inputs from catalog values and return spreaderBeaminput structure member.
		/// </summary>
		/// <param name="startIndex"> Inputindex</param>
		public SpreaderBeamInputs LoadSpreaderBeamData(int startIndex)
        {
            // Forty-eight consecutive inputs are read, from startIndex to startIndex + 47. Each
            // startIndex = startIndex + 1 argument moves the index forward before its read, so the
            // order of these assignments must match the input order exactly.
            SpreaderBeamInputs spreaderBeamInput = new SpreaderBeamInputs();
            try
            {
                spreaderBeamInput.Diameter1 = GetDoubleorDefaultValue(startIndex);
                spreaderBeamInput.ShoeHeight = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                // Convert.ToInt32 rounds half values to the nearest even number, so 2.5 gives 2
                // and 3.5 gives 4.
                spreaderBeamInput.TopPlacementType = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotPlacementType = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopAtt = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.MiddleAtt = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MiddleShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.BottomAtt = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BottomShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.TopCon = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopConShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.MiddleCon = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MidConShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.BottomCon = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotConShape = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.TopOffsetDef = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopOff1 = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.TopOff2 = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.BotOffsetDef = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BottomOff1 = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.BottomOff2 = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.MiddleOffsetDef = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MiddleOff = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.TopAtt1Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MidAtt1Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotAtt1Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopAtt2Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MidAtt2Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotAtt2Orient = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopCon1Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.TopCon2Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MidCon1Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.MidCon2Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotCon1Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.BotCon2Rot = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.Length = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SteelName = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SteelType = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SteelStandard = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SteelAngle = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SteelCpoint = Convert.ToInt32(GetDoubleorDefaultValue(startIndex = startIndex + 1));
                spreaderBeamInput.Stiffener = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.Multi1Qty = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.Multi1LocateBy = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.Multi1Location = GetDoubleorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.SpreaderBeamEndPlate = GetStringeorDefaultValue(startIndex = startIndex + 1);
                spreaderBeamInput.EndPlateVerticalOffset = GetDoubleorDefaultValue(startIndex = startIndex + 1);

                // Unlike LoadGripclampData, the next free index is not passed back, so the caller
                // must know the block is 48 inputs long.
                return spreaderBeamInput;
            }
            catch
            {
                // On failure the partly filled structure is still returned, and fields after the
                // failing input keep their default values.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(427, "Error in LoadSpreaderBeamData"));
                }
                return spreaderBeamInput;
            }
        }

        /// <summary>
        /// This method update all member of Gripclamp input structure from default value or from input UI values
        /// </summary>
        /// <param name="startIndex"> Input start Index</param>
        /// <param name="endIndex"> Input ending Index</param>
        public GripClampInputs LoadGripclampData(int startIndex, out int endIndex)
        {
            // Thirteen inputs are read from startIndex to startIndex + 12, using
            // GetDoubleInputValue rather than the default-value readers used for the spreader
            // beam.
            GripClampInputs gripclampInput = new GripClampInputs();
            try
            {
                gripclampInput.Diameter1 = GetDoubleInputValue(startIndex);
                gripclampInput.Height1 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Height2 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.RodDiameter = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Angle1 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Angle2 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Offset1 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Offset2 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Offset3 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Width1 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Thickness1 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Width2 = GetDoubleInputValue(startIndex = startIndex + 1);
                gripclampInput.Thickness2 = GetDoubleInputValue(startIndex = startIndex + 1);

            }
            catch
            {
                // The fields read before the failure keep their values, and the rest stay at their
                // defaults.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(447, "Error occured in LoadGripclampData Method."));
                }
            }
            // endIndex is the last index read, not the next free one. A start of 10 reads inputs
            // 10 to 22 and returns 22, so the caller adds 1 to continue. After a failure it is the
            // index whose read failed.
            endIndex = startIndex;
            return gripclampInput;
        }
    }
}
