/*
 * Builds the solid outputs of a grip clamp symbol and reads plate parameters from the catalog.
 * AddGripClamp lays out a rod path of a line, an arc and a line in the YZ plane, then sweeps a
 * rod-sized circle along it. The sweep is placed four times at mirrored X offsets, and a top box,
 * two projected side plates and two inclined plates are added. Every solid goes into the shared
 * outputs dictionary under outputName plus a suffix, and the passed matrix serves as a scratch
 * transform that is reset before each use. LoadHolePlateDataByQuery copies hole, size, corner and
 * curved-end properties of a named catalog object into a PlateInputs.
 */
using System;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using System.Collections.ObjectModel;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Angle1 and Angle2 go straight into Math.Sin and Math.Cos, so they are radians. Whatever
        /// transform the caller put in matrix is discarded by the first SetIdentity.
        /// </summary>
        public void AddGripClamp(GripClampInputs GripClampinputs, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                Int32 nsurfs = 0;
                double ratio, base1;
                double ratio2, base12;

                // Radius of the rod centreline around the Diameter1 circle, for example Diameter1
                // 0.2 and RodDiameter 0.02 give 0.1 + 0.01 = 0.11.
                double rint = (GripClampinputs.Diameter1 / 2) + (GripClampinputs.RodDiameter / 2);
                // Circular arc (axis ratio 1) of radius rint starting from the axis vector
                // (0,-rint,0) and sweeping Angle1. arc2 below uses the opposite normal, so the two
                // arcs bend to opposite sides.
                EllipticalArc3d arc1 = new EllipticalArc3d(new Position(0, 0, 0), new Vector(-1, 0, 0), new Vector(0, -rint, 0), 1, 0, GripClampinputs.Angle1);
                ratio = Math.Sin(GripClampinputs.Angle1);
                base1 = Math.Cos(GripClampinputs.Angle1);
                Vector dir1 = new Vector(0, ratio, base1);
                // Length of the straight leg so it reaches Offset1, for example Angle1 π/6, rint
                // 0.11 and Offset1 0.3 give (0.3 - 0.055) / 0.866 ≈ 0.283. An angle of π/2 makes
                // the cosine zero and the double division yields infinity rather than throwing.
                double d1 = (GripClampinputs.Offset1 - rint * ratio) / base1;
                Line3d line1 = new Line3d(arc1.EndPoint, dir1, d1);
                EllipticalArc3d arc2 = new EllipticalArc3d(new Position(0, 0, 0), new Vector(1, 0, 0), new Vector(0, -rint, 0), 1, 0, GripClampinputs.Angle2);
                ratio2 = Math.Sin(GripClampinputs.Angle2);
                base12 = Math.Cos(GripClampinputs.Angle2);
                // The Z component is negated relative to dir1, so the second leg mirrors the
                // first.
                Vector dir2 = new Vector(0, ratio2, -base12);
                double d2 = (GripClampinputs.Offset2 - rint * ratio2) / base12;
                Line3d line2 = new Line3d(arc2.EndPoint, dir2, d2);
                // The profile is centred on line1's far end with its normal pointing back along
                // the leg. That point is where the path below begins, so the circle sits square to
                // the start of the sweep.
                Circle3d cirpro = new Circle3d(line1.EndPoint, new Vector(0, -ratio, -base1), GripClampinputs.RodDiameter / 2);

                Collection<ICurve> Curves = new Collection<ICurve>();
                // Curves are ordered end to end so each starts where the previous one stops: line1
                // reversed, then the three-point arc through line1's start, the shared arc start
                // and arc2's end, then line2.
                Line3d pline1 = new Line3d(line1.EndPoint, line1.StartPoint);
                Curves.Add(pline1);
                Arc3d parc = new Arc3d(line1.StartPoint, arc1.StartPoint, arc2.EndPoint);
                Curves.Add(parc);
                Line3d pline2 = new Line3d(arc2.EndPoint, line2.EndPoint);
                Curves.Add(pline2);

                ComplexString3d comx1 = new ComplexString3d(Curves);


                //First,let's sweep the left part
                matrix.SetIdentity();
                nsurfs = 0;
                matrix.Translate(new Vector(GripClampinputs.Width1 / 10, 0, 0));
                Collection<Surface3d> surfs = new Collection<Surface3d>();
                // A fresh sweep is taken for every copy because Transform is applied to the
                // surfaces in place. Reusing one set would move the earlier outputs too.
                surfs = Surface3d.GetSweepSurfacesFromCurve(comx1, cirpro, SurfaceSweepOptions.SweepPlanarProfileOnly);
                foreach (Surface3d surf in surfs)
                {
                    Surface3d plane1 = surf as Surface3d;
                    // The index suffix keeps each key unique within a group, and the group names
                    // keep the four copies apart.
                    surfs[nsurfs].Transform(matrix);
                    outputs.Add(outputName + "leftsweep1" + nsurfs, plane1);
                    nsurfs++;
                }
                matrix.SetIdentity();
                nsurfs = 0;
                // The second left copy sits at -Width1/10, so the two rods are Width1/5 apart, for
                // example ±0.01 for Width1 0.1.
                matrix.Translate(new Vector(-GripClampinputs.Width1 / 10, 0, 0));
                Collection<Surface3d> surfs2 = new Collection<Surface3d>();
                surfs2 = Surface3d.GetSweepSurfacesFromCurve(comx1, cirpro, SurfaceSweepOptions.SweepPlanarProfileOnly);
                foreach (Surface3d surf in surfs2)
                {
                    Surface3d plane2 = surf as Surface3d;
                    surfs2[nsurfs].Transform(matrix);
                    outputs.Add(outputName + "leftsweep2" + nsurfs, plane2);
                    nsurfs++;
                }
                //Move to Right side
                matrix.SetIdentity();
                nsurfs = 0;
                // A half turn about Z maps (x,y,z) to (-x,-y,z), so the right copies face the
                // opposite way. They are offset further by RodDiameter + Thickness2 beyond the
                // Width1/10 spacing.
                matrix.Rotate(Math.PI, new Vector(0, 0, 1));
                matrix.Translate(new Vector(GripClampinputs.Width1 / 10 + GripClampinputs.RodDiameter + GripClampinputs.Thickness2, 0, 0));

                Collection<Surface3d> rsurfs = new Collection<Surface3d>();
                rsurfs = Surface3d.GetSweepSurfacesFromCurve(comx1, cirpro, SurfaceSweepOptions.SweepPlanarProfileOnly);
                foreach (Surface3d surf in rsurfs)
                {
                    Surface3d plane1 = surf as Surface3d;
                    rsurfs[nsurfs].Transform(matrix);
                    outputs.Add(outputName + "rightsweep1" + nsurfs, plane1);
                    nsurfs++;
                }
                matrix.SetIdentity();
                nsurfs = 0;
                matrix.Rotate(Math.PI, new Vector(0, 0, 1));
                matrix.Translate(new Vector(-GripClampinputs.Width1 / 10 - GripClampinputs.RodDiameter - GripClampinputs.Thickness2, 0, 0));

                Collection<Surface3d> rsurfs2 = new Collection<Surface3d>();
                rsurfs2 = Surface3d.GetSweepSurfacesFromCurve(comx1, cirpro, SurfaceSweepOptions.SweepPlanarProfileOnly);
                foreach (Surface3d surf in rsurfs2)
                {
                    Surface3d plane2 = surf as Surface3d;
                    rsurfs2[nsurfs].Transform(matrix);
                    outputs.Add(outputName + "rightsweep2" + nsurfs, plane2);
                    nsurfs++;
                }

                SymbolGeometryHelper asymbolGeometryHelper = new SymbolGeometryHelper();
                // The box starts at the top of the Diameter1 circle. With Height1 0.3 and
                // Diameter1 0.2, its first size is 0.2 from Z 0.1, and the two add up to Height1.
                asymbolGeometryHelper.ActivePosition = new Position(0, 0, GripClampinputs.Diameter1 / 2);
                asymbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                Projection3d top_plate = asymbolGeometryHelper.CreateBox(null, GripClampinputs.Height1 - GripClampinputs.Diameter1 / 2, GripClampinputs.Width1, GripClampinputs.Thickness1);
                outputs.Add(outputName + "TopPlate", top_plate);

                matrix = new Matrix4X4();
                matrix.SetIdentity();

                double astr = (GripClampinputs.Height2 - rint) / ratio2;
                // Half-angle of a chord of width Width2 on the Diameter1 circle, for example
                // Width2 0.05 and Diameter1 0.2 give asin(0.25) ≈ 0.253 rad. Width2 larger than
                // Diameter1 makes Math.Asin return NaN.
                double bstr = Math.Asin(GripClampinputs.Width2 / GripClampinputs.Diameter1);
                // Both arcs start at the bottom of the Diameter1 circle, (0,0,-Diameter1/2), and
                // sweep bstr to either side in the YZ plane.
                EllipticalArc3d th_arc1 = new EllipticalArc3d(new Position(0, 0, 0), new Vector(1, 0, 0), new Vector(0, 0, -GripClampinputs.Diameter1 / 2), 1, 0, bstr);
                EllipticalArc3d th_arc2 = new EllipticalArc3d(new Position(0, 0, 0), new Vector(-1, 0, 0), new Vector(0, 0, -GripClampinputs.Diameter1 / 2), 1, 0, bstr);

                Collection<Position> points = new Collection<Position>();
                Collection<Position> ipoints = new Collection<Position>();
                Collection<Position> mpoints = new Collection<Position>();
                // The spline tip lies at depth Height2, with flanking points at Y ±0.2·Width2
                // raised by 0.4 of that offset. For example, Width2 0.05 gives Y ±0.01 and Z =
                // -Height2 + 0.004.
                double offset1 = 0.2 * GripClampinputs.Width2;
                double offsetz = -GripClampinputs.Height2 + 0.4 * offset1;
                points.Add(new Position(0, offset1, offsetz));
                points.Add(new Position(0, 0, -GripClampinputs.Height2));
                points.Add(new Position(0, -offset1, offsetz));

                // The fixed 0.3 lengths must be long enough for line11 to meet line9, because
                // mpoints[0] is read directly afterward.
                Line3d line9 = new Line3d(new Position(0, offset1, offsetz), new Vector(0, base12, ratio2), (0.3));
                Line3d line10 = new Line3d(new Position(0, -offset1, offsetz), new Vector(0, -base12, ratio2), (.3));
                Line3d line11 = new Line3d(th_arc1.EndPoint, new Vector(0, 0, -1), (.3));

                line11.Intersect(line9, out mpoints, out ipoints, out GeometryIntersectionType mintyper);

                // Only the +Y intersection is computed. The -Y side reuses it with Y negated,
                // relying on the outline being symmetric about the XZ plane.
                double inter_x = mpoints[0].X;
                double inter_y = mpoints[0].Y;
                double inter_z = mpoints[0].Z;

                Collection<ICurve> atpath2 = new Collection<ICurve>();
                // The outline closes on itself. It runs along the spline from +Y to -Y, up to the
                // mirrored intersection and the left arc end, then over the arc through the bottom
                // to the right arc end, and back through the intersection to the spline start.
                BSplineCurve3d spl6 = new BSplineCurve3d(3, points, new Vector(0, -base12, -ratio2), new Vector(0, -base12, ratio2), false, false);
                atpath2.Add(spl6);
                Line3d line12 = new Line3d(new Position(0, -offset1, offsetz), new Position(inter_x, -inter_y, inter_z));
                atpath2.Add(line12);
                Line3d line14 = new Line3d(new Position(inter_x, -inter_y, inter_z), th_arc2.EndPoint);
                atpath2.Add(line14);
                Arc3d arc5 = new Arc3d(th_arc2.EndPoint, th_arc2.StartPoint, th_arc1.EndPoint);
                atpath2.Add(arc5);
                Line3d line15 = new Line3d(th_arc1.EndPoint, mpoints[0]);
                atpath2.Add(line15);
                Line3d line16 = new Line3d(mpoints[0], new Position(0, offset1, offsetz));
                atpath2.Add(line16);
                ComplexString3d comx2 = new ComplexString3d(atpath2);

                // Each side plate is projected Thickness2 away from the centre and shifted to
                // Width1/10 + RodDiameter/2. For example, Width1 0.1 and RodDiameter 0.02 put the
                // plates at X ±0.02.
                Projection3d th_plateproj1 = new Projection3d(comx2, new Vector(1, 0, 0), GripClampinputs.Thickness2, true);
                matrix.SetIdentity();
                matrix.Translate(new Vector(GripClampinputs.Width1 / 10 + GripClampinputs.RodDiameter / 2, 0, 0));
                th_plateproj1.Transform(matrix);

                Projection3d th_plateproj2 = new Projection3d(comx2, new Vector(-1, 0, 0), GripClampinputs.Thickness2, true);
                matrix.SetIdentity();
                matrix.Translate(new Vector(-GripClampinputs.Width1 / 10 - GripClampinputs.RodDiameter / 2, 0, 0));
                th_plateproj2.Transform(matrix);

                outputs.Add(outputName + "BotPlateProj1", th_plateproj1);
                outputs.Add(outputName + "BotPlateProj2", th_plateproj2);

                Collection<Position> wpoints = new Collection<Position>();
                Collection<Position> gpoints = new Collection<Position>();

                // The point where the second rod leg meets line9 locates both inclined plates;
                // wpoints[0] is read without checking the count.
                line2.Intersect(line9, out wpoints, out gpoints, out GeometryIntersectionType wintyper);

                //Let's create the tangency plates which fills the gap underneath the pipe.

                SymbolGeometryHelper asymbolGeometryHelper1 = new SymbolGeometryHelper();
                // Spans both rod pairs plus plate thickness, for example RodDiameter 0.02,
                // Thickness2 0.01 and Width1 0.1 give 0.04 + 0.02 + 0.02 = 0.08.
                double blength = 2 * GripClampinputs.RodDiameter + 2 * GripClampinputs.Thickness2 + 0.2 * GripClampinputs.Width1;
                Projection3d atan_plate1 = asymbolGeometryHelper1.CreateBox(null, blength, 2 * GripClampinputs.RodDiameter, GripClampinputs.Thickness2);
                matrix.SetIdentity();
                // The X origin is pulled back by half the length, and the plate is tilted by
                // Angle2 about X to follow the rod leg.
                matrix.Translate(new Vector(wpoints[0].X - blength / 2, wpoints[0].Y, wpoints[0].Z));
                matrix.Rotate(GripClampinputs.Angle2, new Vector(1, 0, 0));
                atan_plate1.Transform(matrix);
                outputs.Add(outputName + "tanPlate1", atan_plate1);

                SymbolGeometryHelper asymbolGeometryHelper2 = new SymbolGeometryHelper();
                Projection3d atan_plate2 = asymbolGeometryHelper2.CreateBox(null, GripClampinputs.Width1, 2 * GripClampinputs.RodDiameter, GripClampinputs.Thickness2);
                matrix.SetIdentity();
                // The mirror plate uses the negated Y of the intersection, the opposite tilt, and
                // Width1 as its length.
                matrix.Translate(new Vector(wpoints[0].X - GripClampinputs.Width1 / 2, -wpoints[0].Y, wpoints[0].Z));
                matrix.Rotate(-GripClampinputs.Angle2, new Vector(1, 0, 0));
                atan_plate2.Transform(matrix);

                outputs.Add(outputName + "tanPlate2", atan_plate2);
            }
            catch
            {
                // Any failure is swallowed, and outputs added before it stay in the dictionary.
                // Only the first error message is kept.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(447, "Error in LoadGripclampData"));
            }
        }

        // Function to load Plate Data By Shape Name
        public PlateInputs LoadHolePlateDataByQuery(string refShapeName)
        {
            // Created before the try, so the fields keep their defaults when the lookup is skipped
            // or fails.
            PlateInputs plateInputs = new PlateInputs();
            try
            {
                // Empty, null or "No Value" names skip the catalog lookup, and the defaults are
                // returned.
                if (refShapeName != String.Empty && refShapeName != "No Value" && refShapeName != null)
                {
                    // The part is resolved by name in the catalog of the active plant on the
                    // active site.
                    Catalog shapeCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject shapeCatalogPart = shapeCatalog.GetNamedObject(refShapeName);

                    // Each call writes into the PlateInputs field passed by ref, grouped by the
                    // interface that owns the property.
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsHole1", "Hole1Diameter", ref plateInputs.Hole1Diameter);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsHole1", "Hole1HInset", ref plateInputs.Hole1HInset);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsHole1", "Hole1VInset", ref plateInputs.Hole1VInset);

                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsWidth1", "Width1", ref plateInputs.width1);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsLength1", "Length1", ref plateInputs.length1);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsThickness1", "Thickness1", ref plateInputs.thickness1);

                    // Each corner group reads one code-list type followed by X, Y and radius
                    // values.
                    GetCodeListValue(shapeCatalogPart, "IJUAhsTLCorner", "TLCornerType", ref plateInputs.tlCornerType);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTLCorner", "TLCornerX", ref plateInputs.tlCornerX);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTLCorner", "TLCornerY", ref plateInputs.tlCornerY);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTLCorner", "TLCornerRadius", ref plateInputs.tlCornerRad);

                    GetCodeListValue(shapeCatalogPart, "IJUAhsTRCorner", "TRCornerType", ref plateInputs.trCornerType);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTRCorner", "TRCornerX", ref plateInputs.trCornerX);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTRCorner", "TRCornerY", ref plateInputs.trCornerY);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsTRCorner", "TRCornerRadius", ref plateInputs.trCornerRad);

                    GetCodeListValue(shapeCatalogPart, "IJUAhsBLCorner", "BLCornerType", ref plateInputs.blCornerType);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBLCorner", "BLCornerX", ref plateInputs.blCornerX);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBLCorner", "BLCornerY", ref plateInputs.blCornerY);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBLCorner", "BLCornerRadius", ref plateInputs.blCornerRad);

                    GetCodeListValue(shapeCatalogPart, "IJUAhsBRCorner", "BRCornerType", ref plateInputs.brCornerType);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBRCorner", "BRCornerX", ref plateInputs.brCornerX);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBRCorner", "BRCornerY", ref plateInputs.brCornerY);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsBRCorner", "BRCornerRadius", ref plateInputs.brCornerRad);

                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsCurvedEnd", "CurvedEndRad", ref plateInputs.curvedEndRad);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsCurvedEnd", "CurvedEndX", ref plateInputs.curvedEndX);
                    GetDoublePropertyValue(shapeCatalogPart, "IJUAhsCurvedEnd", "CurvedEndY", ref plateInputs.curvedEndY);
                }
                return plateInputs;
            }
            catch
            {
                // As in AddGripClamp, an earlier message is not overwritten. Fields filled before
                // the exception keep their values in the returned object.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(152, "Error in LoadHolePlateDataByQuery"));
                }
                return plateInputs;
            }
        }
    }
}
