using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;



namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {

        /// <summary>
        /// Derives one angle, alphBiga, per side from the swivel dimensions and turns it into
        /// points at that angle on several radii around the platform. It then assembles inner arc,
        /// first side, outer arc and second side into one complex string and projects it along X.
        /// Which of two side shapes is used depends on whether rod2ToVert reaches the platform
        /// radius.
        /// </summary>
        public void AddSwivelLiner(SwivelInputs swivel, OutputDictionary outputcoll, string output)
        {
            try
            {
                double rod1ActLen, rod2ActLen, rod1ToVert, platThk, alphBiga, Bigb, griplen1, griplen2, rodOffMid, rod2ToVert, rod1Act, rod2Act;
                double rod1ActTop, rod2ActTop, rodOffMidTop;
                double rod2AngleToVert, platThk2, alphBiga2, rodOffMid2, rodOffMidTop2, rod2ToVert2, rod1Act2, rod2Act2, rod1ActTop2, rod2ActTop2;
                double newL = 0;
                SymbolGeometryHelper oSKGeomHelper = new SymbolGeometryHelper();
                Matrix4X4 oMatrix = new Matrix4X4();
                Collection<ICurve> oCollector1 = new Collection<ICurve>();
                Arc3d myRodArc;
                Arc3d myRodArc1;
                double pipeDiagonal;
                double width1;
                double width2;
                double platformDiameter;

                // Takes the larger of PipeOD and Diameter1; because of the 1e-06 tolerance, a near
                // tie goes to PipeOD.
                if (swivel.PipeOD > swivel.Diameter1 - 1e-06)
                    platformDiameter = swivel.PipeOD;
                else
                    platformDiameter = swivel.Diameter1;

                //special case
                if (swivel.Width1 < 0.5 * swivel.RodDiameter && swivel.Width2 < 0.5 * swivel.RodDiameter)
                {

                    // Used only when both widths are below the rod radius. theta is in degrees,
                    // and newL = Thickness1 / cos(theta) is the thickness measured along a line
                    // tilted theta from the normal. Math.Acos returns NaN rather than throwing
                    // when the ratio exceeds 1, so such input does not reach the catch block here.
                    double theta = Math.Acos((platformDiameter / 2 - 0.5 * swivel.RodDiameter + swivel.Thickness1) / swivel.Height1) * 180 / Math.PI;
                    newL = (swivel.Thickness1) / Math.Sin((90 * (Math.PI / 180)) - (theta * Math.PI / 180));

                }

                // A gap larger than 1e-06 takes precedence over the narrow-width case, so newL
                // only affects the result when Gap1 is effectively zero.
                if (swivel.Gap1 > 1e-06)
                    pipeDiagonal = (swivel.Height1 + swivel.Thickness1);
                else if (swivel.Width1 < 0.5 * swivel.RodDiameter && swivel.Width2 < 0.5 * swivel.RodDiameter)
                    pipeDiagonal = (swivel.Height1 + newL);
                else
                    pipeDiagonal = (swivel.Height1 + 2 * swivel.Thickness1);

                // In the narrow-width case, both widths are raised to the rod radius, so the rod
                // lengths below never use a width smaller than that.
                if (swivel.Width1 < 0.5 * swivel.RodDiameter && swivel.Width2 < 0.5 * swivel.RodDiameter)
                {
                    width1 = swivel.RodDiameter / 2;
                    width2 = swivel.RodDiameter / 2;
                }
                else
                {
                    width1 = swivel.Width1;
                    width2 = swivel.Width2;
                }
                // rod1ActLen is the hypotenuse of width1 and pipeDiagonal. rod1ToVert is its angle
                // from the vertical, and platThk is the angle whose cosine is the outer platform
                // radius (platformDiameter/2 + Thickness1 + Thickness2) over that length; all
                // angles here are in degrees.
                rod1ActLen = Math.Sqrt((width1 * width1) + (pipeDiagonal * pipeDiagonal));

                rod1ToVert = Math.Asin(width1 / rod1ActLen) * 180 / Math.PI;

                platThk = Math.Acos((platformDiameter / 2 + swivel.Thickness1 + swivel.Thickness2) / rod1ActLen) * 180 / Math.PI;

                // Example: platformDiameter 0.2, Width1 0.05, RodDiameter 0.02, Gap1 0, Height1
                // 0.15, Thickness1 0.01, Thickness2 0.005 gives pipeDiagonal 0.17, rod1ActLen ≈
                // 0.1772, rod1ToVert ≈ 16.39, platThk ≈ 49.53 and alphBiga ≈ 24.08.
                alphBiga = 90 - rod1ToVert - platThk;

                Bigb = 90 - alphBiga;

                //not in station1
                griplen1 = Math.Cos(alphBiga * Math.PI / 180) * (platformDiameter / 2);
                // Each Cos/Sin pair gives the horizontal and vertical coordinates of the point at
                // angle alphBiga on one radius r + k. The radius is r = platformDiameter/2 here, r
                // + Thickness2 + Thickness1/2 for station 2, and r + 2·Thickness2 + Thickness1 for
                // station 3, which equals the outer arc radius. The Top pair uses r + Thickness2 +
                // Thickness1.
                rodOffMid = Math.Sin(alphBiga * Math.PI / 180) * (platformDiameter / 2);

                //station2
                rodOffMidTop = Math.Cos(alphBiga * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1 / 2);
                rod2ToVert = Math.Sin(alphBiga * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1 / 2);

                //station 3
                rod1Act = Math.Cos(alphBiga * Math.PI / 180) * (platformDiameter / 2 + 2 * swivel.Thickness2 + swivel.Thickness1);
                rod2Act = Math.Sin(alphBiga * Math.PI / 180) * (platformDiameter / 2 + 2 * swivel.Thickness2 + swivel.Thickness1);

                rod1ActTop = Math.Cos(alphBiga * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1);
                rod2ActTop = Math.Sin(alphBiga * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1);

                //Second Bend
                rod2ActLen = Math.Sqrt((width2 * width2) + (pipeDiagonal * pipeDiagonal));

                // The second side repeats the first side's derivation with width2, giving its own
                // angle alphBiga2 and its own points.
                rod2AngleToVert = Math.Asin(width2 / rod2ActLen) * 180 / Math.PI;

                platThk2 = Math.Acos((platformDiameter / 2 + swivel.Thickness1 + swivel.Thickness2) / rod2ActLen) * 180 / Math.PI;

                alphBiga2 = 90 - rod2AngleToVert - platThk2;

                //not in station1
                griplen2 = Math.Cos(alphBiga2 * Math.PI / 180) * (platformDiameter / 2);
                rodOffMid2 = Math.Sin(alphBiga2 * Math.PI / 180) * (platformDiameter / 2);

                //station2
                rodOffMidTop2 = Math.Cos(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1 / 2);
                rod2ToVert2 = Math.Sin(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 + swivel.Thickness1 / 2);

                //station 3
                rod1Act2 = Math.Cos(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + 2 * swivel.Thickness2 + swivel.Thickness1);
                rod2Act2 = Math.Sin(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + 2 * swivel.Thickness2 + swivel.Thickness1);

                // This Top pair uses the radius r + 1.25·Thickness2 + Thickness1, unlike the first
                // side's Top pair.
                rod1ActTop2 = Math.Cos(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 * 1.25 + swivel.Thickness1);
                rod2ActTop2 = Math.Sin(alphBiga2 * Math.PI / 180) * (platformDiameter / 2 + swivel.Thickness2 * 1.25 + swivel.Thickness1);


                // If distance R (Used to evaluate intersecting point using Y axis) between line1 (formed between rod1act and end of Platform); line(formed between rod2ToVert and rod2Act)
                //  length of platform diameter .... then changes to Liner 

                double rad1;
                // Rx and L, and Z and Q below, stay zero unless rod2ToVert is below the platform
                // radius. They are the vertical and horizontal shifts of the stepped sides drawn
                // in the else branch.
                double Rx = 0, L = 0;
                double rad2;
                double Z = 0, Q = 0;

                // in station1

                if (rod2ToVert < platformDiameter / 2)
                { //if two liner profiles are intersected at platform diameter
                    // rad1 is the slope angle of the line from the Top point to the pipe-end
                    // corner (width1, pipeDiagonal). L is the horizontal run that matches the rise
                    // Rx along that slope. In the example, rod2ToVert ≈ 0.0449, so Rx ≈ 0.0551,
                    // rad1 ≈ 65.9 degrees and L ≈ 0.0246.
                    rad1 = Math.Atan((pipeDiagonal - rod2ActTop) / (rod1ActTop - width1)) * 180 / Math.PI;  // angular of line1: pipe end to rod1act 
                    Rx = platformDiameter / 2 - rod2ToVert;                                          // length of opposite sdie
                    if (swivel.Width2 < 0.5 * swivel.RodDiameter + 1e-06)
                        L = Rx / Math.Tan(rad1 * Math.PI / 180);
                    else
                        L = Rx / Math.Tan(rad1 * Math.PI / 180);  // in station1


                    //station 2
                    rad2 = Math.Atan((pipeDiagonal - rod2ActTop2) / (rod1ActTop2 - width2)) * 180 / Math.PI;  // angular of line2 : pipe end to rod2Act  
                    // Z and Q are the vertical and horizontal shifts for the second side, taken
                    // from its station-2 point and its Top2 slope in the same way as Rx and L.
                    Z = platformDiameter / 2 - rod2ToVert2;                                                 //length of opposite side
                    Q = Z / Math.Tan(rad2 * Math.PI / 180);                                                 // station2
                }

                Projection3d assy;
                // A strict comparison is used, so rod2ToVert equal to the radius falls into the
                // else branch with all four shifts at zero, and the stepped points then coincide
                // with the plain ones.
                if (rod2ToVert > platformDiameter / 2)
                {
                    ////liner profile on CP-OD of platform  (Geometry using line run with cp)

                    oSKGeomHelper = new SymbolGeometryHelper();
                    oSKGeomHelper.ActivePosition = new Position(0, 0, 0);

                    oSKGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    // The inner arc of radius r sweeps 180 degrees plus twice alphBiga. It is
                    // rotated about Z by -(90 + alphBiga) degrees, turned 90 degrees about Y into
                    // the YZ plane, turned 180 degrees about Z, and shifted to x = -(Width3/2 +
                    // Thickness2). Each step starts from an identity matrix, so no earlier
                    // transform carries over.
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(-Math.PI / 2 - alphBiga * Math.PI / 180, new Vector(0, 0, 1));
                    myRodArc = oSKGeomHelper.CreateArc(null, platformDiameter / 2, Math.PI + 2 * alphBiga * Math.PI / 180);
                    myRodArc.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    myRodArc.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    myRodArc.Transform(oMatrix); 

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Translate(new Vector(-swivel.Width3 / 2 - swivel.Thickness2, 0, 0));
                    myRodArc.Transform(oMatrix);
                    //assembling body

                    oCollector1.Add(myRodArc); ;
                    // This side runs radially at angle alphBiga from the inner arc radius to the
                    // outer radius, with Y negated. It lies in the same X plane as the arcs so the
                    // whole string stays planar for the projection.
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, -griplen1, rodOffMid), new Position(-swivel.Width3 / 2 - swivel.Thickness2, -rod1Act, rod2Act)));

                    //station2
                    oSKGeomHelper = new SymbolGeometryHelper();
                    oSKGeomHelper.ActivePosition = new Position(0, 0, 0);

                    oSKGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    // SetIdentity clears the translation oMatrix still holds from the inner arc,
                    // so the rotation starts from identity.
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(-Math.PI / 2 - alphBiga * Math.PI / 180, new Vector(0, 0, 1));
                    // The outer arc radius r + Thickness1 + 2·Thickness2 matches station 3, so the
                    // straight sides end exactly on it.
                    myRodArc1 = oSKGeomHelper.CreateArc(null, platformDiameter / 2 + swivel.Thickness1 + 2 * swivel.Thickness2, Math.PI + 2 * alphBiga * Math.PI / 180);
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Translate(new Vector(-swivel.Width3 / 2 - swivel.Thickness2, 0, 0));

                    myRodArc1.Transform(oMatrix);
                    //assembling body

                    oCollector1.Add(myRodArc1);
                    // The second side uses positive Y and runs from the outer radius back to the
                    // inner one. This keeps the curves in the order they follow around the
                    // profile.
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, rod1Act2, rod2Act2), new Position(-swivel.Width3 / 2 - swivel.Thickness2, griplen2, rodOffMid2)));

                    //direction of cross plate assembling (x-dir)

                    Vector wVector = new Vector(swivel.Width3 + swivel.Thickness2 * 2, 0, 0);
                    // The profile sits at x = -(Width3/2 + Thickness2) and is projected along +X
                    // by Width3 + 2·Thickness2, so the solid spans that half-width on both sides
                    // of x = 0.
                    assy = new Projection3d(new ComplexString3d(oCollector1), wVector, wVector.Length, true);
                    // The solid is stored under the caller-supplied output name.
                    outputcoll.Add(output, assy);
                }
                else
                {
                    // For liner (Geometry using complex string)

                    oSKGeomHelper = new SymbolGeometryHelper();
                    oSKGeomHelper.ActivePosition = new Position(0, 0, 0);


                    oSKGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    oMatrix.SetIdentity();
                    oMatrix.Rotate(-Math.PI / 2 - alphBiga * Math.PI / 180, new Vector(0, 0, 1));
                    myRodArc = oSKGeomHelper.CreateArc(null, platformDiameter / 2, Math.PI + 2 * alphBiga * Math.PI / 180);
                    myRodArc.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    myRodArc.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    myRodArc.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Translate(new Vector(-swivel.Width3 / 2 - swivel.Thickness2, 0, 0));
                    myRodArc.Transform(oMatrix);

                    oCollector1.Add(myRodArc); //u shaped body at end
                    // The first side is split into three lines. It steps from the inner point by
                    // (L, Rx), runs parallel to the radial side up to the outer radius offset by
                    // the same amount, and steps back to the station-3 point.
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, -griplen1, rodOffMid), new Position(-swivel.Width3 / 2 - swivel.Thickness2, -griplen1 + L, rodOffMid + Rx)));
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, -griplen1 + L, rodOffMid + Rx), new Position(-swivel.Width3 / 2 - swivel.Thickness2, -rod1Act + L, rod2Act + Rx)));
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, -rod1Act + L, rod2Act + Rx), new Position(-swivel.Width3 / 2 - swivel.Thickness2, -rod1Act, rod2Act)));

                    //station2
                    oSKGeomHelper = new SymbolGeometryHelper();
                    oSKGeomHelper.ActivePosition = new Position(0, 0, 0);

                    oSKGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    oMatrix.SetIdentity();
                    oMatrix.Rotate(-Math.PI / 2 - alphBiga * Math.PI / 180, new Vector(0, 0, 1));
                    myRodArc1 = oSKGeomHelper.CreateArc(null, platformDiameter / 2 + swivel.Thickness1 + 2 * swivel.Thickness2, Math.PI + 2 * alphBiga * Math.PI / 180);
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    myRodArc1.Transform(oMatrix);

                    oMatrix = new Matrix4X4();
                    oMatrix.SetIdentity();
                    oMatrix.Translate(new Vector(-swivel.Width3 / 2 - swivel.Thickness2, 0, 0));

                    myRodArc1.Transform(oMatrix);
                    //assembling body

                    oCollector1.Add(myRodArc1);
                    // The second side is traced from outer to inner in three lines. It is shifted
                    // by -Q horizontally and +Z vertically in the middle segment, mirroring the
                    // first side.
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, rod1Act2, rod2Act2), new Position(-swivel.Width3 / 2 - swivel.Thickness2, rod1Act2 - Q, rod2Act2 + Z)));
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, rod1Act2 - Q, rod2Act2 + Z), new Position(-swivel.Width3 / 2 - swivel.Thickness2, griplen2 - Q, rodOffMid2 + Z)));
                    // The start point uses rodOffMid2, so it meets the end of the line above.
                    oCollector1.Add(new Line3d(new Position(-swivel.Width3 / 2 - swivel.Thickness2, griplen2 - Q, rodOffMid2 + Z), new Position(-swivel.Width3 / 2 - swivel.Thickness2, griplen2, rodOffMid2)));

                    //direction of cross plate assembling (x-dir)

                    Vector vVector = new Vector(swivel.Width3 + swivel.Thickness2 * 2, 0, 0);
                    // The same X projection as the other branch is used, so both shapes get
                    // identical width and placement.
                    assy = new Projection3d(new ComplexString3d(oCollector1), vVector, vVector.Length, true);
                    outputcoll.Add(output, assy);
                }
            }
            catch
            {
                // Only the first error is kept: an existing message is not overwritten, and the
                // method returns without adding an output.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(189, "Error in AddSwivelLiner"));
            }
        }

        /// <summary>
        /// Appends ten inputs at consecutive indices beginning at startIndex itself. endIndex is
        /// the last index used, so startIndex 20 fills 20 to 29 and returns 29.
        /// </summary>
        public void AddBeamClampInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // The first input takes startIndex without increment; each later one
                // pre-increments it. The shape inputs default to "No Value", which
                // LoadBeamClipDataByQuery treats as no catalog shape.
                additionalInputs.Add(new InputString(startIndex, "LeftClipShape", "LeftClipShape",
                                   "No Value", false));

                additionalInputs.Add(new InputDouble(++startIndex, "LeftClipGap", "LeftClipGap", 0.0000,
                                             false));
                additionalInputs.Add(new InputDouble(++startIndex, "LeftOffsetV", "LeftOffsetV", 0.000,
                                             false));
                additionalInputs.Add(new InputDouble(++startIndex, "LeftOffsetH", "LeftOffsetH", 0.000,
                              false));
                additionalInputs.Add(new InputString(++startIndex, "RightClipShape", "RightClipShape",
                           "No Value", false));

                additionalInputs.Add(new InputDouble(++startIndex, "RightClipGap", "RightClipGap", 0.0000,
                                             false));
                additionalInputs.Add(new InputDouble(++startIndex, "RightOffsetV", "RightOffsetV", 0.000,
                                             false));
                additionalInputs.Add(new InputDouble(++startIndex, "RightOffsetH", "RightOffsetH", 0.000,
                              false));
                // BottomShape is declared as a double input with default 1.
                additionalInputs.Add(new InputDouble(++startIndex, "BottomShape", "BottomShape", 1,
                                             false));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0.000,
                              false));
            }
            catch
            {
                // Unlike the load methods, this catch block replaces any message already set.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                SmartPartLocalizer.GetString(276, "Error in adding BeamClamp Inputs"));
            }

            // After a failure partway through, endIndex is the index reached so far.
            endIndex = startIndex;
        }

        /// <summary>
        /// The counter is incremented before each bolt's first input, so startIndex should be the
        /// last index already used. For example, 29 with two bolts fills 30 to 34 and 35 to 39 and
        /// returns 39.
        /// </summary>
        public void AddBoltInputs(int startIndex, int numberOfBolts, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Zero or negative numberOfBolts adds nothing and returns startIndex unchanged.
                // Each bolt adds five inputs whose names carry its 1-based number.
                for (int x = 1; x <= numberOfBolts; x++)
                {
                    startIndex++;

                    additionalInputs.Add(new InputDouble(startIndex, "BoltLength" + x,
                                                 "BoltLength" + x, 0.000,
                                                 false));
                    additionalInputs.Add(new InputDouble(++startIndex, "BoltDiameter" + x,
                                                 "BoltDiameter" + x, 0.0000,
                                                 false));
                    additionalInputs.Add(new InputDouble(++startIndex, "HeadType" + x, "HeadType" + x,
                                                 1, false));
                    additionalInputs.Add(new InputDouble(++startIndex, "HeadThickness" + x,
                                                 "HeadThickness" + x, 0.0000,
                                                 false));
                    additionalInputs.Add(new InputDouble(++startIndex, "HeadWidth" + x, "HeadWidth" + x,
                                                 0.0000, false));
                }
            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                SmartPartLocalizer.GetString(277, "Error in adding Bolt Inputs"));
            }

            endIndex = startIndex;
        }

        /// <summary>
        /// Declares numberOfBolts + 5 outputs in a fixed order: the four clamp parts, then
        /// BeamClampBolt1 to BeamClampBoltN, then BeamClampJBolt.
        /// </summary>
        public void AddBeamClampOutputs(int numberOfBolts, List<OutputDefinition> additionalOutputs)

        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("BeamClampLeftClip", "BeamClampLeftClip"));
                additionalOutputs.Add(new OutputDefinition("BeamClampRightClip", "BeamClampRightClip"));
                additionalOutputs.Add(new OutputDefinition("BeamClampBottom", "BeamClampBottom"));
                additionalOutputs.Add(new OutputDefinition("BeamClampPin", "BeamClampPin"));
                for (int x = 1; x <= numberOfBolts; x++)
                {
                    additionalOutputs.Add(new OutputDefinition("BeamClampBolt" + x, "BeamClampBolt" + x));
                }
                additionalOutputs.Add(new OutputDefinition("BeamClampJBolt", "BeamClampJBolt"));
            }
            catch
            {
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                SmartPartLocalizer.GetString(278, "Error in adding BeamClamp Outputs"));
            }
        }
        /// <summary>
        /// Reads five values where startIndex is the bolt's first input, not the one before it as
        /// in AddBoltInputs. endIndex returns the last index read: after AddBoltInputs(29, 2), bolt
        /// 1 is read from 30 with endIndex 34, and bolt 2 from 35.
        /// </summary>
        public BoltInputs LoadBoltData(int startIndex, out int endIndex)
        {
            BoltInputs oBoltData = new BoltInputs();
            try
            {

                oBoltData.BoltLength = GetDoubleInputValue(startIndex);
                oBoltData.BoltDiameter = GetDoubleInputValue(++startIndex);
                // The double input is truncated to int by the cast.
                oBoltData.HeadType = (int)GetDoubleInputValue(++startIndex);
                oBoltData.HeadThickness = GetDoubleInputValue(++startIndex);
                oBoltData.HeadWidth = GetDoubleInputValue(++startIndex);


            }
            catch
            {
                // On failure, the partly filled object is still returned, and a message is
                // recorded only if none exists.
                if (ToDoListMessage == null)

                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                       SmartPartLocalizer.GetString(279, "Error in LoadBoltData"));
            }

            // endIndex is the index reached, which after a failure can stop short of startIndex +
            // 4.
            endIndex = startIndex;
            return oBoltData;
        }

        public BeamClipInputs LoadBeamClipDataByQuery(string refShapeName)
        {
            BeamClipInputs oBeamClipData = new BeamClipInputs();
            try
            {
                // An empty name or the "No Value" default skips the catalog lookup, leaving the
                // fields as BeamClipInputs sets them.
                if (refShapeName != "" && refShapeName != "No Value")
                {
                    Catalog oCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject refShape = oCatalog.GetNamedObject(refShapeName);
                    // Clip dimensions come from the IJUAhsClip properties and bolt data from
                    // IJUAhsClipBolt on the same catalog object. ShapeType and HeadType are
                    // codelist values, and the rest are read as doubles.
                    oBeamClipData.ShapeType = ((PropertyValueCodelist)refShape.GetPropertyValue("IJUAhsClip", "ShapeType")).PropValue;
                    oBeamClipData.ClipWidth1 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipWidth1")).PropValue.Value;
                    oBeamClipData.ClipWidth2 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipWidth2")).PropValue.Value;
                    // ClipWidth3 is optional: any failure reading it sets it to 0 instead of
                    // aborting the remaining reads.
                    try
                    {
                        oBeamClipData.ClipWidth3 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipWidth3")).PropValue.Value;
                    }
                    catch
                    {
                        oBeamClipData.ClipWidth3 = 0;
                    }
                    oBeamClipData.ClipDepth = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipDepth")).PropValue.Value;
                    oBeamClipData.ClipThickness = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipThickness")).PropValue.Value;
                    oBeamClipData.ClipThickness1 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipThickness1")).PropValue.Value;
                    oBeamClipData.ClipThickness2 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipThickness2")).PropValue.Value;
                    oBeamClipData.ClipHeight1 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipHeight1")).PropValue.Value;
                    oBeamClipData.ClipHeight2 = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClip", "ClipHeight2")).PropValue.Value;
                    oBeamClipData.Bolt.BoltLength = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClipBolt", "BoltLength")).PropValue.Value;
                    oBeamClipData.Bolt.BoltDiameter = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClipBolt", "BoltDiameter")).PropValue.Value;
                    oBeamClipData.Bolt.HeadType = ((PropertyValueCodelist)refShape.GetPropertyValue("IJUAhsClipBolt", "HeadType")).PropValue;
                    oBeamClipData.Bolt.HeadThickness = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClipBolt", "HeadThickness")).PropValue.Value;
                    oBeamClipData.Bolt.HeadWidth = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClipBolt", "HeadWidth")).PropValue.Value;
                    oBeamClipData.BoltOffset = (System.Double)((PropertyValueDouble)refShape.GetPropertyValue("IJUAhsClipBolt", "BoltOffset")).PropValue.Value;
                }
                // The nut is loaded even when the catalog lookup was skipped, using the same shape
                // name and 1.
                oBeamClipData.Nut = LoadNutDataByQuery(refShapeName, 1);

                return oBeamClipData;
            }
            catch
            {
                // Fields read before the failure keep their values in the returned object, and any
                // existing message is left in place.
                if (ToDoListMessage == null)

                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                      SmartPartLocalizer.GetString(280, "Error in LoadBeamClipDataByQuery"));
                return oBeamClipData;
            }
        }
    }
}
