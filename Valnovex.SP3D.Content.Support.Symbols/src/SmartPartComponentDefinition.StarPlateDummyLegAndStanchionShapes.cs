using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    ///     Represents the support symbol definition for SmartPart Shape class
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        ///          Adds star plate shape with rotation
        /// </summary>
        /// <param name="plate">Plate</param>
        /// <param name="outputs">Outputs</param>
        /// <param name="matrix">Matrix4X4</param>
        /// <param name="centerDiameter">Center diameter</param>
        /// <param name="plateNumber">Plate number</param>
        /// <param name="degPlateAngle">Degree plate angle</param>
        /// <param name="outputName">Output name</param>
        /// <param name="name">Name</param>
        public void StarPlateShape(PlateInputs plate, OutputDictionary outputs, Matrix4X4 matrix, double centerDiameter, int plateNumber, double degPlateAngle, string outputName, string name = "None")
        {
            // Any exception while building a plate stops the loop, so plates already added stay in
            // outputs and the rest are skipped.
            try
            {
                // Each plate is placed at this radius from the centre along local Y, so its inner
                // edge lies on the centre diameter.
                double r = centerDiameter / 2;
                Matrix4X4 matrix1;
                // Plates are numbered from 1, and each output key ends in that number, e.g.
                // "…StarPlate1", "…StarPlate2". If plateNumber is zero or negative, no plate is
                // added.
                for (int i = 1; i <= plateNumber; i++)
                {
                    // The first plate takes no rotation about Y. It fixes the reference direction
                    // from which the other plates are spaced.
                    if (i == 1)
                    {
                        matrix1 = new Matrix4X4();
                        matrix1.SetIdentity();
                        // Width and thickness are halved so the plate is centred on X and Z at
                        // radius r.
                        matrix1.Translate(new Vector(-(plate.width1 / 2), r, -(plate.thickness1 / 2)));
                        // The quarter turn about X stands the plate up so its length runs outward
                        // from the centre.
                        matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0), new Position(0, 0, 0));
                        // AddPlate stores the plate in outputs under the given key. The next line
                        // reads it back by that same key to apply the caller's matrix.
                        AddPlate(plate, matrix1, outputs, outputName + "StarPlate" + i);
                        var StarPlate = (Projection3d)outputs[outputName + "StarPlate" + i];
                        // The caller's matrix is applied after the plate is already positioned in
                        // the local frame by matrix1.
                        StarPlate.Transform(matrix);
                    }
                    else
                    {
                        matrix1 = new Matrix4X4();
                        matrix1.SetIdentity();
                        matrix1.Translate(new Vector(-(plate.width1 / 2), r, -(plate.thickness1 / 2)));
                        matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0), new Position(0, 0, 0));
                        // degPlateAngle is passed to Rotate without conversion. Plate i is turned
                        // by (i - 1) times it, so with four plates and an angle of Math.PI / 2 the
                        // turns are 0, π/2, π and 3π/2.
                        matrix1.Rotate(degPlateAngle * (i - 1), new Vector(0, 1, 0), new Position(0, 0, 0));
                        AddPlate(plate, matrix1, outputs, outputName + "StarPlate" + i);
                        var StarPlate = (Projection3d)outputs[outputName + "StarPlate" + i];
                        StarPlate.Transform(matrix);
                    }
                }
            }
            catch
            {
                // This replaces any message set earlier on this instance.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(323, "Error in StarPlateShape"));
            }
        }

        /// <summary>
        /// Adding dummy leg shape
        /// </summary>
        /// <param name="dummyLegShape">dummyLegShape</param>
        /// <param name="pipeOD">pipeOD</param>
        /// <param name="elbowRadius">elbowRadius</param>
        /// <param name="offset1">offset1</param>
        /// <param name="matrix">transformation matrix</param>
        /// <param name="outputs">output dictionary</param>
        /// <param name="outputName">output name</param>
        /// <param name="fixedlength">boolean to indicate if it is a fixed length support or variable length</param>
        public void AddDummyLegShape(DummyLegShapeInputs dummyLegShape, double pipeOD, double elbowRadius, double offset1, Matrix4X4 matrix, OutputDictionary outputs, string outputName, bool fixedlength = true)
        {
            // Warnings set inside this block stay in place when a later step throws, because the
            // outer catch only fills an empty message.
            try
            {

                PlateInputs platedata = new PlateInputs();
                // The margin used when testing whether the leg width fits inside the pipe outside
                // diameter.
                const double circularCompLen = 0.001;

                double MultiLocation;
                Matrix4X4 plateMatrix;
                Collection<ICurve> ComplexStrings = new Collection<ICurve>();
                GeometryIntersectionType intCond;
                // A leg too short to clear the pipe or elbow is reset to a default negative
                // height. For example, pipeOD 0.2, elbowRadius 0.3 and height 0.35 give 0.35 <
                // 0.4, so the height becomes -0.5. With elbowRadius 0 the two tests reduce to the
                // first.
                if (Math.Abs(dummyLegShape.dummyHeight) < pipeOD / 2 || Math.Abs(dummyLegShape.dummyHeight) < elbowRadius + pipeOD / 2)
                {
                    dummyLegShape.dummyHeight = -(elbowRadius + pipeOD);
                }

                // An empty string or "No Value" means no plate, so platedata keeps its freshly
                // constructed values.
                if (!((dummyLegShape.plateShape == "No Value") || (dummyLegShape.plateShape == "")))
                {
                    //// Plate dimension
                    platedata = LoadPlateDataByQuery(dummyLegShape.plateShape);
                    // The bolt location offset within the plate. For example, pinLen 0.1,
                    // thickness 0.02 and pinDia 0.016 give 0.05 - 0.02 - 0.016 = 0.014. It is
                    // passed negated to AddPlateShapeWithBolts.
                    MultiLocation = dummyLegShape.pinLen / 2 - platedata.thickness1 - dummyLegShape.pinDia;
                    if (!fixedlength)
                    {
                        // For variable-length supports both the thickness and the bolt offset are
                        // negated, so the plate is built on the other side of the leg end.
                        platedata.thickness1 = -1 * platedata.thickness1;
                        MultiLocation = -1 * MultiLocation;
                    }

                    // includeBolts 2 adds bolts to the plate. Values 3 and 4 only add the plate
                    // and raise a warning. Any other value adds a plain plate.
                    if (dummyLegShape.includeBolts == 2)
                    {

                        plateMatrix = new Matrix4X4();
                        plateMatrix.SetIdentity();
                        // The plate sits at the end of the leg, past -dummyHeight by its own
                        // thickness. Unlike the leg shape, it is not transformed by matrix here.
                        plateMatrix.Translate(new Vector(-(offset1), 0, -dummyLegShape.dummyHeight - platedata.thickness1));

                        AddPlateShapeWithBolts(platedata, plateMatrix, outputs, outputName, dummyLegShape.BoltRow1.MultiQty, platedata.width1, dummyLegShape.BoltRow1.MultiLocateBy, dummyLegShape.BoltRow1.MultiLocation, dummyLegShape.pinDia, dummyLegShape.pinLen, dummyLegShape.BoltRow1.Offset, 90, 1, 0, false, -MultiLocation);
                    }
                    else if (dummyLegShape.includeBolts == 3 || dummyLegShape.includeBolts == 4)
                    {
                        plateMatrix = new Matrix4X4();
                        plateMatrix.SetIdentity();
                        plateMatrix.Translate(new Vector(-(offset1), -(platedata.length1 / 2), -dummyLegShape.dummyHeight - platedata.thickness1));
                        AddPlateShapeWithBolts(platedata, plateMatrix, outputs, outputName, 0, 0, 1, 0, 0, 0, 0, 0, 1, 1, false, 0);
                        // This warning is kept unless a later step sets another message.
                        this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(347, "Top plate is not available for Dummy Leg. So bolts cannot be included"));
                    }

                    else
                    {
                        plateMatrix = new Matrix4X4();
                        plateMatrix.SetIdentity();
                        // Unlike the bolted cases, the plate is also shifted by half its width so
                        // it is centred on the leg axis at -offset1.
                        plateMatrix.Translate(new Vector(-(offset1) - platedata.width1 / 2, -(platedata.length1 / 2), -dummyLegShape.dummyHeight - platedata.thickness1));
                        AddPlate(platedata, plateMatrix, outputs, outputName);
                    }
                }

                Surface3d surface;
                // With no elbow, a straight pipe barrel along X serves as the surface the leg is
                // cut against.
                if (elbowRadius == 0)
                {
                    // The barrel is three times the larger leg cross-section dimension and centred
                    // on -offset1. For example, depth 0.1 and width 0.15 give length 0.45,
                    // starting at -0.225 - offset1.
                    double dummyLength = Math.Max(dummyLegShape.dummyDepth, dummyLegShape.dummyWidth) * 3;
                    Circle3d circle = new Circle3d(new Position(-dummyLength / 2 - offset1, 0, 0), new Vector(1, 0, 0), dummyLegShape.diameter / 2);
                    Projection3d barrel1 = new Projection3d(circle, new Vector(1, 0, 0), dummyLength, false);
                    surface = barrel1;
                }
                else
                {
                    Matrix4X4 elbowMatrix = new Matrix4X4();
                    elbowMatrix.SetIdentity();

                    if (fixedlength)
                    {
                        // Fixed-length supports turn the elbow half a turn about X, flipping its Y
                        // and Z.
                        elbowMatrix.Rotate(Math.PI, new Vector(1, 0, 0));
                    }

                    // pipeOD is a local copy, so widening it affects only the elbow radius and the
                    // checks below, not the caller. Width 0.2 with pipeOD 0.15 gives 0.201.
                    if (pipeOD <= dummyLegShape.dummyWidth)
                    {
                        pipeOD = dummyLegShape.dummyWidth + .001;
                    }

                    // The elbow is a quarter revolution of a circle of radius pipeOD/2, lying in
                    // the XY plane, about an axis along -Y through (-elbowRadius, 0, 0).
                    Revolution3d elbow1 = new Revolution3d(new Circle3d(new Position(0, 0, 0), new Vector(0, 0, 1), pipeOD / 2), new Vector(0, -1, 0), new Position(-elbowRadius, 0, 0), Math.PI / 2, true);
                    elbow1.Transform(elbowMatrix);
                    surface = elbow1;

                    // These checks only warn. The leg is still built with the given offset.
                    if (offset1 != 0)
                    {
                        if (offset1 < 0)
                        {
                            // For a negative offset the limit is half the gap between pipe OD and
                            // leg width, less 0.001.
                            if (Math.Abs(offset1) > Math.Abs((pipeOD / 2 - dummyLegShape.dummyWidth / 2)) - .001)
                            {
                                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(348, "Offset1 is more than (PipeOD - DummyWidth)/2"));
                            }
                        }
                        else
                        {
                            // For a positive offset the limit is the elbow radius less half the
                            // leg width.
                            if (Math.Abs(offset1) > Math.Abs(elbowRadius - dummyLegShape.dummyWidth / 2))
                            {
                                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(349, "Offset1 is more than ElbowRadius - DummyWidth/2"));
                            }
                        }
                    }
                    else
                    {
                        // With no offset the leg must fit inside the pipe OD with at least
                        // circularCompLen to spare on each side.
                        if (dummyLegShape.dummyWidth / 2 > pipeOD / 2 - circularCompLen)
                        {
                            this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(350, "DummyWidth is more than PipeOD"));
                        }
                    }
                }


                // dummyShape 1 builds a round leg, 2 a rectangular one, and 3 only reports an
                // error. Any other value adds no leg.
                if (dummyLegShape.dummyShape == 1)
                {
                    Circle3d cylinder = new Circle3d(new Position(-(offset1), 0, 0), new Vector(0, 0, 1), dummyLegShape.dummyWidth / 2);
                    // This cylinder is used only to find where the leg meets the pipe or elbow. It
                    // is not itself added to outputs.
                    Projection3d leg = new Projection3d(cylinder, new Vector(0, 0, -1), dummyLegShape.dummyHeight, false);
                    // The bottom circle of the leg, at z = -dummyHeight.
                    Circle3d circle1 = new Circle3d(new Position(-(offset1), 0, -dummyLegShape.dummyHeight), new Vector(0, 0, 1), dummyLegShape.dummyWidth / 2);
                    ICurve curve1 = circle1;

                    try
                    {
                        // If the intersection throws or returns no curves, First() throws on the
                        // empty collection and control passes to the catch, which builds a plain
                        // cylinder instead.
                        surface.Intersect(leg, out ComplexStrings, out intCond);
                        ICurve curve;
                        if (ComplexStrings.Count == 1)
                        {
                            curve = ComplexStrings.First();
                        }
                        else
                        {
                            // With several intersection curves, the one with the lowest centroid Z
                            // is chosen as the leg's upper edge.
                            curve = ComplexStrings.First();
                            for (int i = 1; i < ComplexStrings.Count; i++)
                            {
                                ICurve tempCurve = ComplexStrings[i];
                                if (tempCurve.Centroid.Z < curve.Centroid.Z)
                                {
                                    curve = tempCurve;
                                }
                            }
                        }

                        // The ruled surface joins the bottom circle to the intersection curve, so
                        // the leg ends exactly on the curved pipe surface.
                        Ruled3d dummy = new Ruled3d(curve1, curve, true);
                        dummy.Transform(matrix);
                        outputs.Add(outputName + "Shape", dummy);
                    }
                    catch
                    {
                        double dummyLength, length1;
                        // Without the intersection, a leg with a non-negative offset starts at
                        // -elbowRadius and is shortened by the same amount. A negative offset
                        // starts at z = 0 and keeps the full height.
                        if (offset1 >= 0)
                        {
                            dummyLength = dummyLegShape.dummyHeight - elbowRadius;
                            length1 = elbowRadius;
                        }
                        else
                        {
                            dummyLength = dummyLegShape.dummyHeight;
                            length1 = 0;
                        }
                        var leg1 = new Projection3d(new Circle3d(new Position(-offset1, 0, -length1), new Vector(0, 0, 1), dummyLegShape.dummyWidth / 2), new Vector(0, 0, -1), dummyLength, true);
                        leg1.Transform(matrix);
                        outputs.Add(outputName + "Shape", leg1);
                    }


                }
                else if (dummyLegShape.dummyShape == 2)
                {
                    // A zero or negative depth makes the leg square, using the width for both
                    // sides.
                    if (dummyLegShape.dummyDepth <= 0)
                    {
                        dummyLegShape.dummyDepth = dummyLegShape.dummyWidth;
                    }

                    // Surface for interference 
                    var leg = new Projection3d(CreChamBoxLine(new Position(-(offset1), 0, 0), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, true), new Vector(0, 0, -1), dummyLegShape.dummyHeight, true);
                    // The bottom outline of the box leg at z = -dummyHeight, built by the same
                    // helper as the cutting projection.
                    var baseLine = CreChamBoxLine(new Position(-(offset1), 0, -(dummyLegShape.dummyHeight)), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, false);
                    Curve3d curve1 = baseLine;
                    try
                    {
                        // This follows the same intersection and lowest-curve choice as the round
                        // leg. An empty result again falls through to the catch.
                        surface.Intersect(leg, out ComplexStrings, out intCond);
                        ICurve curve;
                        if (ComplexStrings.Count == 1)
                        {
                            curve = ComplexStrings.First();
                        }
                        else
                        {
                            curve = ComplexStrings.First();
                            for (int i = 1; i < ComplexStrings.Count; i++)
                            {
                                ICurve tempCurve = ComplexStrings[i];
                                if (tempCurve.Centroid.Z < curve.Centroid.Z)
                                {
                                    curve = tempCurve;
                                }
                            }
                        }

                        // The intersection curve comes first here, with the base outline second.
                        Ruled3d dummy = new Ruled3d(curve, curve1, true);
                        dummy.Transform(matrix);
                        outputs.Add(outputName + "Shape", dummy);
                    }
                    catch
                    {
                        // This fallback uses the same start-depth and length rule as the round
                        // leg, projecting the box outline straight down.
                        double dummyLength, length1;
                        if (offset1 >= 0)
                        {
                            dummyLength = dummyLegShape.dummyHeight - elbowRadius;
                            length1 = elbowRadius;
                        }
                        else
                        {
                            dummyLength = dummyLegShape.dummyHeight;
                            length1 = 0;
                        }

                        var dummy = new Projection3d(CreChamBoxLine(new Position(-(offset1), 0, -length1), dummyLegShape.dummyDepth, dummyLegShape.dummyWidth, true), new Vector(0, 0, -1), dummyLength, true);
                        dummy.Transform(matrix);
                        outputs.Add(outputName + "Shape", dummy);
                    }
                }

                else if (dummyLegShape.dummyShape == 3)
                {
                    // No leg geometry is added for standard steel, though any plate built above
                    // stays in outputs.
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(351, "DummyLeg shape cannot be created for standard steel"));
                }
            }
            catch
            {
                // A specific error or warning already set above is kept instead of the generic
                // one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(346, "Error in AddDummyLegShape"));
                }
            }
        }

        /// <summary>
        /// Adding standard steel to standchion shape
        /// </summary>
        /// <param name="stanchShape">StanchionShapeInputs</param>
        /// <param name="matrix">matrix</param>
        /// <param name="outputs">outputs</param>
        /// <param name="outputName">output name</param>
        /// <param name="fixedlength">boolean to indicate if it is a fixed length support or variable length</param>
        public void AddStanchionShape(StanchionShapeInputs stanchShape, Matrix4X4 matrix, OutputDictionary outputs, string outputName, bool fixedlength = true)
        {
            try
            {
                // When no bottom plate is given, plate1data keeps its constructed values, and its
                // thickness1 still sets the stanchion base height below.
                PlateInputs plate1data = new PlateInputs();
                PlateInputs plate2data = new PlateInputs();
                Matrix4X4 shapeMatrix = new Matrix4X4();
                SymbolGeometryHelper sg = new SymbolGeometryHelper();


                double MultiLocation;
                // An empty string or "No Value" means no bottom plate.
                if (!((stanchShape.plate1Shape == "") || (stanchShape.plate1Shape == "No Value")))
                {
                    //// Plate dimension
                    plate1data = LoadPlateDataByQuery(stanchShape.plate1Shape);
                    if (!fixedlength)
                    {
                        // A negative thickness puts the plate below z = 0 for variable-length
                        // supports, and the stanchion base follows it.
                        plate1data.thickness1 = -1 * plate1data.thickness1;
                    }

                    shapeMatrix = new Matrix4X4();
                    shapeMatrix.SetIdentity();
                    // The bottom plate is centred on the local origin in X and Y.
                    shapeMatrix.Translate(new Vector(-plate1data.width1 / 2, -plate1data.length1 / 2, 0));
                    AddPlate(plate1data, shapeMatrix, outputs, outputName + "Plate1Shape");
                    var plate = (Projection3d)outputs[outputName + "Plate1Shape"];
                    plate.Transform(matrix);

                    // includeBolts 2 or 4 bolts the bottom plate, and 3 or 4 the top plate, so 4
                    // bolts both.
                    if (stanchShape.includeBolts == 2 || stanchShape.includeBolts == 4)
                    {
                        if (stanchShape.BoltRow1.MultiQty != 0)
                        {
                            // Left and right rows use opposite signs of the row offset, so they
                            // sit symmetrically about the plate centre line.
                            AddBoltsByRow(plate1data.width1, stanchShape.BoltRow1.MultiQty, stanchShape.BoltRow1.MultiLocateBy, stanchShape.BoltRow1.MultiLocation, stanchShape.pinDia, stanchShape.pinLen, stanchShape.BoltRow1.Offset, 90, 1, outputs, outputName + "LeftBotBolt", "None", 0, false);

                            AddBoltsByRow(plate1data.width1, stanchShape.BoltRow1.MultiQty, stanchShape.BoltRow1.MultiLocateBy, stanchShape.BoltRow1.MultiLocation, stanchShape.pinDia, stanchShape.pinLen, -stanchShape.BoltRow1.Offset, 90, 1, outputs, outputName + "RightBotBolt", "None", 0, false);
                            // The bolt keys read back here end in "1" followed by a zero-based
                            // index, e.g. "…LeftBotBolt10" for the first bolt. This loop applies
                            // the caller's matrix to each bolt.
                            for (int i = 1; i <= stanchShape.BoltRow1.MultiQty; i++)
                            {
                                var boltProjection = (Projection3d)outputs[outputName + "LeftBotBolt" + Convert.ToString(1) + Convert.ToString(i - 1)];
                                boltProjection.Transform(matrix);

                                boltProjection = (Projection3d)outputs[outputName + "RightBotBolt" + Convert.ToString(1) + Convert.ToString(i - 1)];
                                boltProjection.Transform(matrix);
                            }
                        }
                    }
                }

                #region // Standard Steel

                // stanShape 1 builds a cylinder, 2 a box, and 3 a standard steel section. Any
                // other value adds no stanchion body.
                if (stanchShape.stanShape == 1)
                {
                    Vector vecStanch = new Vector(0, 0, 1);
                    Vector tmpVector = vecStanch.GetOrthogonalVector();

                    sg = new SymbolGeometryHelper();
                    // The body starts on top of the bottom plate, at z equal to its thickness.
                    sg.ActivePosition = new Position(0, 0, plate1data.thickness1);
                    sg.SetOrientation(vecStanch, tmpVector);
                    Projection3d stanchion = sg.CreateCylinder(null, stanchShape.stanWidth / 2, stanchShape.stanHeight);
                    stanchion.Transform(matrix);
                    outputs.Add(outputName + "Shape", stanchion);
                }
                else if (stanchShape.stanShape == 2)
                {
                    // A zero or negative depth gives a square box, using the width for both sides.
                    if (stanchShape.stanDepth <= 0)
                    {
                        stanchShape.stanDepth = stanchShape.stanWidth;
                    }

                    sg = new SymbolGeometryHelper();
                    double height = stanchShape.stanHeight;
                    // A negative height is turned into a positive box starting lower. For example,
                    // height -0.5 with thickness 0.02 starts at z = -0.48 and is 0.5 tall. At zero
                    // height, ActivePosition is not set here.
                    if (height > 0)
                    {
                        sg.ActivePosition = new Position(-stanchShape.stanDepth / 2, -stanchShape.stanWidth / 2, plate1data.thickness1);
                    }
                    else if (height < 0)
                    {
                        sg.ActivePosition = new Position(-stanchShape.stanDepth / 2, -stanchShape.stanWidth / 2, plate1data.thickness1 + height);
                        height = Math.Abs(height);
                    }

                    Projection3d stanchion = sg.CreateBox(null, stanchShape.stanDepth, stanchShape.stanWidth, height, 9);
                    stanchion.Transform(matrix);
                    outputs.Add(outputName + "Shape", stanchion);
                }
                else if (stanchShape.stanShape == 3)
                {
                    SteelMember sData = GetSectionDataFromSection(stanchShape.steelStandard, stanchShape.steelType, stanchShape.steelName);
                    if (!fixedlength)
                    {
                        // Negating the section width flips the X shift below for variable-length
                        // supports.
                        sData.width *= -1;
                    }

                    shapeMatrix = new Matrix4X4();
                    shapeMatrix.SetIdentity();
                    shapeMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                    // The section is turned a quarter about X and raised so its mid-height sits at
                    // stanHeight/2 above the bottom plate.
                    shapeMatrix.Translate(new Vector(-sData.width / 2, sData.depth / 2, (stanchShape.stanHeight / 2 + plate1data.thickness1)));
                    DrawStandardSection(stanchShape.steelStandard, stanchShape.steelType, stanchShape.steelName, stanchShape.stanHeight, stanchShape.steelAngle, (long)stanchShape.steelCpoint, outputs, shapeMatrix, outputName + "Shape");

                    // Double sections ("2L", "2C") produce two component outputs, and each is
                    // moved into place with the caller's matrix.
                    if (stanchShape.steelType == "2L" || stanchShape.steelType == "2C")
                    {
                        var beam1 = (Projection3d)outputs[outputName + "ShapeSecComp1"];
                        beam1.Transform(matrix);

                        var beam2 = (Projection3d)outputs[outputName + "ShapeSecComp2"];
                        beam2.Transform(matrix);
                    }
                    else
                    {
                        var beam1 = (Projection3d)outputs[outputName + "ShapeSecComp1"];
                        beam1.Transform(matrix);
                    }
                }
                #endregion
                // The top plate is optional, using the same empty or "No Value" rule as the bottom
                // plate.
                if (!((stanchShape.plate2Shape == "No Value") || (stanchShape.plate2Shape == "")))
                {
                    //// Plate dimension
                    plate2data = LoadPlateDataByQuery(stanchShape.plate2Shape);
                    // For example, pinLen 0.1, pinDia 0.016 and thickness 0.02 give 0.014. This is
                    // negated for variable-length supports.
                    MultiLocation = stanchShape.pinLen / 2 - stanchShape.pinDia - plate2data.thickness1;

                    if (!fixedlength)
                    {
                        plate2data.thickness1 = -1 * plate2data.thickness1;
                        MultiLocation = -1 * MultiLocation;
                    }

                    shapeMatrix = new Matrix4X4();
                    shapeMatrix.SetIdentity();
                    // The top plate sits at the stanchion height above the bottom plate's top
                    // face.
                    shapeMatrix.Translate(new Vector(-plate2data.width1 / 2, -plate2data.length1 / 2, stanchShape.stanHeight + plate1data.thickness1));
                    AddPlate(plate2data, shapeMatrix, outputs, outputName + "Plate2Shape");
                    var plate = (Projection3d)outputs[outputName + "Plate2Shape"];
                    plate.Transform(matrix);

                    if (stanchShape.includeBolts == 3 || stanchShape.includeBolts == 4)
                    {
                        if (stanchShape.BoltRow1.MultiQty != 0)
                        {
                            // Unlike the bottom bolts, top bolts receive a height of stanHeight +
                            // bottom thickness - MultiLocation, placing them at the top plate.
                            AddBoltsByRow(plate2data.width1, stanchShape.BoltRow1.MultiQty, stanchShape.BoltRow1.MultiLocateBy, stanchShape.BoltRow1.MultiLocation, stanchShape.pinDia, stanchShape.pinLen, stanchShape.BoltRow1.Offset, 90, 1, outputs, outputName + "LeftTopBolt", outputName + "LeftTopBolt", 0, false, stanchShape.stanHeight + plate1data.thickness1 - MultiLocation);

                            AddBoltsByRow(plate2data.width1, stanchShape.BoltRow1.MultiQty, stanchShape.BoltRow1.MultiLocateBy, stanchShape.BoltRow1.MultiLocation, stanchShape.pinDia, stanchShape.pinLen, -stanchShape.BoltRow1.Offset, 90, 1, outputs, outputName + "RightTopBolt", outputName + "RightTopBolt", 0, false, stanchShape.stanHeight + plate1data.thickness1 - MultiLocation);
                            // This uses the same "1" plus zero-based index key pattern as the
                            // bottom bolts, applying the caller's matrix to each top bolt.
                            for (int i = 1; i <= stanchShape.BoltRow1.MultiQty; i++)
                            {
                                var boltProjection = (Projection3d)outputs[outputName + "LeftTopBolt" + Convert.ToString(1) + Convert.ToString(i - 1)];
                                boltProjection.Transform(matrix);

                                boltProjection = (Projection3d)outputs[outputName + "RightTopBolt" + Convert.ToString(1) + Convert.ToString(i - 1)];
                                boltProjection.Transform(matrix);
                            }
                        }
                    }
                }
            }
            catch 
            {
                // A message already set, such as a section-drawing error, is kept instead of the
                // generic one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(345, "Error in AddStanchionShape"));
                }
            }
        }
    }
}
