using System;
using System.Collections.ObjectModel;
using System.Text;
using Valnovex.SP3D;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
      
        /// <summary>
        /// Every solid is built in a local frame and then transformed by matrix before it is added
        /// to outputs under outputName plus a suffix. Because strutA is passed by ref, the segment
        /// lengths recalculated below are visible to the caller afterwards. setposition is an extra
        /// length added to shape4.
        /// </summary>
        public void AddStrutA(ref StrutAInputs strutA, Matrix4X4 matrix, OutputDictionary outputs, string outputName, double setposition = 0)
        {
            try
            {
                SymbolGeometryHelper geometryHelper = new SymbolGeometryHelper();
                Line3d line3d;
                // Running Z position where the next segment starts. The end fitting sets it,
                // LoopTrim adjusts it, and each drawn segment advances it.
                double lenZpos = 0.0;
                // Length that the Loop end takes from the overall length when the stretched
                // segment is sized. It stays 0 for the other end types.
                double RightNutZ = 0;

                Matrix4X4 matrix1 = new Matrix4X4();

                Collection<ICurve> collection = new Collection<ICurve>();


                // Loop end: a disc of diameter1 and thickness thickness1, standing on edge so that
                // its rim meets the segments at Z = diameter1/2.
                if (strutA.rodEndType == RodEndTypes.Loop) //2
                {
                    // With the active position at -thickness1/2 and extrusion along +Z for
                    // thickness1, the cylinder is centred on the origin. For example, thickness1 =
                    // 10 gives Z from -5 to 5.
                    geometryHelper.ActivePosition = new Position(0, 0, -strutA.thickness1 / 2);
                    geometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(0, 0, 1).GetOrthogonalVector());
                    Projection3d strutLeftNut = geometryHelper.CreateCylinder(null, strutA.diameter1 / 2, strutA.thickness1);

                    // The 90° turn about X tips the cylinder axis into the XY plane, and angle1
                    // (in degrees) then spins it about Z. The disc's centre stays at the origin.
                    matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                    matrix1.Rotate(strutA.angle1 * Math.PI / 180, new Vector(0, 0, 1), new Position(0, 0, 0));

                    strutLeftNut.Transform(matrix1);
                    strutLeftNut.Transform(matrix);
                    outputs.Add(outputName + "End1", strutLeftNut);

                    // The segments start at the top of the disc's rim, one radius up from its
                    // centre.
                    lenZpos = strutA.diameter1 / 2;
                    RightNutZ = strutA.diameter1 / 2;

                }
                else if (strutA.rodEndType == RodEndTypes.Stud) //3
                {
                    // Stud end: the segments start above the stud, whose straight sides run from Z
                    // = 0 to length1.
                    lenZpos = strutA.length1;

                    // A positive gap1 produces two parallel plates, End1 and End2, with a slot of
                    // width gap1 between them. Otherwise a single plate centred on Y = 0 is drawn.
                    if (strutA.gap1 > 0)
                    {
                        geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        Arc3d leftTop = geometryHelper.CreateArc(null, strutA.diameter1 / 2, Math.PI);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(Math.PI , new Vector(0, 0, 1));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0));

                        // The X offset becomes a Y offset after the following 90° turn about Z.
                        // This puts the arc in the plane Y = -thickness1 - gap1/2, the same plane
                        // used by the three lines below.
                        matrix1.Translate(new Vector(-strutA.thickness1 - strutA.gap1 / 2, 0, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 0, 1), new Position(0, 0, 0));
                        matrix1.Rotate(strutA.angle1 * Math.PI / 180, new Vector(0, 0, 1), new Position(0, 0, 0));

                        leftTop.Transform(matrix1);
                        collection.Add(leftTop);
                        
                        // The three lines trace a U outline: up the side at X = -diameter1/2,
                        // across the top at Z = length1, and down at X = +diameter1/2. Together
                        // with the half-circle arc of radius diameter1/2, they close the profile.
                        // Each line is turned by angle1 about Z to match the arc.
                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, 0), new Position(-strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, strutA.length1));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, strutA.length1));


                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, -strutA.thickness1 - strutA.gap1 / 2, 0));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        // The closed outline is extruded thickness1 along the Y direction turned
                        // by angle1. Example: thickness1 = 5 and gap1 = 10 give a top plate
                        // spanning Y -10 to -5, and the bottom plate below spans Y 5 to 10. That
                        // leaves exactly gap1 between them.
                        Projection3d topstud = new Projection3d(new ComplexString3d(collection), matrix1.Transform(new Vector(0, strutA.thickness1, 0)), strutA.thickness1, true);

                        matrix1 = new Matrix4X4();
                        matrix1.Transform(new Vector(0, strutA.thickness1, 0));
                        topstud.Transform(matrix1);
                        topstud.Transform(matrix);
                        outputs.Add(outputName + "End1", topstud);

                        // A fresh collection and helper keep the second plate's outline from
                        // including the first plate's curves.
                        collection = new Collection<ICurve>();
                        geometryHelper = new SymbolGeometryHelper();
                        Arc3d stud4 = geometryHelper.CreateArc(null, strutA.diameter1 / 2, Math.PI);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(Math.PI, new Vector(0, 0, 1));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0));

                        // The second plate's profile starts at Y = +gap1/2, mirroring the first
                        // plate across the slot.
                        matrix1.Translate(new Vector(strutA.gap1 / 2, 0, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 0, 1), new Position(0, 0, 0));
                        matrix1.Rotate(strutA.angle1 * Math.PI / 180, new Vector(0, 0, 1), new Position(0, 0, 0));

                        stud4.Transform(matrix1);
                        collection.Add(stud4);

                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, strutA.gap1 / 2, 0), new Position(-strutA.diameter1 / 2, strutA.gap1 / 2, strutA.length1));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, strutA.gap1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, strutA.gap1 / 2, strutA.length1));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(strutA.diameter1 / 2, strutA.gap1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, strutA.gap1 / 2, 0));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        // This uses the same extrusion as the first plate, again toward +Y, so
                        // this plate occupies gap1/2 to gap1/2 + thickness1.
                        Projection3d bottomstud = new Projection3d(new ComplexString3d(collection), matrix1.Transform(new Vector(0, strutA.thickness1, 0)), strutA.thickness1, true);

                        matrix1 = new Matrix4X4();
                        matrix1.Transform(new Vector(0, strutA.thickness1, 0));
                        bottomstud.Transform(matrix1);
                        bottomstud.Transform(matrix);

                        outputs.Add(outputName + "End2", bottomstud);

                    }
                    else
                    {
                        // Single plate: the profile sits at Y = -thickness1/2, so extruding
                        // thickness1 toward +Y centres the plate on the origin. Example:
                        // thickness1 = 6 spans Y -3 to 3.
                        geometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        Arc3d leftTop = geometryHelper.CreateArc(null, strutA.diameter1 / 2, Math.PI);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(Math.PI , new Vector(0, 0, 1));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0));

                        matrix1.Translate(new Vector(-strutA.thickness1 / 2, 0, 0));
                        matrix1.Rotate(Math.PI / 2, new Vector(0, 0, 1), new Position(0, 0, 0));
                        matrix1.Rotate(strutA.angle1 * Math.PI / 180, new Vector(0, 0, 1), new Position(0, 0, 0));

                        leftTop.Transform(matrix1);
                        collection.Add(leftTop);

                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, -strutA.thickness1 / 2, 0), new Position(-strutA.diameter1 / 2, -strutA.thickness1 / 2, strutA.length1));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(-strutA.diameter1 / 2, -strutA.thickness1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, -strutA.thickness1 / 2, strutA.length1));


                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        line3d = new Line3d(new Position(strutA.diameter1 / 2, -strutA.thickness1 / 2, strutA.length1), new Position(strutA.diameter1 / 2, -strutA.thickness1 / 2, 0));

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        line3d.Transform(matrix1);
                        collection.Add(line3d);

                        matrix1 = new Matrix4X4();
                        matrix1.Rotate(strutA.angle1 / 180 * Math.PI, new Vector(0, 0, 1));
                        Projection3d topstud = new Projection3d(new ComplexString3d(collection), matrix1.Transform(new Vector(0, strutA.thickness1, 0)), strutA.thickness1, true);

                        topstud.Transform(matrix);
                        outputs.Add(outputName + "End1", topstud);
                    }
                }
                else if (strutA.rodEndType == RodEndTypes.EyeNut || strutA.rodEndType == RodEndTypes.BendNut)//4, 5
                {

                    // Eye and bend nut ends: the vector from Z = -thickness1 up to the origin sets
                    // both the axis and the length of a cylinder. Its top face lies at Z = 0, so
                    // the segments start at lenZpos = 0.
                    Vector paramVector = (new Position(0, 0, 0)).Subtract(new Position(0, 0, -strutA.thickness1));

                    geometryHelper.ActivePosition = new Position(0, 0, -strutA.thickness1);
                    geometryHelper.SetOrientation(paramVector, paramVector.GetOrthogonalVector());
                    Projection3d strutLeftNut = geometryHelper.CreateCylinder(null, strutA.diameter1 / 2, paramVector.Length);

                    strutLeftNut.Transform(matrix);
                    outputs.Add(outputName + "End1", strutLeftNut);

                }

                //FINISH NUTS
                //***********


                strutA.shape4.ShapeLength = strutA.shape4.ShapeLength + setposition;

                // Only the segment numbered by stretchShape (1 to 5) is resized, to length -
                // length1 - the other four lengths - RightNutZ. Example: length 1000, length1 50,
                // four others of 100 each, and RightNutZ 0 give 550. shape4 already includes
                // setposition, except when stretchShape is 4: shape4 is then overwritten and
                // setposition has no effect. Any other value leaves every length unchanged.
                if (strutA.stretchShape == 1) { strutA.shape1.ShapeLength = strutA.length - strutA.length1 - strutA.shape2.ShapeLength - strutA.shape3.ShapeLength - strutA.shape4.ShapeLength - strutA.shape5.ShapeLength - RightNutZ; }
                if (strutA.stretchShape == 2) { strutA.shape2.ShapeLength = strutA.length - strutA.length1 - strutA.shape1.ShapeLength - strutA.shape3.ShapeLength - strutA.shape4.ShapeLength - strutA.shape5.ShapeLength - RightNutZ; }
                if (strutA.stretchShape == 3) { strutA.shape3.ShapeLength = strutA.length - strutA.length1 - strutA.shape1.ShapeLength - strutA.shape2.ShapeLength - strutA.shape4.ShapeLength - strutA.shape5.ShapeLength - RightNutZ; }
                if (strutA.stretchShape == 4) { strutA.shape4.ShapeLength = strutA.length - strutA.length1 - strutA.shape1.ShapeLength - strutA.shape3.ShapeLength - strutA.shape2.ShapeLength - strutA.shape5.ShapeLength - RightNutZ; }
                if (strutA.stretchShape == 5) { strutA.shape5.ShapeLength = strutA.length - strutA.length1 - strutA.shape1.ShapeLength - strutA.shape3.ShapeLength - strutA.shape4.ShapeLength - strutA.shape2.ShapeLength - RightNutZ; }

                double LoopTrim;
                // A straight segment narrower than the loop would leave a gap against the loop's
                // curved rim, so shape1 is pushed down into the disc.
                if (strutA.rodEndType == RodEndTypes.Loop & strutA.shape1.ShapeWidth1 < strutA.diameter1)
                {
                    // The trim is the sagitta of a chord of width ShapeWidth1 on a circle of
                    // radius diameter1/2. Example: diameter1 20 and width 12 give 10 - sqrt(100 -
                    // 36) = 2, so shape1 grows by 2 and starts 2 lower.
                    LoopTrim = strutA.diameter1 / 2 - Math.Sqrt(strutA.diameter1 / 2 * strutA.diameter1 / 2 - strutA.shape1.ShapeWidth1 / 2 * strutA.shape1.ShapeWidth1 / 2);
                    strutA.shape1.ShapeLength = strutA.shape1.ShapeLength + LoopTrim;
                }
                else LoopTrim = 0;

                // Moving the start down by the same amount that shape1 grew keeps the far end of
                // the chain where the stretch calculation put it.
                lenZpos = lenZpos - LoopTrim;

                // Each segment is placed at the current lenZpos and then composed with the
                // caller's matrix. MakeShape advances lenZpos only for segments it actually draws,
                // so skipped segments take no space. Only shape1 also turns by angle1.
                matrix1 = new Matrix4X4();
                matrix1.Translate(new Vector(0, 0, lenZpos));
                matrix1.Rotate(strutA.angle1 * Math.PI / 180, new Vector(0, 0, 1), new Position(0, 0, 0));
                matrix1.MultiplyMatrix(matrix);
                this.MakeShape(strutA.shape1, matrix1, outputs, ref lenZpos, outputName + "Shape1");

                matrix1 = new Matrix4X4();
                matrix1.Translate(new Vector(0, 0, lenZpos));
                matrix1.MultiplyMatrix(matrix);
                this.MakeShape(strutA.shape2, matrix1, outputs, ref lenZpos, outputName + "Shape2");

                matrix1 = new Matrix4X4();
                matrix1.Translate(new Vector(0, 0, lenZpos));
                matrix1.MultiplyMatrix(matrix);
                this.MakeShape(strutA.shape3, matrix1, outputs, ref lenZpos, outputName + "Shape3");

                matrix1 = new Matrix4X4();
                matrix1.Translate(new Vector(0, 0, lenZpos));
                matrix1.MultiplyMatrix(matrix);
                this.MakeShape(strutA.shape4, matrix1, outputs, ref lenZpos, outputName + "Shape4");

                matrix1 = new Matrix4X4();
                matrix1.Translate(new Vector(0, 0, lenZpos));
                matrix1.MultiplyMatrix(matrix);
                this.MakeShape(strutA.shape5, matrix1, outputs, ref lenZpos, outputName + "Shape5");

                matrix1 = new Matrix4X4();

                // The final nut (shape6) is oriented by direction1. Up keeps its axis along +Z,
                // Down flips it, and the other directions lay it along X or Y. It is then moved to
                // (loc1X, loc1Y, loc1Z), independent of lenZpos.
                if (strutA.direction1 == RightNutDirection.Front) matrix1.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                if (strutA.direction1 == RightNutDirection.Back) matrix1.Rotate(-Math.PI / 2, new Vector(0, 1, 0));
                if (strutA.direction1 == RightNutDirection.Left) matrix1.Rotate(-Math.PI / 2, new Vector(1, 0, 0));
                if (strutA.direction1 == RightNutDirection.Right) matrix1.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                if (strutA.direction1 == RightNutDirection.Up) matrix1 = new Matrix4X4();
                if (strutA.direction1 == RightNutDirection.Down) matrix1.Rotate(Math.PI, new Vector(1, 0, 0));

                matrix1.Translate(new Vector(strutA.loc1X, strutA.loc1Y, strutA.loc1Z));
                matrix1.MultiplyMatrix(matrix);

                // AddNut is called directly rather than through MakeShape, so shape6 is drawn even
                // with zero sizes or type None, and lenZpos is not advanced.
                AddNut(strutA.shape6, matrix1, outputs, outputName + "Shape6");


            }
            catch
            {
                // Any failure ends the drawing where it stopped, and outputs already added remain
                // in the dictionary. The error text is set only when no earlier message exists, so
                // the first recorded error is kept.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(390, "Error in AddStrutA."));
                }
            }
        }

        /// <summary>
        /// Draws one segment with AddNut and advances curZpos by its length. A segment whose type
        /// is None, or whose width or length compares equal to 0 under cmpdbl, is skipped and
        /// consumes no Z distance.
        /// </summary>
        public void MakeShape(NutInputs myShape, Matrix4X4 matrix, OutputDictionary outputs, ref double curZpos, string name)
        {
            try
            {
                // The single & operator evaluates every comparison, even after an earlier one has
                // already failed.
                if (myShape.ShapeType != NutTypes.None & !HgrCompareDoubleService.cmpdbl(myShape.ShapeWidth1, 0) & !HgrCompareDoubleService.cmpdbl(myShape.ShapeWidth2, 0) & !HgrCompareDoubleService.cmpdbl(myShape.ShapeLength, 0))
                {
                    this.AddNut(myShape, matrix, outputs, name);
                    // curZpos is advanced only after AddNut returns, so a segment that throws
                    // leaves the caller's position unchanged.
                    curZpos = curZpos + myShape.ShapeLength;
                }
            }
            catch
            {
                // A failing segment is swallowed here, so AddStrutA carries on with the next
                // segment.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(391, "Error in MakeShape"));
                }
            }
        }




        /// <summary>
        /// Looks up a catalog part by name and copies its dimensions into a new WBABoltInputs. An
        /// empty name, "No Value" or null returns the defaults untouched.
        /// </summary>
        public WBABoltInputs LoadWBABoltDataByQuery(string refShapeName)
        {
            WBABoltInputs returnValues = new WBABoltInputs();
            try
            {
                // With &, all three comparisons run. Comparing a null string with != does not
                // throw, so the null check still works last.
                if (refShapeName != "" & refShapeName != "No Value" & refShapeName != null)
                {
                    Catalog Ctlg = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

                    // The same part object supplies every property read below. Each read names an
                    // interface and a property, and the value is cast to double or, for corner
                    // types, to int.
                    BusinessObject BO = Ctlg.GetNamedObject(refShapeName);

                    returnValues.Gap1 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsGap1", "Gap1")).PropValue.Value;
                    returnValues.Thickness1 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
                    returnValues.Height1 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
                    returnValues.Width1 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
                    returnValues.Offset1 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                    returnValues.Width2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
                    returnValues.Length2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsLength2", "Length2")).PropValue.Value;
                    returnValues.Thickness2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
                    returnValues.Offset2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsOffset2", "Offset2")).PropValue.Value;
                    returnValues.Gap2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsGap2", "Gap2")).PropValue.Value;
                    returnValues.Width3 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
                    returnValues.Length3 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsLength3", "Length3")).PropValue.Value;
                    returnValues.Thickness3 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
                    returnValues.Offset3 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsOffset3", "Offset3")).PropValue.Value;
                    returnValues.Pin1Diameter = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
                    returnValues.Pin1Length = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
                    returnValues.Height2 = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsHeight2", "Height2")).PropValue.Value;
                    // Corner type values are codelist entries, stored as their integer code rather
                    // than a double.
                    returnValues.TLCornerType = (int)((PropertyValueCodelist)BO.GetPropertyValue("IJUAhsTLCorner", "TLCornerType")).PropValue;
                    returnValues.TLCornerX = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTLCorner", "TLCornerX")).PropValue.Value;
                    returnValues.TLCornerY = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTLCorner", "TLCornerY")).PropValue.Value;
                    returnValues.TLCornerRadius = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTLCorner", "TLCornerRadius")).PropValue.Value;
                    returnValues.TRCornerType = (int)((PropertyValueCodelist)BO.GetPropertyValue("IJUAhsTRCorner", "TRCornerType")).PropValue;
                    returnValues.TRCornerX = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTRCorner", "TRCornerX")).PropValue.Value;
                    returnValues.TRCornerY = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTRCorner", "TRCornerY")).PropValue.Value;
                    returnValues.TRCornerRadius = (double)((PropertyValueDouble)BO.GetPropertyValue("IJUAhsTRCorner", "TRCornerRadius")).PropValue.Value;

                }
            }
            catch
            {
                // A missing property or part lands here. Fields read before the failure keep their
                // values, and the rest keep their defaults.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(398, "Error in LoadWBABoltDataByQuery method."));
                }
            }
            // The result is always returned, even after an error, so callers get a partly or fully
            // defaulted object rather than null.
            return returnValues;
        }
    }
}
