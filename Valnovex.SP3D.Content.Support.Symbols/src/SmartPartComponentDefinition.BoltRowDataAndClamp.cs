using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Defines the hanger component symbol for smart parts.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// This method defines a collection of additional inputs which specify parameters to be used by a custom nut
        /// </summary>
        /// <param name="addtionalInputs"></param>
        public void AddBoltRowInputs(int startIndex, out int endIndex, List<Input> addtionalInputs, int iNutNumber)
        {
            // The four inputs take indices startIndex through startIndex + 3, each defaulting to
            // 0. iNutNumber is appended to the names so several rows can exist side by side; for
            // example, iNutNumber 2 gives Offset2, Multi2Qty, Multi2LocateBy and Multi2Location.
            try
            { 
                addtionalInputs.Add(new InputDouble(startIndex, "Offset" + iNutNumber, "Offset", 0));
                // The pre-increment runs before the input is built, so each Add gets the index
                // after the previous one.
                addtionalInputs.Add(new InputDouble(++startIndex, "Multi" + iNutNumber + "Qty", "Multi" + iNutNumber + "Qty", 0));
                addtionalInputs.Add(new InputDouble(++startIndex, "Multi" + iNutNumber + "LocateBy", "Multi" + iNutNumber + "LocateBy", 0));
                addtionalInputs.Add(new InputDouble(++startIndex, "Multi" + iNutNumber + "Location", "Multi" + iNutNumber + "Location", 0));
            }
            catch
            {
                // Only the first error is kept, so a message set by an earlier step is not
                // overwritten. Execution still continues to set endIndex below.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, (SmartPartLocalizer.GetString(131, "Error in adding BoltRow inputs")));
                }
            }
            // endIndex is one past the last index used; for example, startIndex 10 gives inputs 10
            // to 13 and endIndex 14. After a failure it is one past however far startIndex had
            // been advanced.
            endIndex = ++startIndex;
            
        }
        /// <summary>
        /// This structure stores the bolt row input values: offset, quantity, locate-by mode and location.
        /// </summary>
        public struct  BoltRowInputs
        {
            /// <summary>
            /// All four fields are zero in a default instance, which is the value LoadBoltRowData
            /// leaves for any field it could not read.
            /// </summary>
            public double Offset;
            public double MultiQty;
            public double MultiLocateBy;
            public double MultiLocation;
        };
        /// <summary>
        /// This method reads the bolt row input values starting at the given index.
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <returns></returns>
        public BoltRowInputs LoadBoltRowData(int startIndex, out int endIndex)
        {
            // Created before the try so the catch can return it partly filled: fields read before
            // a failure keep their values and the rest stay 0.
            BoltRowInputs Calculations = new BoltRowInputs();
            // Set up front so that after a failure endIndex equals the original startIndex,
            // showing that no inputs were consumed.
            endIndex = startIndex;
            try
            {
                 // Reads in the order AddBoltRowInputs declares: offset, quantity, locate-by and
                 // location, at startIndex through startIndex + 3.
                 Calculations.Offset = (double)GetDoubleInputValue(startIndex);
                 Calculations.MultiQty = (double)GetDoubleInputValue(++startIndex);

                // startIndex is advanced to the locate-by index inside this condition, so the
                // location read below uses the index after it.
                if ( ++startIndex == -1) Calculations.MultiLocateBy = 0;
                 else Calculations.MultiLocateBy = (double)GetDoubleInputValue(startIndex);
                        
                 Calculations.MultiLocation = (double)GetDoubleInputValue(++startIndex);
                 // The extra step makes endIndex one past the location input; startIndex 10 reads
                 // 10, 11, 12 and 13 and returns 14, the same value AddBoltRowInputs reported for
                 // that block.
                 startIndex++;
                  endIndex = startIndex;
                return Calculations;
                

            }
            catch
            {
                // Keeps an earlier error message if one exists; the caller still receives the
                // struct and the unchanged endIndex.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, (SmartPartLocalizer.GetString(130, "Error in LoadBoltRowData")));
                }
                return Calculations;
            }
        }
        /// <summary>
        /// This method will add the clamp to the part by determining the shape's dimentions and what values should be assigned to what variables in various equaions, followed by the creation of the shape.
        /// </summary>
        /// <param name="diameter1"></param>
        /// <param name="thickness1"></param>
        ///<param name="width1"></param>
        /// <param name="width2"></param>
        /// <param name="height1"></param>
        /// <param name="height2"></param>
        /// <param name="gap1"></param>
        /// <param name="gap2"></param>
        /// <param name="angle1"></param>
        /// <param name="length"></param>
        /// <param name="width3"></param>
        /// <param name="outputs"></param>
        /// <param name="outputName"></param>
        /// <param name="name"></param>
        /// <param name="rotAngle"></param>
        /// <param name="isRaiser"></param>
        public void AddClamp(double diameter1, double thickness1, double width1, double width2, double height1, double height2, double gap1, double gap2, double angle1, double length, double width3, OutputDictionary outputs, string outputName, string name = "None", double rotAngle = 0, bool isRaiser = false)
        {
            
            
            try
            {
                // Nothing is drawn and no message is raised unless diameter1 and thickness1 are
                // positive and width1 is non-zero; for example, thickness1 0 returns silently with
                // no outputs.
                if (diameter1 > 0 && width1 != 0 && thickness1 > 0)
                {

                    // A positive length selects the winged clamp, which takes no isRaiser
                    // argument. A zero or negative length goes to AddClampShape, which receives
                    // isRaiser.
                    if (length > 0)
                        AddClampWithWings(diameter1, thickness1, width1, width2, height1, height2, gap1, gap2, angle1, length, width3, outputs, outputName, name, rotAngle);
                    else
                        AddClampShape(diameter1, thickness1, width1, width2, height1, height2, gap1, gap2, angle1, outputs, outputName, name, rotAngle, isRaiser);
                }

            }
            catch
            {
                // Only the first error is recorded; the return does not change the flow, since the
                // method ends here anyway.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, (SmartPartLocalizer.GetString(119, "Error in AddClamp")));
                    return;
                }
            }
        }
        
        /// <summary>
        /// This method will add the clamp with wings by determining the shape's dimentions and what values should be assigned to what variables in various equaions, followed by the creation of the shape.
        /// </summary>
        /// <param name="diameter1"></param>
        /// <param name="thickness1"></param>
        ///<param name="width1"></param>
        /// <param name="width2"></param>
        /// <param name="height1"></param>
        /// <param name="height2"></param>
        /// <param name="gap1"></param>
        /// <param name="gap2"></param>
        /// <param name="angle1"></param>
        /// <param name="length"></param>
        /// <param name="width3"></param>
        /// <param name="outputs"></param>
        /// <param name="outputName"></param>
        /// <param name="name"></param>
        /// <param name="rotAngle"></param>
        public void AddClampWithWings(double diameter1, double thickness1, double width1, double width2, double height1, double height2, double gap1, double gap2, double angle1, double length, double width3, OutputDictionary outputs, string outputName, string name = "None",double rotAngle = 0)
        {
            try
            {
                // A zero width2 makes the second half as wide as the first, so only a negative
                // width2 leaves side2 out below.
                if (width2 == 0) width2 = width1;
                // Starts with one slot for side1 and is grown to two only when side2 is built, for
                // the rotation step at the end.
                string[] sideNames = new string[1];
                // This is the z value where the bore circle (radius diameter1/2) meets the line y
                // = gap1/2, which is where the inner leg face starts. With diameter1 100 and gap1
                // 20 it gives sqrt(2500 - 100) ≈ 48.99. If gap1 exceeds diameter1 the root is
                // taken of a negative number and yields NaN.
                double xGap1Diam1 = System.Math.Sqrt(diameter1 / 2 * (diameter1 / 2) - gap1 / 2 * (gap1 / 2));
                // The same point for the outer circle (radius diameter1/2 + thickness1) and the
                // outer leg face at y = gap1/2 + thickness1. With thickness1 5 this is sqrt(55² -
                // 15²) = sqrt(2800) ≈ 52.92.
                double yGap1Diam1 = System.Math.Sqrt((diameter1 / 2 + thickness1) * (diameter1 / 2 + thickness1) - (gap1 / 2 + thickness1) * (gap1 / 2 + thickness1));
                // This is the half-angle, in degrees, that the gap cuts out of the outer circle:
                // asin(15/55) ≈ 15.83° in the example. angle4 uses the same formula and so has the
                // same value.
                double angle2 = System.Math.Asin((gap1 / 2 + thickness1) / (diameter1 / 2 + thickness1)) * 180.0 / System.Math.PI;
                // The matching half-angle for the bore circle is asin(10/50) ≈ 11.54° in the
                // example; angle5 repeats it.
                double angle3 = System.Math.Asin((gap1 / 2) / (diameter1 / 2)) * 180.0 / System.Math.PI;
                double angle4 = System.Math.Asin((gap1 / 2 + thickness1) / (diameter1 / 2 + thickness1)) * 180.0 / System.Math.PI;
                double angle5 = System.Math.Asin((gap1 / 2) / (diameter1 / 2)) * 180.0 / System.Math.PI;
                // Curves are added in drawing order, with each line starting where the previous
                // one ends. The list becomes one ComplexString3d for the projection.
                Collection<ICurve> newProfileSegment = new Collection<ICurve>();
                SymbolGeometryHelper help = new SymbolGeometryHelper();
                Matrix4X4 zrot = new Matrix4X4();
                // When width3 exceeds height1 + height2, each wing ends in a lip turned outward to
                // z = ±width3/2 near y = length. Otherwise the wings are plain flat legs,
                // thickness1 thick, running out to y = length.
                if (width3 > height1 + height2)
                {
                    // The side1 profile lies in the plane x = -width1/2. It runs up the inner leg
                    // face from the bore to height1 + thickness1, then out along y to length -
                    // thickness1.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, xGap1Diam1), new Position(-width1 / 2, gap1 / 2, height1 + thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, height1 + thickness1), new Position(-width1 / 2, length - thickness1, height1 + thickness1)));

                    // The lip occupies y from length - thickness1 to length and z from height1 up
                    // to width3/2.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length - thickness1, height1 + thickness1), new Position(-width1 / 2, length - thickness1, width3 / 2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length - thickness1, width3 / 2), new Position(-width1 / 2, length, width3 / 2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, width3 / 2), new Position(-width1 / 2, length, height1)));

                    // Back along the underside of the upper wing at z = height1 to the outer leg
                    // face, then down to the outer circle at z = yGap1Diam1, where arc1 takes
                    // over.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, height1), new Position(-width1 / 2, gap1 / 2 + thickness1, height1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2 + thickness1, height1), new Position(-width1 / 2, gap1 / 2 + thickness1, yGap1Diam1)));


                    // The helper is put back at the origin with a fixed orientation, so every arc
                    // starts from the same frame before the transforms place it.
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    zrot.SetIdentity();
                    // The arc is placed by four separate transforms in a fixed order: a turn about
                    // z by π plus angle2, a quarter turn about y, a half turn about z, and a shift
                    // to x = -width1/2. Rotations do not commute, so reordering these steps would
                    // move the arc away from the leg ends it must join.
                    zrot.Rotate(System.Math.PI + angle2 * System.Math.PI / 180, new Vector(0, 0, 1));

                    // Arc1 is the outer wrap, radius diameter1/2 + thickness1. Its sweep is π
                    // minus both half-angles, 180° - 2 × 15.83° ≈ 148.34° in the example, which is
                    // the part of the half-circle the gap does not cut away.
                    Arc3d arc1 = help.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angle4 * System.Math.PI / 180 - angle2 * System.Math.PI / 180);
                    arc1.Transform(zrot);


                    // A fresh identity matrix for each step means every Transform applies only one
                    // motion.
                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));

                    arc1.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc1.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Translate(new Vector(-width1 / 2, 0, 0));

                    arc1.Transform(zrot);

                    newProfileSegment.Add(arc1);

                    // The lower leg starts at the outer circle at gap1 spacing but reaches
                    // -height2 at gap2/2 + thickness1. A gap2 different from gap1 therefore gives
                    // a slanted outer face.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2 + thickness1, -yGap1Diam1), new Position(-width1 / 2, gap2 / 2 + thickness1, -height2)));

                    // The lower wing runs out at -height2, drops to -width3/2 for its lip, and
                    // returns at -height2 - thickness1.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -height2), new Position(-width1 / 2, length, -height2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, -height2), new Position(-width1 / 2, length, -width3 / 2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, -width3 / 2), new Position(-width1 / 2, length - thickness1, -width3 / 2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length - thickness1, -width3 / 2), new Position(-width1 / 2, length - thickness1, -height2 - thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length - thickness1, -height2 - thickness1), new Position(-width1 / 2, gap2 / 2, -height2 - thickness1)));

                    // Up the inner face at y = gap2/2 to z = -xGap1Diam1, where arc2 closes the
                    // loop along the bore.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap2 / 2, -height2 - thickness1), new Position(-width1 / 2, gap2 / 2, -xGap1Diam1)));


                    // Arc2 is the bore, radius diameter1/2, with sweep π minus twice angle3 (≈
                    // 156.93° in the example). It is placed by the same four transforms as arc1.
                    help = new SymbolGeometryHelper();
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();

                    zrot.Rotate(System.Math.PI + angle3 * System.Math.PI / 180, new Vector(0, 0, 1));

                    Arc3d arc2 = help.CreateArc(null, diameter1 / 2, System.Math.PI - angle5 * System.Math.PI / 180 - angle3 * System.Math.PI / 180);
                    arc2.Transform(zrot);


                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));



                    arc2.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc2.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Translate(new Vector(-width1 / 2, 0, 0));

                    arc2.Transform(zrot);

                    newProfileSegment.Add(arc2);

                    Vector xAxis1 = new Vector(1, 0, 0);

                    // The closed profile is extruded along +x by width1, so the solid spans x =
                    // -width1/2 to +width1/2.
                    Projection3d projPlate1A = new Projection3d(new ComplexString3d(newProfileSegment), xAxis1, width1, true);



                    // The key outputName + "side1" is looked up again by the rotation step below.
                    outputs.Add(outputName + "side1", projPlate1A);

                }
                else
                {
                    // In the plain-leg version the bore and outer arcs are the same. The upper leg
                    // simply runs to y = length between height1 and height1 + thickness1, with no
                    // lip.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, xGap1Diam1), new Position(-width1 / 2, gap1 / 2, height1 + thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2, height1 + thickness1), new Position(-width1 / 2, length, height1 + thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, height1 + thickness1), new Position(-width1 / 2, length, height1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, height1), new Position(-width1 / 2, gap1 / 2 + thickness1, height1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2 + thickness1, height1), new Position(-width1 / 2, gap1 / 2 + thickness1, yGap1Diam1)));

                    help = new SymbolGeometryHelper();
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    // zrot here is the matrix created before the branch, set to identity before
                    // its first rotation.
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI + angle2 * System.Math.PI / 180, new Vector(0, 0, 1));

                    Arc3d arc1 = help.CreateArc(null, diameter1 / 2 + thickness1, System.Math.PI - angle4 * System.Math.PI / 180 - angle2 * System.Math.PI / 180);
                    arc1.Transform(zrot);


                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));

                    arc1.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc1.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Translate(new Vector(-width1 / 2, 0, 0));

                    arc1.Transform(zrot);

                    newProfileSegment.Add(arc1);

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap1 / 2 + thickness1, -yGap1Diam1), new Position(-width1 / 2, gap2 / 2 + thickness1, -height2)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap2 / 2 + thickness1, -height2), new Position(-width1 / 2, length, -height2)));

                    // The lower leg is closed at y = length between -height2 and -height2 -
                    // thickness1, again with no lip.
                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, -height2), new Position(-width1 / 2, length, -height2 - thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, length, -height2 - thickness1), new Position(-width1 / 2, gap2 / 2, -height2 - thickness1)));

                    newProfileSegment.Add(new Line3d(new Position(-width1 / 2, gap2 / 2, -height2 - thickness1), new Position(-width1 / 2, gap2 / 2, -xGap1Diam1)));

                    help = new SymbolGeometryHelper();
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI + angle3 * System.Math.PI / 180, new Vector(0, 0, 1));

                    Arc3d arc2 = help.CreateArc(null, diameter1 / 2, System.Math.PI - angle5 * System.Math.PI / 180 - angle3 * System.Math.PI / 180);
                    arc2.Transform(zrot);


                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));



                    arc2.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc2.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Translate(new Vector(-width1 / 2, 0, 0));

                    arc2.Transform(zrot);

                    newProfileSegment.Add(arc2);

                    Vector xAxis1 = new Vector(1, 0, 0);

                    Projection3d projPlate1A = new Projection3d(new ComplexString3d(newProfileSegment), xAxis1, width1, true);

                    outputs.Add(outputName + "side1", projPlate1A);
                }
                // Side2 is the half on the negative y side, built from width2. Its legs stop after
                // thickness1 in y, forming short stubs up to height1 and down to -height2 instead
                // of wings.
                if (width2 >= 0)
                {
                    newProfileSegment = new Collection<ICurve>();
                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap1 / 2, xGap1Diam1), new Position(-width2 / 2, -gap1 / 2, height1)));

                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap1 / 2, height1), new Position(-width2 / 2, -gap1 / 2 - thickness1, height1)));

                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap1 / 2 - thickness1, height1), new Position(-width2 / 2, -gap1 / 2 - thickness1, yGap1Diam1)));

                    // help still holds the last side1 helper, so its position and orientation are
                    // set again before arc3.
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    // SetIdentity clears the translation that zrot still holds from the last side1
                    // arc, so this rotation starts from identity.
                    zrot.SetIdentity();
                    zrot.Rotate(2 * System.Math.PI + angle4 * System.Math.PI / 180, new Vector(0, 0, 1));
                    // Arc3 is the outer wrap for this half. Its sweep is negative, with magnitude
                    // π plus both half-angles (≈ 211.66° in the example), so it turns in the
                    // opposite sense to arc1.
                    Arc3d arc3 = help.CreateArc(null, diameter1 / 2 + thickness1, -(System.Math.PI + angle2 * System.Math.PI / 180 + angle4 * System.Math.PI / 180));
                    arc3.Transform(zrot);


                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));

                    arc3.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc3.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    // Shifted to x = -width2/2, the profile plane of this half, rather than
                    // width1's.
                    zrot.Translate(new Vector(-width2 / 2, 0, 0));

                    arc3.Transform(zrot);

                    newProfileSegment.Add(arc3);

                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap2 / 2 - thickness1, -yGap1Diam1), new Position(-width2 / 2, -gap2 / 2 - thickness1, -height2)));

                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap2 / 2 - thickness1, -height2), new Position(-width2 / 2, -gap2 / 2, -height2)));

                    newProfileSegment.Add(new Line3d(new Position(-width2 / 2, -gap2 / 2, -height2), new Position(-width2 / 2, -gap2 / 2, -xGap1Diam1)));


                    help = new SymbolGeometryHelper();
                    help.ActivePosition = new Position(0, 0, 0);
                    help.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();

                    zrot.Rotate(2 * System.Math.PI + angle5 * System.Math.PI / 180, new Vector(0, 0, 1));

                    // Arc4 closes the loop along the bore with radius diameter1/2 and sweep -(π +
                    // 2 × angle3), about -203.07° in the example.
                    Arc3d arc4 = help.CreateArc(null, diameter1 / 2, -(System.Math.PI + angle3 * System.Math.PI / 180 + angle5 * System.Math.PI / 180));
                    arc4.Transform(zrot);


                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));

                    arc4.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(System.Math.PI, new Vector(0, 0, 1));

                    arc4.Transform(zrot);

                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Translate(new Vector(-width2 / 2, 0, 0));

                    arc4.Transform(zrot);

                    newProfileSegment.Add(arc4);


                    Vector xAxis2 = new Vector(1, 0, 0);

                    // Extruded along +x by width2, so this half spans x = -width2/2 to +width2/2
                    // and can differ in width from side1.
                    Projection3d projPlate1B = new Projection3d(new ComplexString3d(newProfileSegment), xAxis2, width2, true);



                    outputs.Add(outputName + "side2", projPlate1B);
                }
                // rotAngle is passed straight to Rotate, whereas angle2 to angle5 are converted
                // from degrees first. It turns the halves about the x axis through the origin, the
                // centre line of the bore circles, so the clamp turns around the pipe without
                // leaving it.
                if (rotAngle != 0)
                {
                    sideNames[0] = outputName + "side1";
                    if (width2 >= 0) { Array.Resize(ref sideNames, 2); sideNames[1] = outputName + "side2"; }
                    zrot = new Matrix4X4();
                    zrot.SetIdentity();
                    zrot.Rotate(rotAngle, new Vector(1, 0, 0));
                    for (int i = 0; i < sideNames.Length; i++)
                    {
                        // The null check skips any slot that was not filled.
                        if (sideNames[i] != null)
                        {
                            // Each stored projection is fetched back by its key and transformed
                            // with the same rotation.
                            Geometry3d newPlaneShape1 = (Geometry3d)outputs[sideNames[i]];
                            newPlaneShape1.Transform(zrot);
                        }
                    }
                    
                }
            }
            catch
            {
                // Outputs added before the failure stay in the dictionary; only the first error
                // message is kept.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, (SmartPartLocalizer.GetString(120, "Error in AddClampWithWings")));
                    return;
                }
            }
        }
    }
}
