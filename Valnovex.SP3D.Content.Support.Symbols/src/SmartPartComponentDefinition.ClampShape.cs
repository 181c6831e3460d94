using System;
using System.Text;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// All lengths share one unit; the inner radius is diameter1 / 2 and the outer radius adds
        /// thickness1 to it. Heights are measured from the circle's centre, so a lug tip at height1
        /// sits height1 above the origin on +Z. angle1 is added to degree values throughout the
        /// geometry, while rotAngle goes straight to Matrix4X4.Rotate. width1 and width2 are the
        /// extrusion lengths of the two profiles, and their signs also choose which profiles get
        /// built.
        /// </summary>
        public void AddClampShape(double diameter1, double thickness1, double width1, double width2, double height1, double height2, double gap1, double gap2, double angle1, OutputDictionary outputs, string outputName, string name = "None", double rotAngle = 0, bool isRaiser = false)
        {
            try
            {
                // A zero width2 takes width1, so in that case the later width2 >= 0 and width2 < 0
                // tests follow the sign of width1.
                if (width2 == 0) width2 = width1;
                // Naming scheme for the derived values: Angle values are degrees measured from +Z.
                // Inner values lie on the inner circle and outer values on the outer circle, while
                // Lug values are the tip corners of the second lug. Start and End are that lug's
                // two walls, one on each side of angle1. Every value stays 0 unless the block that
                // sets it runs, and the edge tests further down rely on that default.
                double outerGapAngle = 0;
                double innerGapAngle = 0;
                double innerStartAngle = 0;
                double innerEndAngle = 0;
                double outerStartAngle = 0;
                double outerEndAngle = 0;
                double innerLugStartAngle = 0;
                double innerLugEndAngle = 0;
                double outerLugStartAngle = 0;
                double outerLugEndAngle = 0;
                double innerGapHeight = 0;
                double outerGapHeight = 0;
                double innerStartY = 0;
                double innerLugStartY = 0;
                double innerEndY = 0;
                double innerLugEndY = 0;
                double outerStartY = 0;
                double outerLugStartY = 0;
                double outerEndY = 0;
                double outerLugEndY = 0;
                double innerStartZ = 0;
                double innerLugStartZ = 0;
                double innerEndZ = 0;
                double innerLugEndZ = 0;
                double outerStartZ = 0;
                double outerLugStartZ = 0;
                double outerEndZ = 0;
                double outerLugEndZ = 0;
                double outerSideHeight = 0;
                double outerEdgeHeight = 0;
                double edgeOffset = 0;
                double innerEdgeHeight = 0;
                double outerArcAngle1 = 0;
                double outerArcAngle2 = 0;
                double innerArcEndAngle = 0;
                double innerArcStartAngle = 0;
                double innerSideHeight = 0;
                double outerLugRadius = 0;
                double innerLugRadius = 0;

                // The helper, the matrix and the curve list are shared by all branches below. Each
                // branch resets the helper's frame and the matrix before it uses them.
                SymbolGeometryHelper aSymbolGeomHelper = new SymbolGeometryHelper();
                Matrix4X4 rotation = new Matrix4X4();
                System.Collections.ObjectModel.Collection<ICurve> curves = new System.Collections.ObjectModel.Collection<ICurve>();
                // When angle1 equals exactly 2π, the second lug copies the first lug's height and
                // gap.
                if (angle1 == 2 * Math.PI)
                {
                    height2 = height1;
                    gap2 = gap1;
                }
                // A lug whose height is below the outer radius would not stand clear of the band,
                // so its height is cleared to 0 and the lug is left out. Only one height is
                // cleared per call: if height1 is cleared, height2 is not tested. Example:
                // diameter1 = 100 and thickness1 = 5 give an outer radius of 55, so height1 = 40
                // becomes 0 and only the second lug is drawn.
                if (height1 < (diameter1 / 2) + thickness1)
                    height1 = 0;
                else if (height2 < (diameter1 / 2) + thickness1)
                    height2 = 0;
                // This is the half-angle, in degrees, at which the outer face of a top-lug wall
                // meets the outer circle; that face is offset gap1/2 + thickness1 from the Z axis.
                // Example: diameter1 = 100, thickness1 = 5 and gap1 = 10 give asin(10 / 55) =
                // 10.48 degrees. Math.Asin returns NaN when its ratio exceeds 1, which happens
                // when gap1 / 2 is larger than the inner radius.
                outerGapAngle = ((Math.Asin(((gap1 / 2) + thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI);
                // The same half-angle for the inner face, which is offset gap1/2, on the inner
                // circle: asin(5 / 50) = 5.74 degrees in the example.
                innerGapAngle = ((Math.Asin((gap1 / 2) / (diameter1 / 2))) * 180 / Math.PI);
                // These are the Z values where the top-lug walls leave their circles, and they
                // form the lower ends of the wall lines. In the example, 50·cos(5.74°) = 49.75 on
                // the inside and 55·cos(10.48°) = 54.08 on the outside, the same as sqrt(55² −
                // 10²).
                innerGapHeight = Math.Cos(innerGapAngle * (Math.PI / 180)) * (diameter1 / 2);
                outerGapHeight = Math.Cos(outerGapAngle * (Math.PI / 180)) * ((diameter1 / 2) + thickness1);
                // Points for the second lug are only derived when it has a height. With height2 =
                // 0, every Start, End and Lug value stays 0.
                if (height2 > 0)
                {
                    // The inner and outer wall crossings of the second lug are angle1 minus and
                    // plus half-angles built the same way as at the top, here from gap2.
                    innerStartAngle = (angle1 - ((Math.Asin((gap2 / 2) / (diameter1 / 2))) * 180 / Math.PI));
                    innerEndAngle = (angle1 + ((Math.Asin((gap2 / 2) / (diameter1 / 2))) * 180 / Math.PI));
                    outerStartAngle = (angle1 - ((Math.Asin(((gap2 / 2) + thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI));
                    outerEndAngle = (angle1 + ((Math.Asin(((gap2 / 2) + thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI));
                    // Each tip corner uses the angle atan(halfWidth / height2) and the radius
                    // sqrt(height2² + halfWidth²). A point at that angle and radius lies height2
                    // out along the angle1 direction and halfWidth to one side of it. Example:
                    // angle1 = 180, gap2 = 10 and height2 = 80 give innerLugStartAngle = 176.42
                    // and innerLugRadius = 80.16, so Y ≈ 5 and Z ≈ −80.
                    innerLugStartAngle = (angle1 - ((Math.Atan((gap2 / 2) / height2)) * 180 / Math.PI));
                    innerLugEndAngle = (angle1 + ((Math.Atan((gap2 / 2) / height2)) * 180 / Math.PI));
                    outerLugStartAngle = (angle1 - ((Math.Atan(((gap2 / 2) + thickness1) / height2)) * 180 / Math.PI));
                    outerLugEndAngle = (angle1 + ((Math.Atan(((gap2 / 2) + thickness1) / height2)) * 180 / Math.PI));
                    outerLugRadius = Math.Sqrt((height2 * height2) + (((gap2 / 2) + thickness1) * ((gap2 / 2) + thickness1)));
                    innerLugRadius = Math.Sqrt((height2 * height2) + ((gap2 / 2)) * ((gap2 / 2)));
                    // Degrees are converted to radians here. Y takes the sine and Z the cosine, so
                    // 0 degrees points along +Z and the angle grows toward +Y. Most profile lines
                    // then use these Y values negated.
                    innerStartY = Math.Sin(innerStartAngle * (Math.PI / 180)) * (diameter1 / 2);
                    innerStartZ = Math.Cos(innerStartAngle * (Math.PI / 180)) * (diameter1 / 2);
                    innerLugStartY = Math.Sin(innerLugStartAngle * (Math.PI / 180)) * (innerLugRadius);
                    innerLugStartZ = Math.Cos(innerLugStartAngle * (Math.PI / 180)) * (innerLugRadius);
                    innerEndY = Math.Sin(innerEndAngle * (Math.PI / 180)) * (diameter1 / 2);
                    innerEndZ = Math.Cos(innerEndAngle * (Math.PI / 180)) * (diameter1 / 2);
                    innerLugEndY = Math.Sin(innerLugEndAngle * (Math.PI / 180)) * (innerLugRadius);
                    innerLugEndZ = Math.Cos(innerLugEndAngle * (Math.PI / 180)) * (innerLugRadius);
                    outerStartY = Math.Sin(outerStartAngle * (Math.PI / 180)) * ((diameter1 / 2) + thickness1);
                    outerStartZ = Math.Cos(outerStartAngle * (Math.PI / 180)) * ((diameter1 / 2) + thickness1);
                    outerLugStartY = Math.Sin(outerLugStartAngle * (Math.PI / 180)) * outerLugRadius;
                    outerLugStartZ = Math.Cos(outerLugStartAngle * (Math.PI / 180)) * outerLugRadius;
                    outerEndY = Math.Sin(outerEndAngle * (Math.PI / 180)) * ((diameter1 / 2) + thickness1);
                    outerEndZ = Math.Cos(outerEndAngle * (Math.PI / 180)) * ((diameter1 / 2) + thickness1);
                    outerLugEndY = Math.Sin(outerLugEndAngle * (Math.PI / 180)) * outerLugRadius;
                    outerLugEndZ = Math.Cos(outerLugEndAngle * (Math.PI / 180)) * outerLugRadius;
                }

                // When both gaps are within 1e-6 of zero, the walls would touch, and a wall offset
                // of 0.1 degrees of arc is used in place of a gap. Only the angle1 == 180 branches
                // use these edge values, and they detect them by edgeOffset and innerEdgeHeight
                // being non-zero.
                if (gap1 > -0.000001 && gap1 < 0.000001 && gap2 > -0.000001 && gap2 < 0.000001)
                {
                    // Example: diameter1 = 100 gives edgeOffset = 50·sin(0.1°) ≈ 0.0873 and
                    // innerEdgeHeight ≈ 49.9999.
                    edgeOffset = Math.Sin(0.1 * (Math.PI / 180)) * diameter1 / 2;
                    innerEdgeHeight = Math.Cos(0.1 * (Math.PI / 180)) * diameter1 / 2;
                    innerSideHeight = diameter1 / 2;
                    // This is the Z where the outer face, offset thickness1 + edgeOffset from the
                    // axis, meets the outer circle.
                    outerEdgeHeight = Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (thickness1 + edgeOffset) * (thickness1 + edgeOffset));
                    // Which lug survived decides the arc angles. With the top lug, the 0.1-degree
                    // inner arc sits at 180 degrees, and otherwise it sits at 0 degrees. The two
                    // outer half-angles swap roles between the two cases.
                    if (height1 != 0)
                    {
                        innerArcEndAngle = 179.9;
                        innerArcStartAngle = 180;
                        // Example with diameter1 = 100 and thickness1 = 5: outerArcAngle1 =
                        // asin(5.0873 / 55) ≈ 5.31 degrees and outerArcAngle2 = asin(5 / 55) ≈
                        // 5.22 degrees.
                        outerArcAngle1 = ((Math.Asin((edgeOffset + thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI);
                        outerArcAngle2 = ((Math.Asin((thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI);
                    }
                    else
                    {
                        innerArcEndAngle = 0;
                        innerArcStartAngle = -0.1;
                        outerArcAngle1 = ((Math.Asin((thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI);
                        outerArcAngle2 = ((Math.Asin((edgeOffset + thickness1) / ((diameter1 / 2) + thickness1))) * 180 / Math.PI);
                    }
                }
                // With both lugs present, the ring is split at the lugs into two profiles. side1
                // runs from the top lug's −Y wall round to the second lug's start wall, and side2
                // runs from the +Y wall round to its end wall.
                if (height1 > 0 && height2 > 0)
                {
                    // A negative width1 skips side1 here; the width1 < 0 block below builds a
                    // side1 from the second side's walls instead.
                    if (width1 >= 0)
                    {
                        // The top-lug wall lies in the plane x = -width1/2. It rises up the inner
                        // face at y = -gap1/2 from the inner circle to height1, crosses the lug
                        // top by thickness1, and comes down the outer face to the outer circle.
                        curves.Add(new Line3d(new Position(-width1 / 2, -gap1 / 2, innerGapHeight),
                                                   new Position(-width1 / 2, -(gap1 / 2), height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (-gap1 / 2), height1),
                                                         new Position(-width1 / 2, (-gap1 / 2) - thickness1, height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (-gap1 / 2) - thickness1, height1),
                                                         new Position(-width1 / 2, (-gap1 / 2) - thickness1, outerGapHeight)));

                        // Every arc starts from the same frame, with its origin at (0,0,0) and X
                        // and Y as the helper's axes, so only the transforms below decide where
                        // the arc lands.
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        // SetIdentity clears the shared matrix before a new transform is built in
                        // it. Each later step builds a fresh matrix for the same reason.
                        rotation.SetIdentity();
                        // This Z rotation is applied while the arc still lies in XY, so it sets
                        // where the sweep starts.
                        rotation.Rotate((Math.PI - (outerStartAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        // The outer arc sweeps from the top lug's outer face to the second lug's
                        // start face. With angle1 = 180 and the example values, outerStartAngle =
                        // 169.52 and the sweep is 169.52 − 10.48 = 159.04 degrees.
                        Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-outerGapAngle) + outerStartAngle) * Math.PI / 180);
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        // A quarter turn about Y stands the arc up from the XY plane into the YZ
                        // plane, where the profile lines are drawn.
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        // The half turn about Z negates Y (and X), which matches the negated Y
                        // values of the lug lines.
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        // The shift to x = -width1/2 comes last, putting the arc in the plane of
                        // the lines. Shifting before the rotations would carry the offset round
                        // with them.
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc1.Transform(rotation);
                        curves.Add(arc1);

                        // These lines trace the second lug's start wall: out from the inner circle
                        // to the inner tip corner, across the tip, and back down to the outer
                        // circle.
                        curves.Add(new Line3d(new Position(-width1 / 2, -innerStartY, innerStartZ), new Position(-width1 / 2, -innerLugStartY, innerLugStartZ)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -innerLugStartY, innerLugStartZ), new Position(-width1 / 2, -outerLugStartY, outerLugStartZ)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -outerLugStartY, outerLugStartZ), new Position(-width1 / 2, -outerStartY, outerStartZ)));

                        // A fresh helper is used for the inner arc and framed the same way as the
                        // first.
                        aSymbolGeomHelper = new SymbolGeometryHelper();
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate((Math.PI - (innerStartAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        // The inner arc closes the profile from the second lug's inner wall back
                        // to the top lug's inner face. In the example it sweeps 174.26 − 5.74 =
                        // 168.52 degrees.
                        Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((-innerGapAngle) + innerStartAngle) * Math.PI / 180);
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc.Transform(rotation);
                        curves.Add(arc);

                        Vector ex = new Vector(1, 0, 0);
                        // The profile lies in x = -width1/2, so extruding by width1 along +X
                        // centres the solid on x = 0.
                        Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                        // The rotAngle and raiser steps at the end look the solid up again by this
                        // key.
                        outputs.Add(outputName + "side1", aProj);
                    }

                    if (width2 >= 0)
                    {
                        // side2 is only built when angle1 is below 359.999999; for angles nearer a
                        // full turn only side1 exists.
                        if (angle1 < 359.999999 && angle1 < 360.000001)
                        {
                            // side2 starts a new curve list, so none of side1's curves carry over.
                            curves = new System.Collections.ObjectModel.Collection<ICurve>();
                            // This mirrors the top-lug wall on the +Y side, in the plane x =
                            // -width2/2.
                            curves.Add(new Line3d(new Position(-width2 / 2, gap1 / 2, innerGapHeight), new Position(-width2 / 2, (gap1 / 2), height1)));
                            curves.Add(new Line3d(new Position(-width2 / 2, ((gap1 / 2)), height1), new Position(-width2 / 2, ((gap1 / 2)) + thickness1, height1)));
                            curves.Add(new Line3d(new Position(-width2 / 2, ((gap1 / 2)) + thickness1, height1), new Position(-width2 / 2, ((gap1 / 2)) + thickness1, outerGapHeight)));
                            aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                            aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                            rotation.SetIdentity();
                            // The arcs of side2 are placed from outerGapAngle and outerEndAngle,
                            // the faces on the +Y side, instead of the start values that side1
                            // uses.
                            rotation.Rotate((Math.PI + (outerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                            Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-outerEndAngle) - outerGapAngle) * Math.PI / 180);
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Translate(new Vector(-width2 / 2, 0, 0));
                            arc1.Transform(rotation);
                            curves.Add(arc1);

                            // These lines trace the second lug's end wall, the counterpart of
                            // side1's start wall.
                            curves.Add(new Line3d(new Position(-width2 / 2, -innerEndY, innerEndZ), new Position(-width2 / 2, -innerLugEndY, innerLugEndZ)));
                            curves.Add(new Line3d(new Position(-width2 / 2, -innerLugEndY, innerLugEndZ), new Position(-width2 / 2, -outerLugEndY, outerLugEndZ)));
                            curves.Add(new Line3d(new Position(-width2 / 2, -outerLugEndY, outerLugEndZ), new Position(-width2 / 2, -outerEndY, outerEndZ)));

                            aSymbolGeomHelper = new SymbolGeometryHelper();
                            aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                            aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate((Math.PI + (innerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                            // The inner arc of side2 is built from innerGapAngle and
                            // innerEndAngle, mirroring the outer arc above.
                            Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((-innerEndAngle) - innerGapAngle) * Math.PI / 180);
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Translate(new Vector(-width2 / 2, 0, 0));
                            arc.Transform(rotation);
                            curves.Add(arc);

                            Vector ex = new Vector(1, 0, 0);
                            // side2 is extruded by its own width; the later transforms only
                            // include it in their last case.
                            Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width2, true);
                            outputs.Add(outputName + "side2", aProj);
                        }
                    }

                    // When width1 is negative, side1 is built from the +Y walls and extruded by
                    // width2. This block appends to whatever the curve list holds at this point
                    // rather than starting a new list.
                    if (width1 < 0)
                    {
                        // This is an exact comparison, so any angle1 other than 360 builds the
                        // profile.
                        if (angle1 != 360)
                        {
                            curves.Add(new Line3d(new Position(-width2 / 2, gap1 / 2, innerGapHeight), new Position(-width2 / 2, (gap1 / 2), height1)));
                            curves.Add(new Line3d(new Position(-width2 / 2, ((gap1 / 2)), height1), new Position(-width2 / 2, ((gap1 / 2)) + thickness1, height1)));
                            curves.Add(new Line3d(new Position(-width2 / 2, ((gap1 / 2)) + thickness1, height1), new Position(-width2 / 2, ((gap1 / 2)) + thickness1, outerGapHeight)));
                            aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                            aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                            rotation.SetIdentity();
                            // Here the first rotation is about Z, as in the width2 >= 0 block.
                            rotation.Rotate((Math.PI + (outerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                            Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-outerEndAngle) - outerGapAngle) * Math.PI / 180);
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                            arc1.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Translate(new Vector(-width2 / 2, 0, 0));
                            arc1.Transform(rotation);
                            curves.Add(arc1);
                            curves.Add(new Line3d(new Position(-width2 / 2, -innerEndY, innerEndZ), new Position(-width2 / 2, -innerLugEndY, innerLugEndZ)));
                            curves.Add(new Line3d(new Position(-width2 / 2, -innerLugEndY, innerLugEndZ), new Position(-width2 / 2, -outerLugEndY, outerLugEndZ)));
                            curves.Add(new Line3d(new Position(-width2 / 2, -outerLugEndY, outerLugEndZ), new Position(-width2 / 2, -outerEndY, outerEndZ)));

                            aSymbolGeomHelper = new SymbolGeometryHelper();
                            aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                            aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate((Math.PI + (innerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                            Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((-innerEndAngle) - innerGapAngle) * Math.PI / 180);
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                            arc.Transform(rotation);

                            rotation = new Matrix4X4();
                            rotation.SetIdentity();
                            rotation.Translate(new Vector(-width2 / 2, 0, 0));
                            arc.Transform(rotation);
                            curves.Add(arc);

                            Vector ex = new Vector(1, 0, 0);
                            Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width2, true);
                            outputs.Add(outputName + "side1", aProj);
                        }
                    }
                }
                else if (height1 > 0 && height2 <= 0 && angle1 != 180)
                {
                    curves = new System.Collections.ObjectModel.Collection<ICurve>();
                    curves.Add(new Line3d(new Position(-width1 / 2, -gap1 / 2, innerGapHeight), new Position(-width1 / 2, -(gap1 / 2), height1)));
                    curves.Add(new Line3d(new Position(-width1 / 2, (-gap1 / 2), height1), new Position(-width1 / 2, (-gap1 / 2) - thickness1, height1)));
                    curves.Add(new Line3d(new Position(-width1 / 2, (-gap1 / 2) - thickness1, height1), new Position(-width1 / 2, (-gap1 / 2) - thickness1, outerGapHeight)));
                    aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                    rotation.SetIdentity();
                    // The outer arc starts at outerGapAngle and goes round all but the lug
                    // opening, 360 − 2·10.48 = 339.04 degrees in the example.
                    rotation.Rotate((outerGapAngle * Math.PI / 180), new Vector(0.0, 0.0, 1.0));
                    Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, (2 * Math.PI - ((2 * outerGapAngle) * Math.PI / 180)));
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    // This branch uses 3π/2, the opposite quarter turn about Y from the one the
                    // other branches use.
                    rotation.Rotate(3 * Math.PI / 2, new Vector(0, 1, 0));
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Translate(new Vector(-width1 / 2, 0, 0));
                    arc1.Transform(rotation);
                    curves.Add(arc1);
                    // The second top-lug wall lies on +Y at gap1/2 and closes the opening left by
                    // the arcs.
                    curves.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, innerGapHeight), new Position(-width1 / 2, (gap1 / 2), height1)));
                    curves.Add(new Line3d(new Position(-width1 / 2, ((gap1 / 2)), height1), new Position(-width1 / 2, (gap1 / 2) + thickness1, height1)));
                    curves.Add(new Line3d(new Position(-width1 / 2, (gap1 / 2) + thickness1, height1), new Position(-width1 / 2, (gap1 / 2) + thickness1, outerGapHeight)));
                    aSymbolGeomHelper = new SymbolGeometryHelper();
                    aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate((innerGapAngle * Math.PI / 180), new Vector(0.0, 0.0, 1.0));
                    // The inner arc works the same way: 360 − 2·5.74 = 348.52 degrees in the
                    // example.
                    Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), (2 * Math.PI - ((2 * innerGapAngle) * Math.PI / 180)));
                    arc.Transform(rotation);
                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(3 * Math.PI / 2, new Vector(0, 1, 0));
                    arc.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc.Transform(rotation);
                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Translate(new Vector(-width1 / 2, 0, 0));
                    arc.Transform(rotation);
                    curves.Add(arc);

                    Vector ex = new Vector(1, 0, 0);
                    Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                    outputs.Add(outputName + "side1", aProj);
                }
                else if (height1 <= 0 && height2 > 0 && angle1 != 180)
                {
                    curves.Add(new Line3d(new Position(-width1 / 2, -innerStartY, innerStartZ), new Position(-width1 / 2, -innerLugStartY, innerLugStartZ)));
                    curves.Add(new Line3d(new Position(-width1 / 2, -innerLugStartY, innerLugStartZ), new Position(-width1 / 2, -outerLugStartY, outerLugStartZ)));
                    curves.Add(new Line3d(new Position(-width1 / 2, -outerLugStartY, outerLugStartZ), new Position(-width1 / 2, -outerStartY, outerStartZ)));
                    aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                    rotation.SetIdentity();
                    rotation.Rotate((Math.PI - (outerStartAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                    // The sweep is outerStartAngle − outerEndAngle, the negative of the whole
                    // outer opening. For angle1 = 90 with the example values, that is 79.52 −
                    // 100.48 = −20.96 degrees.
                    Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-outerEndAngle) + outerStartAngle) * Math.PI / 180);
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc1.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Translate(new Vector(-width1 / 2, 0, 0));
                    arc1.Transform(rotation);
                    curves.Add(arc1);

                    curves.Add(new Line3d(new Position(-width1 / 2, -innerEndY, innerEndZ), new Position(-width1 / 2, -innerLugEndY, innerLugEndZ)));
                    curves.Add(new Line3d(new Position(-width1 / 2, -innerLugEndY, innerLugEndZ), new Position(-width1 / 2, -outerLugEndY, outerLugEndZ)));
                    curves.Add(new Line3d(new Position(-width1 / 2, -outerLugEndY, outerLugEndZ), new Position(-width1 / 2, -outerEndY, outerEndZ)));

                    aSymbolGeomHelper = new SymbolGeometryHelper();
                    aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                    aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate((Math.PI - (innerStartAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                    // The inner arc takes its sweep innerStartAngle − innerEndAngle from the inner
                    // crossings of the same lug.
                    Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((-innerEndAngle) + innerStartAngle) * Math.PI / 180);
                    arc.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    arc.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc.Transform(rotation);

                    rotation = new Matrix4X4();
                    rotation.SetIdentity();
                    rotation.Translate(new Vector(-width1 / 2, 0, 0));
                    arc.Transform(rotation);
                    curves.Add(arc);

                    Vector ex = new Vector(1, 0, 0);
                    Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                    outputs.Add(outputName + "side1", aProj);
                }
                else if (height1 > 0 && height2 <= 0 && angle1 == 180)
                {
                    // This is the Z where the outer face at gap1/2 + thickness1 meets the outer
                    // circle. It is the same value as outerGapHeight, worked out by Pythagoras
                    // instead of through the angle.
                    outerSideHeight = Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (thickness1 + gap1 / 2) * (thickness1 + gap1 / 2));
                    // Both values are non-zero only when the zero-gap block ran with a non-zero
                    // diameter1, so this test picks the 0.1-degree edge profile.
                    if (edgeOffset != 0 && innerEdgeHeight != 0)
                    {
                        // In the edge form, the −Y wall stands at −edgeOffset instead of −gap1/2.
                        curves.Add(new Line3d(new Position(-width1 / 2, -edgeOffset, innerEdgeHeight), new Position(-width1 / 2, -edgeOffset, height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -edgeOffset, height1), new Position(-width1 / 2, -thickness1 - edgeOffset, height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -thickness1 - edgeOffset, height1), new Position(-width1 / 2, -thickness1 - edgeOffset, outerEdgeHeight)));
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation.SetIdentity();
                        rotation.Rotate((innerArcStartAngle * Math.PI / 180), new Vector(0.0, 0.0, 1.0));
                        // The sweep is 179.9 − 180 = −0.1 degrees, a short inner piece beside the
                        // edge wall.
                        Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((innerArcEndAngle) - innerArcStartAngle) * Math.PI / 180);
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc1.Transform(rotation);
                        curves.Add(arc1);
                        // The +Y wall uses gap1/2, which is near zero here, and innerSideHeight,
                        // the full inner radius.
                        curves.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, innerSideHeight), new Position(-width1 / 2, (gap1 / 2), height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (gap1 / 2), height1), new Position(-width1 / 2, (thickness1 + gap1 / 2), height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (thickness1 + gap1 / 2), height1), new Position(-width1 / 2, (thickness1 + gap1 / 2), outerSideHeight)));
                        aSymbolGeomHelper = new SymbolGeometryHelper();
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate((Math.PI + (outerArcAngle2 * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        // The outer arc's sweep is −(outerArcAngle1 + outerArcAngle2), about
                        // −10.52 degrees with the example values.
                        Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-outerArcAngle1) - outerArcAngle2) * Math.PI / 180);
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc.Transform(rotation);
                        curves.Add(arc);

                        Vector ex = new Vector(1, 0, 0);
                        Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                        outputs.Add(outputName + "side1", aProj);
                    }
                    else
                    {
                        // With a non-zero gap, the two top-lug walls are joined by arcs of
                        // −2·outerGapAngle and −2·innerGapAngle, which are −20.96 and −11.48
                        // degrees in the example.
                        curves.Add(new Line3d(new Position(-width1 / 2, -gap1 / 2, innerGapHeight), new Position(-width1 / 2, -(gap1 / 2), height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -(gap1 / 2), height1), new Position(-width1 / 2, -(gap1 / 2) - thickness1, height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -(gap1 / 2) - thickness1, height1), new Position(-width1 / 2, -(gap1 / 2) - thickness1, outerGapHeight)));
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation.SetIdentity();
                        rotation.Rotate((Math.PI + (outerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, (-(2 * outerGapAngle) * Math.PI / 180));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc1.Transform(rotation);
                        curves.Add(arc1);
                        curves.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, innerGapHeight), new Position(-width1 / 2, (gap1 / 2), height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, ((gap1 / 2)), height1), new Position(-width1 / 2, (gap1 / 2) + thickness1, height1)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (gap1 / 2) + thickness1, height1), new Position(-width1 / 2, (gap1 / 2) + thickness1, outerGapHeight)));
                        aSymbolGeomHelper = new SymbolGeometryHelper();
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate((Math.PI + (innerGapAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), (-(2 * innerGapAngle) * Math.PI / 180));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc.Transform(rotation);
                        curves.Add(arc);

                        Vector ex = new Vector(1, 0, 0);
                        Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                        outputs.Add(outputName + "side1", aProj);
                    }
                }
                else if (height1 <= 0 && height2 > 0 && angle1 == 180)
                {
                    outerSideHeight = Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (thickness1 + gap1 / 2) * (thickness1 + gap1 / 2));
                    if (edgeOffset != 0 && innerEdgeHeight != 0)
                    {
                        // The Z values are negated, so the walls run down from the inner edge to
                        // −height2 below the centre.
                        curves.Add(new Line3d(new Position(-width1 / 2, -edgeOffset, -innerEdgeHeight), new Position(-width1 / 2, -edgeOffset, -height2)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -edgeOffset, -height2), new Position(-width1 / 2, -thickness1 - edgeOffset, -height2)));
                        curves.Add(new Line3d(new Position(-width1 / 2, -thickness1 - edgeOffset, -height2), new Position(-width1 / 2, -thickness1 - edgeOffset, -outerEdgeHeight)));
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation.SetIdentity();
                        rotation.Rotate((innerArcStartAngle * Math.PI / 180), new Vector(0.0, 0.0, 1.0));
                        Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((innerArcEndAngle) - innerArcStartAngle) * Math.PI / 180);
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc1.Transform(rotation);
                        curves.Add(arc1);

                        // The first point uses gap1/2 and the rest use gap2/2; in the zero-gap
                        // form both are within 1e-6 of zero.
                        curves.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, -innerSideHeight), new Position(-width1 / 2, gap2 / 2, -height2)));
                        curves.Add(new Line3d(new Position(-width1 / 2, gap2 / 2, -height2), new Position(-width1 / 2, (thickness1 + gap2 / 2), -height2)));
                        curves.Add(new Line3d(new Position(-width1 / 2, (thickness1 + gap2 / 2), -height2), new Position(-width1 / 2, (thickness1 + gap2 / 2), -outerSideHeight)));
                        aSymbolGeomHelper = new SymbolGeometryHelper();
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate((outerArcAngle2 * Math.PI / 180), new Vector(0.0, 0.0, 1.0));
                        // The sweep is −2·outerArcAngle1, about −10.61 degrees with the example
                        // values.
                        Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, (-(2 * outerArcAngle1) * Math.PI / 180));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width1 / 2, 0, 0));
                        arc.Transform(rotation);
                        curves.Add(arc);

                        Vector ex = new Vector(1, 0, 0);
                        Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width1, true);
                        outputs.Add(outputName + "side1", aProj);
                    }
                    else
                    {
                        // With a non-zero gap, both walls come from the second lug's End points.
                        // These lines negate Y, and the second wall keeps Y positive, which gives
                        // mirror-image walls on either side of the Z axis.
                        curves.Add(new Line3d(new Position(-width2 / 2, -innerEndY, innerEndZ), new Position(-width2 / 2, -innerLugEndY, innerLugEndZ)));
                        curves.Add(new Line3d(new Position(-width2 / 2, -innerLugEndY, innerLugEndZ), new Position(-width2 / 2, -outerLugEndY, outerLugEndZ)));
                        curves.Add(new Line3d(new Position(-width2 / 2, -outerLugEndY, outerLugEndZ), new Position(-width2 / 2, -outerEndY, outerEndZ)));
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation.SetIdentity();
                        // Both arcs here are placed from the end angle alone, with a rotation of π
                        // plus that angle and a sweep of minus twice it.
                        rotation.Rotate((Math.PI + (outerEndAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        Arc3d arc1 = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2) + thickness1, ((-2 * outerEndAngle) * Math.PI / 180));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width2 / 2, 0, 0));
                        arc1.Transform(rotation);
                        curves.Add(arc1);

                        curves.Add(new Line3d(new Position(-width2 / 2, innerEndY, innerEndZ), new Position(-width2 / 2, innerLugEndY, innerLugEndZ)));
                        curves.Add(new Line3d(new Position(-width2 / 2, innerLugEndY, innerLugEndZ), new Position(-width2 / 2, outerLugEndY, outerLugEndZ)));
                        curves.Add(new Line3d(new Position(-width2 / 2, outerLugEndY, outerLugEndZ), new Position(-width2 / 2, outerEndY, outerEndZ)));

                        aSymbolGeomHelper = new SymbolGeometryHelper();
                        aSymbolGeomHelper.ActivePosition = new Position(0.0, 0.0, 0.0);
                        aSymbolGeomHelper.SetOrientation(new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));
                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate((Math.PI + (innerEndAngle * Math.PI / 180)), new Vector(0.0, 0.0, 1.0));
                        Arc3d arc = aSymbolGeomHelper.CreateArc(null, (diameter1 / 2), ((-2 * innerEndAngle) * Math.PI / 180));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc.Transform(rotation);

                        rotation = new Matrix4X4();
                        rotation.SetIdentity();
                        rotation.Translate(new Vector(-width2 / 2, 0, 0));
                        arc.Transform(rotation);
                        curves.Add(arc);

                        Vector ex = new Vector(1, 0, 0);
                        // This solid is extruded by width2 from its profile plane x = -width2 / 2.
                        Projection3d aProj = new Projection3d(new ComplexString3d(curves), ex, width2, true);
                        outputs.Add(outputName + "side1", aProj);
                    }
                }

                // Post-processing transforms the stored solids in place. rotAngle is applied
                // first, and the raiser turn then acts on the already rolled geometry.
                Geometry3d geometryInput;
                Matrix4X4 aMatrix = new Matrix4X4();
                if (rotAngle != 0)
                {
                    // rotAngle rolls the solids about X, the extrusion axis.
                    aMatrix.Rotate(rotAngle, new Vector(1, 0, 0));
                    // The cases follow the build branches. Only side1 exists when angle1 is within
                    // 1e-6 of 360, when width2 is negative, or when just one lug has a height.
                    if ((angle1 < 360.000001 && angle1 > 359.999999) || width2 < 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (height1 > 0 && height2 <= 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (height1 <= 0 && height2 > 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (angle1 != 360 && width2 >= 0)
                    {
                        // side2 is turned here together with side1, in the only case where both
                        // can have been built.
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                        geometryInput = (Geometry3d)outputs[outputName + "side2"];
                        geometryInput.Transform(aMatrix);
                    }
                }

                if (isRaiser)
                {
                    aMatrix = new Matrix4X4();
                    // A quarter turn about Y swings the extrusion axis from X round to Z.
                    aMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));

                    // This uses the same case selection as the rotAngle step, so the same solids
                    // are turned.
                    if ((angle1 < 360.000001 && angle1 > 359.999999) || width2 < 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (height1 > 0 && height2 <= 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (height1 <= 0 && height2 > 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                    }
                    else if (angle1 != 360 && width2 >= 0)
                    {
                        geometryInput = (Geometry3d)outputs[outputName + "side1"];
                        geometryInput.Transform(aMatrix);
                        geometryInput = (Geometry3d)outputs[outputName + "side2"];
                        geometryInput.Transform(aMatrix);
                    }
                }
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, (SmartPartLocalizer.GetString(121, "Error in AddClampShape")));
                }
            }
        }
    }
}
