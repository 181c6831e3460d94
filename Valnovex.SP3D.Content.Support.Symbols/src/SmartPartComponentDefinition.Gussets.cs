/*
 * Builds up to four flat gusset plates for a hanger component symbol and stores each one as a
 * named solid in the caller's OutputDictionary. The method first works out two Z distances and two
 * angles from the diameter, gap and thickness inputs. For each requested side it then draws a
 * profile of straight lines plus one arc of radius diameter1/2 + thickness1, placed at x =
 * -width1/2 and at x = +width1/2, and extrudes that profile along X by thickness2. The names of
 * the plates it creates are kept in a four-slot array, so that the optional X rotation and then
 * the raiser Y rotation are applied only to those plates. Any exception is swallowed and recorded
 * as one to-do error message on the definition.
 */
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Component Symbol Definition class.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Helper Methods

        /// <summary>
        /// Returns nothing; its whole result is the entries it adds to outputs, keyed outputName +
        /// "Gusset" (left top), "Gusset2" (right top), "Gusset1" (left bottom) and "Gusset3" (right
        /// bottom). diameter1 and thickness1 set the arc radius. gap1 affects only length and
        /// angleBottom. gap2 and dim1 set the Y offsets of the plate edges, height1 and height2 the
        /// Z extent, dim2 the outer tip, and width1 the X spacing of each pair. width2 is read only
        /// by its sign, to allow or suppress the top pair. When thickness2 is zero, nothing is
        /// added.
        /// </summary>
        public void AddGussets(double diameter1, double width2, double thickness1, double thickness2,
                       double gap1, double gap2, double width1, double height1, double height2,
                       double dim1, double dim2,
                       OutputDictionary outputs, string outputName, double rotAngle = 0,
                       bool isRaiser = true, bool topSide = true, bool bottomSide = true)
        {
            // Everything runs inside this try. A failure in any geometry call, dictionary add or
            // lookup jumps to the catch. Plates already added before the failure stay in outputs
            // untransformed, and the slots for the remaining plates are never filled.
            try
            {
                double length;  // distance from center of component to top gusset plane
                double length1; // distance from center of component to bottom gusset plane
                double angleTop;    // Angle measured from vertical global Z-axis to center of top gusset plane
                double angleBottom; // Angle measured from vertical global Z-axis to center of bottom gusset plane
                // Slot 0 holds the left top name, 1 the left bottom, 2 the right top and 3 the
                // right bottom. A slot stays null when its plate is not built (side flag false,
                // width2 negative, or thickness2 zero), and the transform loops at the end skip
                // null slots.
                string[] gussetOutputs = new string[4];

                // The left bottom plate uses this first helper and matrix. Every later plate
                // builds a new helper and places it again at the origin with the same two
                // orientation vectors, so each arc starts from the same frame.
                SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                Matrix4X4 trans = new Matrix4X4();
                Line3d line;
                // Collects the segments of a single profile. Each later plate starts a new
                // collection, so its ComplexString3d is built only from its own arc and lines.
                Collection<ICurve> curves = new Collection<ICurve>();

                // Compute angle of gusset center lines from the vertical axis
                if (dim1 >= 0)
                {
                    // With R = diameter1/2 + thickness1, length = sqrt(R² − o²) for the offset o =
                    // gap1/2 + thickness1. This is the Z at which a line at that Y offset meets
                    // the circle of radius R. Example: diameter1 = 100, thickness1 = 5, gap1 = 20
                    // gives R = 55, o = 15 and length = sqrt(3025 − 225) ≈ 52.92. dim1 equal to
                    // zero also takes this branch, so zero and positive dim1 do not change these
                    // values.
                    length = System.Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (gap1 / 2 + thickness1) * (gap1 / 2 + thickness1));
                    // This is the same formula, but with gap2 in place of gap1. If the offset is
                    // larger than R, Math.Sqrt returns NaN instead of throwing, and that NaN then
                    // flows into the profile points without reaching the catch.
                    length1 = System.Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (gap2 / 2 + thickness1) * (gap2 / 2 + thickness1));

                    // The angle is asin(o / R) converted to degrees. For the example above,
                    // asin(15/55) ≈ 15.83°. An argument above 1 makes Math.Asin return NaN.
                    // Wherever these angles are used later, they are multiplied back by π/180 to
                    // give radians.
                    angleBottom = System.Math.Asin((gap1 / 2 + thickness1) / (diameter1 / 2 + thickness1)) * 180 / System.Math.PI;
                    // angleTop comes from gap2 while angleBottom comes from gap1. Both angles feed
                    // into both arcs: the bottom arc's turn and sweep, and the top arc's turn and
                    // sweep.
                    angleTop = System.Math.Asin((gap2 / 2 + thickness1) / (diameter1 / 2 + thickness1)) * 180 / System.Math.PI;
                }
                else
                {
                    // A negative dim1 is added to the offset, which reduces it. With diameter1 =
                    // 100, thickness1 = 5, gap1 = 20 and dim1 = −5, the offset becomes 10 and
                    // length = sqrt(3025 − 100) ≈ 54.08. The plate edge moves toward the axis, and
                    // its end moves further out along Z.
                    length = System.Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (gap1 / 2 + thickness1 + dim1) * (gap1 / 2 + thickness1 + dim1));
                    length1 = System.Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (gap2 / 2 + thickness1 + dim1) * (gap2 / 2 + thickness1 + dim1));

                    // Continuing the dim1 = −5 example: asin(10/55) ≈ 10.5°, against 15.83° when
                    // dim1 is zero. The arc sweeps below therefore get shorter as dim1 becomes
                    // more negative.
                    angleBottom = System.Math.Asin((gap1 / 2 + thickness1 + dim1) / (diameter1 / 2 + thickness1)) * 180 / System.Math.PI;
                    angleTop = System.Math.Asin((gap2 / 2 + thickness1 + dim1) / (diameter1 / 2 + thickness1)) * 180 / System.Math.PI;
                }

                // Create gussets only if the gusset plates have some thickness
                if (thickness2 != 0)
                {
                    // Build the bottom gussets
                    if (bottomSide == true)
                    {

                        // thickness2 is compared exactly with zero, so any other value builds
                        // plates, including a negative one, which reverses both extrusion
                        // distances. The bottom pair lies on the negative Y side. The sign of dim1
                        // selects one of three profile shapes. The three branches build the same
                        // arc in the same way and extrude in the same way; they differ only in
                        // their straight lines.
                        if (dim1 != 0)
                        {
                            // With dim1 positive, the profile steps outward. The edge at y =
                            // -gap2/2 - thickness1 runs from z = -length1 to z = -height2, jogs
                            // out by dim1, goes to the tip, comes back to z = height1, jogs in,
                            // and ends at z = length. That makes six lines. Example: gap2 = 20,
                            // thickness1 = 5, dim1 = 10 puts the edge at y = −15 and the jog at y
                            // = −25.
                            if (dim1 > 0)
                            {
                                #region - Create Symbol shape - dim1 > 0 -
                                // Create left plate in the YZ plane.
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                // The helper sits at the origin with fixed orientation vectors
                                // before CreateArc, so the arc starts in the same frame for every
                                // plate, and the transforms below move it from there.
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                // Rotating by 2π + angleTop radians about Z gives the same
                                // position as rotating by angleTop alone, because the extra full
                                // turn changes nothing. With angleTop = 15.83° this is about 0.276
                                // rad. The matrix is only prepared here; it is applied once the
                                // arc exists.
                                trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                                // The sweep passed to CreateArc is negative: −(π + angleBottom +
                                // angleTop) radians. When both gaps are 20 and the example values
                                // above apply, that is −(3.1416 + 0.5526) ≈ −3.694 rad, an arc of
                                // about 211.7°.
                                Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                                hArc3d.Transform(trans);
                                // Four transforms are applied to the arc in a fixed order: the Z
                                // turn above, a quarter turn about Y, a half turn about Z, and a
                                // shift to x = -width1/2. Each one gets a new identity matrix, so
                                // no earlier rotation is folded into the next. Rotations do not
                                // commute, so changing the order changes where the arc ends up.
                                // The final shift gives the arc the same x as this profile's
                                // lines.
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(-width1 / 2, 0, 0));
                                hArc3d.Transform(trans);
                                curves.Add(hArc3d);

                                // The lines are appended after the arc. They start at z = -length1
                                // (which comes from gap2) and finish at z = length (which comes
                                // from gap1), both at the edge offset y = -gap2/2 - thickness1.
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, -length1), new Position(-width1 / 2, -gap2 / 2 - thickness1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, -height2), new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2));
                                curves.Add(line);
                                // This is the outer tip at z = 0. dim2 pushes it beyond the radius
                                // R: with diameter1 = 100, thickness1 = 5 and dim2 = 10, it lies
                                // at y = −65.
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2), new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, height1), new Position(-width1 / 2, -gap2 / 2 - thickness1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, height1), new Position(-width1 / 2, -gap2 / 2 - thickness1, length));
                                curves.Add(line);

                                // The arc and six lines are joined in collection order into one
                                // ComplexString3d. Projection3d extrudes it by thickness2 along
                                // +X, starting from x = -width1/2, which gives the plate its
                                // thickness. The key is outputName with a fixed suffix. The same
                                // string goes into slot 1, so the later loops can find the plate.
                                ComplexString3d curve = new ComplexString3d(curves);
                                Vector vect = new Vector(1, 0, 0);
                                Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                                outputs.Add("" + outputName + "Gusset1", o_proj); // Left bottom gusset

                                gussetOutputs[1] = "" + outputName + "Gusset1";

                                // Create right plate in the YZ plane.
                                curves = new Collection<ICurve>();
                                // The right bottom plate repeats the left one at x = +width1/2.
                                // The arc sweep, turns and lines are identical; only the sign of
                                // the final shift and of every line's x differs.
                                trans = new Matrix4X4();
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                                Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(width1 / 2, 0, 0));
                                oArc3d.Transform(trans);
                                curves.Add(oArc3d);

                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, -length1), new Position(width1 / 2, -gap2 / 2 - thickness1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, -height2), new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2), new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, height1), new Position(width1 / 2, -gap2 / 2 - thickness1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, height1), new Position(width1 / 2, -gap2 / 2 - thickness1, length));
                                curves.Add(line);

                                curve = new ComplexString3d(curves);
                                vect = new Vector(1, 0, 0);
                                // The only difference from the left plate's extrusion is the sign
                                // of the distance. Both use the direction (1, 0, 0), so the right
                                // plate is projected the opposite way along X from the left one.
                                o_proj = new Projection3d(curve, vect, -thickness2, true);
                                outputs.Add("" + outputName + "Gusset3", o_proj); // Right bottom gusset

                                gussetOutputs[3] = "" + outputName + "Gusset3";
                                #endregion
                            }
                            else
                            {
                                #region - Create Symbol shape - dim1 < 0 -
                                // Create left plate in the YZ plane.
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                                Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(-width1 / 2, 0, 0));
                                hArc3d.Transform(trans);
                                curves.Add(hArc3d);

                                // With dim1 negative, the edge sits at y = -gap2/2 - thickness1 -
                                // dim1, which is closer to the Y axis. Example: gap2 = 20,
                                // thickness1 = 5, dim1 = −5 gives y = −10 instead of −15. There
                                // are no jog segments, so the profile has four lines. This is the
                                // same shifted offset used for length1 and the angles above.
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, -length1), new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2), new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, height1), new Position(-width1 / 2, -gap2 / 2 - thickness1 - dim1, length));
                                curves.Add(line);

                                ComplexString3d curve = new ComplexString3d(curves);
                                Vector vect = new Vector(1, 0, 0);
                                Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                                // The left plate extrudes by +thickness2 and the right by
                                // −thickness2, as in the dim1 > 0 branch. The keys and slots are
                                // also the same, so the later loops do not depend on which dim1
                                // branch ran.
                                outputs.Add("" + outputName + "Gusset1", o_proj); // Left bottom gusset

                                gussetOutputs[1] = "" + outputName + "Gusset1";

                                // Create right plate in the YZ plane.
                                curves = new Collection<ICurve>();
                                trans = new Matrix4X4();
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                                Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(width1 / 2, 0, 0));
                                oArc3d.Transform(trans);
                                curves.Add(oArc3d);

                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, -length1), new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, -height2), new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, height1), new Position(width1 / 2, -gap2 / 2 - thickness1 - dim1, length));
                                curves.Add(line);

                                curve = new ComplexString3d(curves);
                                vect = new Vector(1, 0, 0);
                                o_proj = new Projection3d(curve, vect, -thickness2, true);
                                outputs.Add("" + outputName + "Gusset3", o_proj); // Right bottom gusset

                                gussetOutputs[3] = "" + outputName + "Gusset3";
                                #endregion
                            }
                        }
                        else
                        {
                            #region - Create Symbol shape - dim1 = 0 -
                            // Create left plate in the YZ plane.
                            geomHelper.ActivePosition = new Position(0, 0, 0);
                            geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            trans.SetIdentity();
                            trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                            // With dim1 zero, the arc is built the same way as in the other two
                            // bottom branches. Only the four lines differ; they follow below.
                            Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                            hArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            hArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                            hArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Translate(new Vector(-width1 / 2, 0, 0));
                            hArc3d.Transform(trans);
                            curves.Add(hArc3d);

                            // The edge stays at y = -gap2/2 - thickness1 and there is no jog, so
                            // there are four lines. dim2 still moves the tip, and the ends are
                            // still at z = -length1 and z = length.
                            line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, -length1), new Position(-width1 / 2, -gap2 / 2 - thickness1, -height2));
                            curves.Add(line);
                            line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, -height2), new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                            curves.Add(line);
                            line = new Line3d(new Position(-width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(-width1 / 2, -gap2 / 2 - thickness1, height1));
                            curves.Add(line);
                            line = new Line3d(new Position(-width1 / 2, -gap2 / 2 - thickness1, height1), new Position(-width1 / 2, -gap2 / 2 - thickness1, length));
                            curves.Add(line);

                            ComplexString3d curve = new ComplexString3d(curves);
                            Vector vect = new Vector(1, 0, 0);
                            Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                            // The key and slot match the other bottom branches, so exactly one
                            // left bottom plate is stored whichever sign dim1 has.
                            outputs.Add("" + outputName + "Gusset1", o_proj); // Left bottom gusset

                            gussetOutputs[1] = "" + outputName + "Gusset1";

                            // Create right plate in the YZ plane.
                            curves = new Collection<ICurve>();
                            trans = new Matrix4X4();
                            geomHelper = new SymbolGeometryHelper();
                            geomHelper.ActivePosition = new Position(0, 0, 0);
                            geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            trans.SetIdentity();
                            trans.Rotate(2 * System.Math.PI + angleTop * System.Math.PI / 180, new Vector(0, 0, 1));
                            Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, -System.Math.PI - angleBottom * System.Math.PI / 180 - angleTop * System.Math.PI / 180);
                            oArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            oArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                            oArc3d.Transform(trans);
                            trans = new Matrix4X4();
                            trans.SetIdentity();
                            trans.Translate(new Vector(width1 / 2, 0, 0));
                            oArc3d.Transform(trans);
                            curves.Add(oArc3d);

                            line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, -length1), new Position(width1 / 2, -gap2 / 2 - thickness1, -height2));
                            curves.Add(line);
                            line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, -height2), new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0));
                            curves.Add(line);
                            line = new Line3d(new Position(width1 / 2, -diameter1 / 2 - thickness1 - dim2, 0), new Position(width1 / 2, -gap2 / 2 - thickness1, height1));
                            curves.Add(line);
                            line = new Line3d(new Position(width1 / 2, -gap2 / 2 - thickness1, height1), new Position(width1 / 2, -gap2 / 2 - thickness1, length));
                            curves.Add(line);

                            curve = new ComplexString3d(curves);
                            vect = new Vector(1, 0, 0);
                            o_proj = new Projection3d(curve, vect, -thickness2, true);
                            outputs.Add("" + outputName + "Gusset3", o_proj); // Right bottom gusset

                            gussetOutputs[3] = "" + outputName + "Gusset3";
                            #endregion
                        }
                    }

                    // Build the top gussets
                    if (topSide == true)
                    {
                        // The top pair is built only when width2 is zero or positive; width2 plays
                        // no other part in the geometry. A negative width2 therefore suppresses
                        // the top plates even when topSide is true. The top plates lie on the
                        // positive Y side. Their lines are the bottom lines with the sign of every
                        // y reversed, and the same dim1 sign test picks their shape.
                        if (width2 >= 0)
                        {
                            #region - Create Build Main with Top Plate Diam(>) - Along Flow -
                            if (dim1 != 0)
                            {
                                if (dim1 > 0)
                                {
                                    #region - Create Symbol shape - dim1 > 0 -
                                    // Create left plate in the YZ plane.
                                    curves = new Collection<ICurve>();
                                    trans = new Matrix4X4();
                                    // In this branch the six lines are appended before the arc,
                                    // which is the reverse of the bottom branches and of the top
                                    // branch for negative dim1. ComplexString3d receives the
                                    // curves in collection order.
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -length1), new Position(-width1 / 2, gap2 / 2 + thickness1, -height2));
                                    curves.Add(line);
                                    // The jog outward by dim1 happens at z = -height2 and at z =
                                    // height1, as on the bottom side. Example: gap2 = 20,
                                    // thickness1 = 5, dim1 = 10 steps the edge from y = 15 to y =
                                    // 25.
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -height2), new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, -height2));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, -height2), new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, height1), new Position(-width1 / 2, gap2 / 2 + thickness1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, height1), new Position(-width1 / 2, gap2 / 2 + thickness1, length));
                                    curves.Add(line);

                                    // Move Geometry State to Include Backing
                                    geomHelper = new SymbolGeometryHelper();
                                    geomHelper.ActivePosition = new Position(0, 0, 0);
                                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                    trans.SetIdentity();
                                    // The top arc is turned by π + angleBottom about Z and swept
                                    // positively by π − angleTop − angleBottom. With both angles
                                    // at 15.83°, the turn is about 3.418 rad (195.8°) and the
                                    // sweep about 2.589 rad (148.3°). After that it gets the same
                                    // quarter turn about Y, half turn about Z and X shift as the
                                    // bottom arcs.
                                    trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                    Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Translate(new Vector(-width1 / 2, 0, 0));
                                    hArc3d.Transform(trans);
                                    curves.Add(hArc3d);

                                    ComplexString3d curve = new ComplexString3d(curves);
                                    Vector vect = new Vector(1, 0, 0);
                                    // This is the left top plate, extruded by +thickness2 along X.
                                    // Its key ends in "Gusset" with no number, and slot 0 records
                                    // it.
                                    Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                                    outputs.Add("" + outputName + "Gusset", o_proj); // Left top gusset

                                    gussetOutputs[0] = "" + outputName + "Gusset";

                                    // Create right plate in the YZ plane.
                                    curves = new Collection<ICurve>();
                                    trans = new Matrix4X4();
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, -length1), new Position(width1 / 2, gap2 / 2 + thickness1, -height2));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, -height2), new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, -height2));
                                    curves.Add(line);
                                    // The right top tip is at y = diameter1/2 + thickness1 + dim2,
                                    // z = 0, which mirrors the bottom tip across the XZ plane.
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, -height2), new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, height1), new Position(width1 / 2, gap2 / 2 + thickness1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, height1), new Position(width1 / 2, gap2 / 2 + thickness1, length));
                                    curves.Add(line);

                                    // Create Geometry Of Backing Plate
                                    geomHelper = new SymbolGeometryHelper();
                                    geomHelper.ActivePosition = new Position(0, 0, 0);
                                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                    Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Translate(new Vector(width1 / 2, 0, 0));
                                    oArc3d.Transform(trans);
                                    curves.Add(oArc3d);

                                    curve = new ComplexString3d(curves);
                                    vect = new Vector(1, 0, 0);
                                    // The right top plate is extruded by −thickness2, like the
                                    // right bottom one. Slot 2 records the "Gusset2" key.
                                    o_proj = new Projection3d(curve, vect, -thickness2, true);
                                    outputs.Add("" + outputName + "Gusset2", o_proj); // Right top gusset

                                    gussetOutputs[2] = "" + outputName + "Gusset2";
                                    #endregion
                                }
                                else
                                {
                                    #region - Create Symbol shape - dim1 < 0 -
                                    // Create left plate in the YZ plane.
                                    curves = new Collection<ICurve>();
                                    // With dim1 negative, the top arc is added first and then four
                                    // lines, all at y = gap2/2 + thickness1 + dim1. Example: 10 +
                                    // 5 + (−5) = 10 instead of 15. This matches the shifted offset
                                    // used for length1 and the angles.
                                    trans = new Matrix4X4();
                                    geomHelper = new SymbolGeometryHelper();
                                    geomHelper.ActivePosition = new Position(0, 0, 0);
                                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                    Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                    hArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Translate(new Vector(-width1 / 2, 0, 0));
                                    hArc3d.Transform(trans);
                                    curves.Add(hArc3d);

                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, -length1), new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, -height2));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, -height2), new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, height1), new Position(-width1 / 2, gap2 / 2 + thickness1 + dim1, length));
                                    curves.Add(line);

                                    ComplexString3d curve = new ComplexString3d(curves);
                                    Vector vect = new Vector(1, 0, 0);
                                    Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                                    // The keys and slots are the same as in the dim1 > 0 top
                                    // branch, so each top side stores one plate, whatever the sign
                                    // of dim1.
                                    outputs.Add("" + outputName + "Gusset", o_proj); // Left top gusset

                                    gussetOutputs[0] = "" + outputName + "Gusset";

                                    // Create right plate in the YZ plane.
                                    curves = new Collection<ICurve>();
                                    trans = new Matrix4X4();
                                    geomHelper = new SymbolGeometryHelper();
                                    geomHelper.ActivePosition = new Position(0, 0, 0);
                                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                    Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                    oArc3d.Transform(trans);
                                    trans = new Matrix4X4();
                                    trans.SetIdentity();
                                    trans.Translate(new Vector(width1 / 2, 0, 0));
                                    oArc3d.Transform(trans);
                                    curves.Add(oArc3d);

                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, -length1), new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, -height2));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, -height2), new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, height1));
                                    curves.Add(line);
                                    line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, height1), new Position(width1 / 2, gap2 / 2 + thickness1 + dim1, length));
                                    curves.Add(line);

                                    curve = new ComplexString3d(curves);
                                    vect = new Vector(1, 0, 0);
                                    o_proj = new Projection3d(curve, vect, -thickness2, true);
                                    outputs.Add("" + outputName + "Gusset2", o_proj); // Right top gusset

                                    gussetOutputs[2] = "" + outputName + "Gusset2";
                                    #endregion
                                }
                            }
                            else
                            {
                                #region - Create Symbol shape - dim1 = 0 -
                                // Create left plate in the YZ plane.
                                curves = new Collection<ICurve>();
                                trans = new Matrix4X4();
                                // With dim1 zero, the four top lines sit at y = gap2/2 +
                                // thickness1 with no jog, and the arc is appended after them, as
                                // in the dim1 > 0 top branch.
                                line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -length1), new Position(-width1 / 2, gap2 / 2 + thickness1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -height2), new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(-width1 / 2, gap2 / 2 + thickness1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, height1), new Position(-width1 / 2, gap2 / 2 + thickness1, length));
                                curves.Add(line);

                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                Arc3d hArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                hArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(-width1 / 2, 0, 0));
                                hArc3d.Transform(trans);
                                curves.Add(hArc3d);

                                ComplexString3d curve = new ComplexString3d(curves);
                                Vector vect = new Vector(1, 0, 0);
                                Projection3d o_proj = new Projection3d(curve, vect, thickness2, true);
                                // This left top plate goes under the same key and slot 0 as in the
                                // other top branches.
                                outputs.Add("" + outputName + "Gusset", o_proj); // Left top gusset

                                gussetOutputs[0] = "" + outputName + "Gusset";

                                // Create right plate in the YZ plane.
                                curves = new Collection<ICurve>();
                                trans = new Matrix4X4();
                                line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, -length1), new Position(width1 / 2, gap2 / 2 + thickness1, -height2));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, -height2), new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, diameter1 / 2 + thickness1 + dim2, 0), new Position(width1 / 2, gap2 / 2 + thickness1, height1));
                                curves.Add(line);
                                line = new Line3d(new Position(width1 / 2, gap2 / 2 + thickness1, height1), new Position(width1 / 2, gap2 / 2 + thickness1, length));
                                curves.Add(line);

                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI + angleBottom * System.Math.PI / 180, new Vector(0, 0, 1));
                                Arc3d oArc3d = geomHelper.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angleTop * System.Math.PI / 180 - angleBottom * System.Math.PI / 180);
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Rotate(System.Math.PI, new Vector(0, 0, 1));
                                oArc3d.Transform(trans);
                                trans = new Matrix4X4();
                                trans.SetIdentity();
                                trans.Translate(new Vector(width1 / 2, 0, 0));
                                oArc3d.Transform(trans);
                                curves.Add(oArc3d);

                                curve = new ComplexString3d(curves);
                                vect = new Vector(1, 0, 0);
                                o_proj = new Projection3d(curve, vect, -thickness2, true);
                                // The right top plate goes under the same "Gusset2" key and slot 2
                                // as in the other top branches. All building is complete at this
                                // point, and only the optional rotations remain.
                                outputs.Add("" + outputName + "Gusset2", o_proj); // Right top gusset

                                gussetOutputs[2] = "" + outputName + "Gusset2";
                                #endregion
                            }
                            #endregion
                        }
                    }

                    // A new matrix for the rotations that apply to every plate that was built.
                    // These run only inside the thickness2 check, so they never run when no plate
                    // exists.
                    trans = new Matrix4X4();

                    // A rotAngle of zero skips this block. Any other value is passed unchanged to
                    // Rotate about X, which elsewhere in this method always receives radians, so
                    // rotAngle is in radians. Each plate is looked up by the name recorded in its
                    // slot and transformed, and null slots are skipped.
                    if (rotAngle != 0)
                    {
                        trans.Rotate(rotAngle, new Vector(1, 0, 0));

                        for (int i = 0; i < gussetOutputs.Length; i++)
                        {
                            if (gussetOutputs[i] != null)
                            {
                                // The value stored under the recorded name is cast to Geometry3d
                                // before it is transformed. If the cast fails, the exception goes
                                // to the catch below.
                                Geometry3d o3DModel = (Geometry3d)outputs[gussetOutputs[i]];
                                o3DModel.Transform(trans);
                            }
                        }
                    }

                    // isRaiser defaults to true, so unless the caller passes false, every built
                    // plate gets a quarter turn (π/2) about Y. This happens after the X rotation.
                    // Because the two rotations do not commute, swapping these blocks would move
                    // the plates differently whenever rotAngle is nonzero.
                    if (isRaiser)
                    {
                        trans = new Matrix4X4();
                        trans.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));

                        for (int i = 0; i < gussetOutputs.Length; i++)
                        {
                            if (gussetOutputs[i] != null)
                            {
                                Geometry3d o3DModel = (Geometry3d)outputs[gussetOutputs[i]];
                                o3DModel.Transform(trans);
                            }
                        }
                    }

                }
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(
                        ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(122,
                        "Error in AddGussets"));
                }
            }
        }
        #endregion
    }
}
