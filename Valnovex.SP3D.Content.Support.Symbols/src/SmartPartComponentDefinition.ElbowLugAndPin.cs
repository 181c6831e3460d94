namespace Valnovex.SP3D.Content.Support.Symbols
{
    using System.Collections.ObjectModel;
    using System.Linq;
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.Support.Middle;

    /// <summary>
    /// This class defines the symbol geometry for smart part components.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// The method is used for Adding Elbow Lug.
        /// </summary>
        /// <param name="elbowLugInputs">The ElbowLugInputs.</param>
        /// <param name="PipeOD">The Pipe Diameter.</param>
        /// <param name="Matrix">The Matrix for translation and rotation.</param>
        /// <param name="outputs">The Output Dictionary.</param>
        /// <param name="outputName">The OutputName.</param>
        public void AddElbowLug(SmartPartComponentDefinition.ElbowLugInputs elbowLugInputs, double PipeOD, Matrix4X4 Matrix, OutputDictionary outputs, string outputName)
        {
            // An exception anywhere below, such as from the intersections or curve creation, goes
            // to the catch block, which adds a generic error only when no message is set yet.
            try
            {
                SmartPartComponentDefinition.ElbowLugInputs input = elbowLugInputs;
                double pipeDiameter = PipeOD;
                // This helper serves the TopShape 1 arc; the other branches replace it with fresh
                // helpers.
                SymbolGeometryHelper geometryHelper = new SymbolGeometryHelper();
                Matrix4X4 mat = new Matrix4X4();

                // The edges collected here are joined into one ComplexString3d at the end, and
                // that is projected into the lug body.
                Collection<ICurve> curves = new Collection<ICurve>();
 
                // To check if the values given are valid
                if ((System.Math.Round(input.Angle1 * 180 / System.Math.PI, 5) != 0) && (input.TopShape == 1))
                {
                   // Angles are in radians and are compared in degrees rounded to 5 decimals, so a
                   // value that converts to 179.9999999 counts as 180. For example, Angle1 = PI/3
                   // gives 60 degrees, which is below 90, so a warning is set and Angle1 becomes
                   // PI.
                   if ((System.Math.Round(input.Angle1 * 180 / System.Math.PI, 5) < 90) || (System.Math.Round(input.Angle1 * 180 / System.Math.PI, 5) > 270))
                        
                    {// Setting messages for the user
                        this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_WARNING, SmartPartLocalizer.GetString(261, "Angle 1 should be between 90 and 270 degrees. Resetting angle 1 to 180 degrees"));
                        // Resetting Angle1 only sets a warning and geometry is still built, unlike
                        // the Angle2 to Angle4 checks, which return with no output.
                        input.Angle1 = System.Math.PI;
                    }
                }
                else if ((input.Angle1 == 0) && (input.TopShape == 1))
                {
                    // An Angle1 of exactly zero with TopShape 1 becomes 180 degrees and no message
                    // is set; a nonzero value that rounds to 0 degrees meets neither test and is
                    // kept.
                    input.Angle1 = System.Math.PI;
                }

                // maxAngle bounds both Angle2 and Angle3 at 30 degrees, then is raised to 45 for
                // Angle4.
                int maxAngle = 30;
                // For example, 0.6 rad is about 34.38 degrees, which is over 30, so an error is
                // set and nothing is added to outputs.
                if ((System.Math.Round(input.Angle2 * 180 / System.Math.PI, 5) < 0) || (System.Math.Round(input.Angle2 * 180 / System.Math.PI, 5) > maxAngle))
                {// Setting messages for the user
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(262, "Angle 2 should be between 0 and 30 degrees"));
                    return;
                }

                if ((System.Math.Round(input.Angle3 * 180 / System.Math.PI, 5) < 0) || (System.Math.Round(input.Angle3 * 180 / System.Math.PI, 5) > maxAngle))
                {// Setting messages for the user
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(263, "Angle 3 should be between 0 and 30 degrees"));
                    return;
                }

                maxAngle = 45;
                if ((System.Math.Round(input.Angle4 * 180 / System.Math.PI, 5) < 0) || (System.Math.Round(input.Angle4 * 180 / System.Math.PI, 5) > maxAngle))
                {// Setting messages for the user
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(264, "Angle 4 should be between 0 and 45 degrees"));
                    return;
                }

                // Width defaults. Width1 0 and Width2 5 gives Width1 = 5. Width1 4, Width2 0 and
                // Angle3 0 gives Width2 = 4. Both widths zero with Angle3 nonzero leaves them at
                // 0, and Width2 is later derived from the Angle3 intersection.
                if ((input.Width2 != 0) && (input.Width1 == 0))
                {
                    input.Width1 = input.Width2;
                }
                else if (input.Width1 != 0)
                {
                    if ((input.Width2 == 0) && (input.Angle3 == 0))
                        input.Width2 = input.Width1;
                }
                else if ((input.Width2 == 0) && (input.Width1 == 0) && (input.Angle3 == 0))
                {
                    // With no widths and no Angle3, both side edges are spaced by the pipe
                    // diameter.
                    input.Width1 = pipeDiameter;
                    input.Width2 = pipeDiameter;
                }

                // For example, PipeOD 0.2 gives ActualRadius 0.1.
                if (input.ActualRadius == 0)
                    input.ActualRadius = pipeDiameter / 2;

                // leftEnd* values describe the lower end of the side edge on the -X side, and
                // rightEnd* values the lower end of the edge on the +X side, whatever their names
                // suggest.
                double boxWidthOffset = 0, planView = 0;
                double leftEndLengthOffset = 0, leftEndThicknessOffset = 0, leftEndBoxDepthOffset = 0, leftEndBoxWidthOffset = 0;
                double rightEndLengthOffset = 0, rightEndThicknessOffset = 0, rightEndBoxDepthOffset = 0, commonWidth = 0;
                double deltaX = 0, projectionFromFaceToCenter = 0, commonDepth = 0, deltaZ1 = 0;

                double upperEndToLowerEnd = 0;
                double lowerEndCenDepthToOrigin = 0;
                double tempVal2 = 0;
                int sideEdgesProvided;
                bool hasAngle4 = false;
                double leftEndTiltedBoxDepthOffset = 0, leftEndTiltedBoxWidthOffset = 0;
                double rightEndTiltedBoxWidthOffset = 0;
                double angle3ChangeWidth = 0;
                double tempAngle = 0;
                double chamfXOffset = 0, chamfYOffset = 0;
                // Filled by each Intersect call through its out parameter; only the first point is
                // used.
                Collection<BusinessObject> curveIntersections = new Collection<BusinessObject>();
                GeometryIntersectionType graphicIntersectionStatus = GeometryIntersectionType.None;

                double tempAngle2 = 0;

                // The upper ends of the -X side edge (points1) and the +X side edge (points2) as
                // {x, y, z}, with y always -Thickness1/2.
                double[] rightboxPoints1, rightboxPoints2;
                // Local copies: angle4 may be defaulted below without changing input.Angle4.
                double angle1 = input.Angle1;
                double angle2 = input.Angle2;
                double angle3 = input.Angle3;
                double angle4 = input.Angle4;

                // TopShape 1 draws an arc of radius Offset1 centred at x = 0, z = FaceToCenter +
                // RodTakeOut, and the chamfer offsets put both upper ends on that arc. At 180
                // degrees, tempAngle is 0, so the ends sit at x = ±Offset1 at the centre's height,
                // and the arc runs from 0 to 180 degrees.
                if (input.TopShape == 1)// Circle
                {
                    if ((System.Math.Round(angle1 * 180 / System.Math.PI, 5) == 180))
                    {
                        tempAngle = (System.Math.PI - angle1) / 2;
                        chamfXOffset = input.Offset1 * System.Math.Cos(tempAngle);
                        chamfYOffset = input.Offset1 * System.Math.Sin(tempAngle);
                        tempAngle2 = (System.Math.PI - angle1) * 180 / System.Math.PI;
                        tempVal2 = angle1 * 180 / System.Math.PI;
                    }
                    else if (System.Math.Round(angle1 * 180 / System.Math.PI) > 180)
                    {
                        tempAngle = -(System.Math.PI - angle1) / 2;
                        chamfXOffset = input.Offset1 * System.Math.Cos(tempAngle);
                        chamfYOffset = input.Offset1 * System.Math.Sin(tempAngle);
                        tempAngle2 = (angle1 - System.Math.PI) / 2 * 180 / System.Math.PI;
                        tempVal2 = 180 - tempAngle2;
                    }
                    else
                    {
                        // Below 180 degrees the ends drop below the arc centre. For 120 degrees,
                        // tempAngle is 60 degrees, chamfXOffset = 0.5·Offset1 and chamfYOffset ≈
                        // -0.866·Offset1.
                        tempAngle = angle1 / 2;
                        chamfXOffset = input.Offset1 * System.Math.Cos(tempAngle);
                        chamfYOffset = -(input.Offset1 * System.Math.Sin(tempAngle));
                        tempAngle2 = ((2 * System.Math.PI) - (angle1 / 2)) * 180 / System.Math.PI;
                        tempVal2 = (System.Math.PI + (angle1 / 2)) * 180 / System.Math.PI;
                    }
                    rightboxPoints1 = new double[3] { -chamfXOffset, -(input.Thickness1 / 2), (input.FaceToCenter + input.RodTakeOut + chamfYOffset) };
                    rightboxPoints2 = new double[3] { chamfXOffset, -(input.Thickness1 / 2), (input.FaceToCenter + input.RodTakeOut + chamfYOffset) };
                }
                else
                {
                    // Other shapes start the side edges at x = ±Width1/2; a TopShape other than 2,
                    // 3 or 4 leaves their z at 0.
                    rightboxPoints1 = new double[3] { -(input.Width1 / 2), -(input.Thickness1 / 2), 0 };
                    rightboxPoints2 = new double[3] { (input.Width1 / 2), -(input.Thickness1 / 2), 0 };

                    if (input.TopShape == 2)
                    {
                        rightboxPoints1[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1;
                        rightboxPoints2[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1;
                    }
                    else if (input.TopShape == 3)
                    {
                        // The ends are lowered by Width1/4, the radius of the two corner fillets
                        // drawn for this shape.
                        rightboxPoints1[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1 - (input.Width1 / 4);
                        rightboxPoints2[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1 - (input.Width1 / 4);
                    }
                    else if (input.TopShape == 4)
                    {
                        // A 45-degree chamfer gives equal X and Z offsets of ChamfLength·cos45 ≈
                        // 0.7071·ChamfLength, and the side edges start that far below the top.
                        chamfXOffset = input.ChamfLength * System.Math.Cos(System.Math.PI / 4);
                        chamfYOffset = input.ChamfLength * System.Math.Sin(System.Math.PI / 4);
                        rightboxPoints1[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1 - chamfYOffset;
                        rightboxPoints2[2] = input.FaceToCenter + input.RodTakeOut + input.Offset1 - chamfYOffset;
                    }
                }
                // upperEndToLowerEnd is the horizontal distance from the elbow centre (x =
                // ElbowRadius) to a vertical edge at x = -Width1/2. planView is the radius of the
                // pipe's outer arc.
                upperEndToLowerEnd = (input.ElbowRadius + (input.Width1 / 2));
                planView = (input.ElbowRadius + input.ActualRadius);
                // This is the z where the vertical edge x = -Width1/2 meets that arc. With
                // ElbowRadius 1, ActualRadius 0.1 and Width1 0.1: planView = 1.1,
                // upperEndToLowerEnd = 1.05, and z = √0.1075 ≈ 0.328 + FaceToCenter - 1. Abs keeps
                // Sqrt defined when Width1/2 exceeds ActualRadius.
                lowerEndCenDepthToOrigin = System.Math.Sqrt(System.Math.Abs((planView * planView) - (upperEndToLowerEnd * upperEndToLowerEnd))) + input.FaceToCenter - input.ElbowRadius;
                // The horizontal distance from the arc centre to the lower end of the -X edge,
                // later turned into the arc's start angle.
                leftEndBoxWidthOffset = upperEndToLowerEnd;
                hasAngle4 = false;

                if (angle4 != 0)
                    hasAngle4 = true;

                Line3d projectionLine;
                Position graphicIntersectionPoint;
                // Both end positions lie planView from the first position, so this is the arc of
                // radius planView about (ElbowRadius, FaceToCenter - ElbowRadius), starting on the
                // -X side and ending straight above that centre.
                Arc3d pipeOutline = new Arc3d(new Position(input.ElbowRadius, -input.Thickness1 / 2, input.FaceToCenter - input.ElbowRadius), new Vector(0.0, 1.0, 0), new Position(-input.ActualRadius, -input.Thickness1 / 2, input.FaceToCenter - input.ElbowRadius), new Position(input.ElbowRadius, -input.Thickness1 / 2, planView + input.FaceToCenter - input.ElbowRadius));

                // How far the -X edge's lower end moves outward at z = 0 for slope angle2. For
                // example, a top at z = 2 and angle2 = 10 degrees gives about 0.353.
                commonDepth = rightboxPoints1[2] * System.Math.Tan(angle2);

                #region "Right Edge"
                //First Line Start point
                deltaX = rightboxPoints1[0];
                deltaZ1 = rightboxPoints1[2];
                // The sloped -X edge runs from its upper end to (-Width1/2 - commonDepth, 0).
                // Turning it into a surface lets it be intersected with the arc.
                projectionLine = new Line3d((new Position(deltaX, -input.Thickness1 / 2, deltaZ1)), new Position(-input.Width1 / 2 - commonDepth, -input.Thickness1 / 2, 0));
                Projection3d surface1;
                surface1 = new Projection3d(projectionLine, new Vector(0.0, 1.0, 0.0), 1.0, true);
                if (angle2 != 0)
                {
                    surface1.Intersect(pipeOutline, out curveIntersections, out graphicIntersectionStatus);

                    // A null or empty result is read as the sloped right edge missing the pipe
                    // outline, so a tilted edge is forced and Angle4 defaults to 45 degrees.
                    if (curveIntersections == null || curveIntersections.Count == 0)
                    {// Pipe need not be intersected since angle2 is more thus to make it a elbow lug
                        // Only the local angle4 is defaulted; input.Angle4 keeps its value.
                        hasAngle4 = true;
                        if (angle4 == 0)
                            angle4 = System.Math.PI / 4;
                    }
                    else
                    {
                        // When the edge crosses the arc more than once, only the first returned
                        // point becomes the lower end.
                        IPoint newIntersectionPoint = (IPoint)curveIntersections.First();
                        graphicIntersectionPoint = newIntersectionPoint.Position;
                        leftEndLengthOffset = graphicIntersectionPoint.X;
                        leftEndThicknessOffset = graphicIntersectionPoint.Y;
                        leftEndBoxDepthOffset = graphicIntersectionPoint.Z;
                        // Same measure as before: ElbowRadius minus the lower end's x.
                        leftEndBoxWidthOffset = input.ElbowRadius - leftEndLengthOffset;
                    }
                }
                else // Angle2 = 0
                {
                    // With no slope, the edge is vertical at x = -Width1/2 and ends at the arc
                    // point computed above, so no intersection is needed.
                    leftEndLengthOffset = -input.Width1 / 2;
                    leftEndThicknessOffset = -input.Thickness1 / 2;
                    leftEndBoxDepthOffset = lowerEndCenDepthToOrigin;
                }
                // A radial line from the arc centre, angle4 above the -X direction, with length
                // 5·planView so it passes the arc. Where it crosses the sloped edge's surface
                // becomes the edge's new lower end, and a tilted edge joins that point to where
                // the radial line meets the arc.
                if (hasAngle4)
                {
                    projectionLine = new Line3d(new Position(input.ElbowRadius, -input.Thickness1 / 2, input.FaceToCenter - input.ElbowRadius), new Vector(-System.Math.Cos(angle4), 0.0, System.Math.Sin(angle4)), 5 * planView);
                    surface1.Intersect(projectionLine, out curveIntersections, out graphicIntersectionStatus);
                    // With no crossing, the Angle4 edge is dropped and the vertical-edge values
                    // are restored.
                    if (curveIntersections.Count == 0)
                    {
                        hasAngle4 = false;
                        leftEndLengthOffset = -input.Width1 / 2;
                        leftEndThicknessOffset = -input.Thickness1 / 2;
                        leftEndBoxDepthOffset = lowerEndCenDepthToOrigin;
                    }
                    else
                    {
                        IPoint newIntersectionPoint1 = (IPoint)curveIntersections.First();
                        graphicIntersectionPoint = newIntersectionPoint1.Position;
                        leftEndLengthOffset = graphicIntersectionPoint.X;
                        leftEndThicknessOffset = graphicIntersectionPoint.Y;
                        leftEndBoxDepthOffset = graphicIntersectionPoint.Z;
                        // The arc point on the radial line, as x, y, z. With ElbowRadius 1,
                        // ActualRadius 0.1 and angle4 45 degrees: x ≈ 1 - 1.1·0.7071 ≈ 0.222, z ≈
                        // 0.778 + FaceToCenter - 1.
                        leftEndTiltedBoxDepthOffset = -(planView * System.Math.Cos(angle4) - input.ElbowRadius);
                        leftEndTiltedBoxWidthOffset = -input.Thickness1 / 2;
                        rightEndTiltedBoxWidthOffset = planView * System.Math.Sin(angle4) + input.FaceToCenter - input.ElbowRadius;
                        // This equals planView·cos(angle4), so the start angle computed next comes
                        // out as angle4 itself.
                        leftEndBoxWidthOffset = input.ElbowRadius - leftEndTiltedBoxDepthOffset;
                    }
                }
                // The arc's start angle in degrees, measured from -X toward +Z. For a horizontal
                // distance of 1.05 and planView 1.1, acos(0.9545) ≈ 17.3 degrees.
                angle3ChangeWidth = System.Math.Acos(leftEndBoxWidthOffset / planView) * 180 / System.Math.PI;

                if (hasAngle4) //recalculation
                    leftEndBoxWidthOffset = leftEndBoxWidthOffset - (leftEndLengthOffset - leftEndTiltedBoxDepthOffset);

                #endregion"Right Edge"

                #region "Left Edge"

                // The +X edge slopes outward by commonWidth at z = 0 and must meet the arc,
                // otherwise there is no valid profile.
                if (angle3 != 0)
                {
                    commonWidth = rightboxPoints2[2] * System.Math.Tan(angle3);

                    projectionLine = new Line3d(new Position(rightboxPoints2[0], rightboxPoints2[1], rightboxPoints2[2]), new Position(input.Width1 / 2 + commonWidth, -input.Thickness1 / 2, 0));

                    surface1 = new Projection3d(projectionLine, new Vector(0.0, 1.0, 0), 1.0, true);
                    surface1.Intersect(pipeOutline, out curveIntersections, out graphicIntersectionStatus);

                    if (curveIntersections.Count == 0)
                    {
                        // An error is set and the method returns with no output.
                        this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(265, "Angle3 value is not given Properly"));
                        return;
                    }
                    IPoint newIntersectionPoint2 = (IPoint)curveIntersections.First();
                    graphicIntersectionPoint = newIntersectionPoint2.Position;
                    rightEndLengthOffset = graphicIntersectionPoint.X;
                    rightEndThicknessOffset = graphicIntersectionPoint.Y;
                    rightEndBoxDepthOffset = graphicIntersectionPoint.Z;

                    // Works out to rightEndLengthOffset - leftEndLengthOffset, the horizontal span
                    // between the two lower ends, and it overwrites input.Width2.
                    input.Width2 = leftEndBoxWidthOffset - input.ElbowRadius + rightEndLengthOffset;
                    // The horizontal distance from the arc centre to the +X lower end.
                    boxWidthOffset = leftEndBoxWidthOffset - input.Width2;
                }
                else
                {
                    // The right lower end is Width2 to +X of the left one, with its z found on the
                    // arc. With leftEndBoxWidthOffset 1.05, Width2 0.1 and planView 1.1:
                    // boxWidthOffset = 0.95, and √(1.21 - 0.9025) ≈ 0.5545 gives z = 0.5545 +
                    // FaceToCenter - 1.
                    boxWidthOffset = leftEndBoxWidthOffset - input.Width2;

                    projectionFromFaceToCenter = System.Math.Sqrt(System.Math.Abs(planView * planView - boxWidthOffset * boxWidthOffset));
                    rightEndLengthOffset = leftEndLengthOffset + input.Width2;
                    rightEndThicknessOffset = -input.Thickness1 / 2;
                    rightEndBoxDepthOffset = projectionFromFaceToCenter + input.FaceToCenter - input.ElbowRadius;
                }
                // The arc's end angle in degrees. For example, acos(0.95/1.1) ≈ 30.3, so the arc
                // runs from about 17.3 to 30.3 degrees.
                tempAngle = System.Math.Acos(boxWidthOffset / planView) * 180 / System.Math.PI;
                #endregion"Left Edge"

                if (input.TopShape == 3 || input.TopShape == 4)
                    sideEdgesProvided = 6;
                else
                    sideEdgesProvided = 4;

                if (hasAngle4)
                    sideEdgesProvided += 1;

                #region "Top Edge"

                // The arc is made in the helper's XY plane with sweep tempVal2 - tempAngle2 and
                // rotated about Z to start at tempAngle2. A 90-degree turn about X then maps (x,
                // y, 0) to (x, 0, y), and the arc is moved to (0, -Thickness1/2, FaceToCenter +
                // RodTakeOut). Its ends then match the upper ends of both side edges.
                if (input.TopShape == 1)
                {
                    geometryHelper.ActivePosition = new Position(0, 0, 0);
                    geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0.0));
                    mat.SetIdentity();
                    mat.Rotate(tempAngle2 * System.Math.PI / 180, new Vector(0, 0, 1));

                    Arc3d flange = geometryHelper.CreateArc(null, input.Offset1, (tempVal2 - tempAngle2) * System.Math.PI / 180);
                    flange.Transform(mat);
                    // Each step uses a new matrix, so rotations happen about the origin before the
                    // translation.
                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    flange.Transform(mat);
                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Translate(new Vector(0, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut));
                    flange.Transform(mat);
                    curves.Add(flange);
                }
                else if (input.TopShape == 2)
                {
                    // A flat top joining the two upper ends.
                    curves.Add(new Line3d((new Position(rightboxPoints1[0], rightboxPoints1[1], rightboxPoints1[2])), (new Position(rightboxPoints2[0], rightboxPoints2[1], rightboxPoints2[2]))));
                }

                else if (input.TopShape == 3)
                {
                    // A short flat top between x = ±Width1/4. Two quarter fillets of radius
                    // Width1/4 then join it down to the upper ends at x = ±Width1/2, Width1/4
                    // lower.
                    curves.Add(new Line3d(new Position(-input.Width1 / 4, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1), new Position(input.Width1 / 4, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1)));
                    geometryHelper = new SymbolGeometryHelper();
                    geometryHelper.ActivePosition = new Position(0, 0, 0);
                    geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0.0));
                    mat.SetIdentity();
                    // Turning the 0 to 90 degree arc by 90 degrees about Z gives 90 to 180.
                    // Centred at (-Width1/4, top - Width1/4), it runs from (-Width1/4, top) to
                    // (-Width1/2, top - Width1/4).
                    mat.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    Arc3d filletCurve;
                    filletCurve = geometryHelper.CreateArc(null, input.Width1 / 4, System.Math.PI / 2);
                    filletCurve.Transform(mat);
                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    filletCurve.Transform(mat);
                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Translate(new Vector(-input.Width1 / 4, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1 - input.Width1 / 4));
                    filletCurve.Transform(mat);
                    curves.Add(filletCurve);

                    // The second fillet keeps its 0 to 90 degree span, so centred at (Width1/4,
                    // top - Width1/4) it joins (Width1/2, top - Width1/4) to (Width1/4, top).
                    geometryHelper = new SymbolGeometryHelper();
                    geometryHelper.ActivePosition = new Position(0, 0, 0);
                    geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0.0));
                    Arc3d fillet2Curve;
                    fillet2Curve = geometryHelper.CreateArc(null, input.Width1 / 4, System.Math.PI / 2);

                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    fillet2Curve.Transform(mat);
                    mat = new Matrix4X4();
                    mat.SetIdentity();
                    mat.Translate(new Vector(input.Width1 / 4, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1 - input.Width1 / 4));
                    fillet2Curve.Transform(mat);
                    curves.Add(fillet2Curve);
                }
                else if (input.TopShape == 4)
                {
                    // The top is shortened by chamfXOffset at each end, and two 45-degree lines
                    // join it to the upper ends of the side edges.
                    curves.Add(new Line3d((new Position(-input.Width1 / 2 + chamfXOffset, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1)),
                        (new Position(input.Width1 / 2 - chamfXOffset, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1))));

                    curves.Add(new Line3d((new Position(-input.Width1 / 2 + chamfXOffset, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1)),
                        (new Position(-input.Width1 / 2, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1 - chamfYOffset))));

                    curves.Add(new Line3d((new Position(input.Width1 / 2 - chamfXOffset, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1)),
                        (new Position(input.Width1 / 2, -input.Thickness1 / 2, input.FaceToCenter + input.RodTakeOut + input.Offset1 - chamfYOffset))));
                }
                #endregion

                //plate surface
                curves.Add(new Line3d((new Position(rightboxPoints1[0], rightboxPoints1[1], rightboxPoints1[2])),
                    (new Position(leftEndLengthOffset, leftEndThicknessOffset, leftEndBoxDepthOffset))));
                // The +X side edge, from its upper end to the lower end found in the Left Edge
                // region.
                curves.Add(new Line3d((new Position(rightboxPoints2[0], rightboxPoints2[1], rightboxPoints2[2])),
                    (new Position(rightEndLengthOffset, rightEndThicknessOffset, rightEndBoxDepthOffset))));

                // The arc between the two lower ends along the pipe outline. The rotations and
                // translation below, applied in this order, map the helper's angle θ to
                // (ElbowRadius - planView·cosθ, -Thickness1/2, FaceToCenter - ElbowRadius +
                // planView·sinθ). So the arc runs from angle3ChangeWidth to tempAngle on
                // pipeOutline.
                geometryHelper = new SymbolGeometryHelper();
                geometryHelper.ActivePosition = new Position(0, 0, 0);
                geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0.0));
                mat = new Matrix4X4();
                mat.SetIdentity();
                mat.Rotate(angle3ChangeWidth * System.Math.PI / 180, new Vector(0, 0, 1));
                Arc3d extendArc = geometryHelper.CreateArc(null, planView, ((tempAngle - angle3ChangeWidth) * System.Math.PI / 180));
                extendArc.Transform(mat);
                mat = new Matrix4X4();
                mat.SetIdentity();
                mat.Rotate(System.Math.PI * 3 / 2, new Vector(0, 1, 0.0));
                extendArc.Transform(mat);
                mat = new Matrix4X4();
                mat.SetIdentity();
                mat.Rotate(System.Math.PI * 3 / 2, new Vector(0, 0, 1));
                extendArc.Transform(mat);
                mat = new Matrix4X4();
                mat.SetIdentity();
                mat.Translate(new Vector(input.FaceToCenter - input.ElbowRadius, -input.Thickness1 / 2, -input.ElbowRadius));
                extendArc.Transform(mat);
                mat = new Matrix4X4();
                mat.SetIdentity();
                mat.Rotate(System.Math.PI * 3 / 2, new Vector(0, 1, 0.0));
                extendArc.Transform(mat);

                curves.Add(extendArc);

                // The tilted edge closes the gap between the sloped edge's lower end and the arc's
                // start at angle4.
                if (hasAngle4)
                    curves.Add(new Line3d((new Position(leftEndLengthOffset, leftEndThicknessOffset, leftEndBoxDepthOffset)),
                            (new Position(leftEndTiltedBoxDepthOffset, leftEndTiltedBoxWidthOffset, rightEndTiltedBoxWidthOffset))));

                // Projected by Thickness1 along +Y from y = -Thickness1/2, so the plate spans
                // ±Thickness1/2 before the caller's Matrix places it.
                Projection3d lugSymbolBody = new Projection3d(new ComplexString3d(curves), new Vector(0.0, 1.0, 0.0), input.Thickness1, true);
                lugSymbolBody.Transform(Matrix);
                outputs.Add(outputName, lugSymbolBody);
            }
            catch
            {
                // A message set earlier, including the Angle1 warning, is kept, and then no error
                // is added for the exception.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(260, "Error in AddElbowLug"));
                    return;
                }
            }
        }

        /// <summary>
        /// The method is used to create body for Pin.
        /// </summary>
        /// <param name="pin">The PinInputs.</param>
        /// <param name="matrix">The Matrix for transforming the body.</param>
        /// <param name="outputcoll">The Output Dictionary.</param>
        /// <param name="output">The OutputName.</param>
        public void AddPin(SmartPartComponentDefinition.PinInputs pin, Matrix4X4 matrix, OutputDictionary outputcoll, string output)
        {
            try
            {
                SymbolGeometryHelper geometryHelper = new SymbolGeometryHelper();
                // The cylinder starts at y = -PinLength/2, oriented along Y, so it is centred on
                // the origin and spans ±PinLength/2.
                geometryHelper.ActivePosition = new Position(0, -pin.PinLength / 2, 0);
                geometryHelper.SetOrientation(new Vector(0, 1, 0), new Vector(0, 0, 1));
                Projection3d pinBody = geometryHelper.CreateCylinder(null, pin.PinDiameter / 2, pin.PinLength);
                pinBody.Transform(matrix);
                // Output names add fixed suffixes to the given name, so one call adds one to three
                // entries.
                outputcoll.Add(output + "Pin", pinBody);

                // The cotter pins are built when any one of the three cotter values is nonzero.
                if (pin.CotterDiameter != 0 || pin.CotterLength != 0 || pin.CotterOffset != 0)
                {
                    // The first cotter runs along Z, centred on z = 0, at y = PinLength/2 -
                    // CotterOffset. For example, PinLength 0.1 and CotterOffset 0.01 give y =
                    // 0.04.
                    geometryHelper.ActivePosition = new Position(0, pin.PinLength / 2 - pin.CotterOffset, -pin.CotterLength / 2);
                    geometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    Projection3d cotterPinSymbolBody1 = geometryHelper.CreateCylinder(null, pin.CotterDiameter / 2, pin.CotterLength);
                    cotterPinSymbolBody1.Transform(matrix);
                    outputcoll.Add(output + "CotterPin1", cotterPinSymbolBody1);

                    // The second cotter mirrors the first at y = -0.04 in that example and reuses
                    // the orientation set for the first.
                    geometryHelper.ActivePosition = new Position(0, -(pin.PinLength / 2 - pin.CotterOffset), -pin.CotterLength / 2);
                    Projection3d cotterPinSymbolBody2 = geometryHelper.CreateCylinder(null, pin.CotterDiameter / 2, pin.CotterLength);
                    cotterPinSymbolBody2.Transform(matrix);
                    outputcoll.Add(output + "CotterPin2", cotterPinSymbolBody2);
                }
            }
            catch
            {
                // As in AddElbowLug, a message set earlier is kept rather than replaced by this
                // generic one.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.LOCALIZEBALE_ERROR, SmartPartLocalizer.GetString(17, "Error in AddPin"));
                    return;
                }
            }

        }
    }
}
