namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;

    /// <summary>
    /// Created a SmartPartComponentDefinition class which derives from
    /// HangerComponentSymbolDefinition for geometry creation using C# Add-In code
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds the clip, bolt and nut outputs for one beam clip. outputName is only a prefix: the
        /// keys written are outputName plus Clip, Bolt, Nut1 and Nut2, or TopBox, BotBox, Bolt,
        /// Nut1 and Nut2, so two clips sharing one outputs dictionary need different prefixes or
        /// their keys meet. In cases 1 to 6 clampThickness moves only the bolt and nuts, never the
        /// clip outline; in case 7 it also sets how far apart the two plates are. matrix is applied
        /// to each piece after it is built in local coordinates.
        /// </summary>
        public void AddBeamClip(BeamClipInputs beamClip, double clampThickness, Matrix4X4 matrix, OutputDictionary outputs, string outputName, List<string> objectColl = null)
        {
            try
            {
                SymbolGeometryHelper HangerInputs = new SymbolGeometryHelper();
                // Filled only inside a nut branch, from the bolt's head sizes, and used only for
                // Nut1; Nut2 takes beamClip.Nut as it comes.
                NutInputs nutInputs = new NutInputs();
                Collection<Position> centerPositions = new Collection<Position>();
                Matrix4X4 nutMatrix = new Matrix4X4();

                // ShapeType picks the clip form. A value with no matching case falls through the
                // switch, so nothing is added to outputs or objectColl and no message is raised.
                switch (beamClip.ShapeType)
                {
                    // Case 1, traced with ClipHeight1 40, ClipThickness1 6, ClipThickness2 4,
                    // ClipThickness 5, ClipWidth1 30 and ClipWidth2 20, gives Y-Z points (0,0),
                    // (0,-30), (-15,-30), (-15,-34), (5,-34), (5,6), (-25,6), (-25,0) and back to
                    // (0,0). That is a web 5 wide from z -34 to 6, a top flange 30 wide and 6
                    // thick, and a bottom foot 20 wide and 4 thick on the same side as the top
                    // flange. The total height is ClipHeight1.
                    case 1:
                        {
                            // ShapeType - Detail Five, QH-MB30.1-01-003
                            // Inverted Monorail CH
                            centerPositions = new Collection<Position>();

                            // Every point shares x = -ClipDepth/2, so the outline lies in one Y-Z
                            // plane. The last point repeats the first so the outline is closed
                            // before it is swept.
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - beamClip.ClipThickness1 - beamClip.ClipThickness2)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipThickness1 - beamClip.ClipThickness2)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            // The outline is swept along +X by ClipDepth, starting from x =
                            // -ClipDepth/2. The clip therefore spans -ClipDepth/2 to ClipDepth/2
                            // and is centred on x = 0, the plane that holds the bolt and nuts.
                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            // All outline coordinates are local; matrix puts the clip in its final
                            // place, and the bolt and nuts get the same matrix so they stay
                            // aligned with it.
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            // objectColl is optional; when given, it receives each output name
                            // right after that output is stored, in build order.
                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                // A new helper for each shape, so the bolt's position and
                                // orientation start from nothing set by earlier code.
                                HangerInputs = new SymbolGeometryHelper();

                                // The bolt starts on the inner face of the bottom foot, raised by
                                // clampThickness, at y = -BoltOffset. With the case 1 numbers
                                // above and clampThickness 10, z = -40 + 6 + 4 + 10 = -20, while
                                // the foot's inner face is at -30.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + beamClip.ClipThickness1 + beamClip.ClipThickness2 + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                // The radius is half of BoltDiameter and the length is BoltLength
                                // minus HeadThickness. With BoltLength 60 and HeadThickness 8 the
                                // cylinder is 52 long. The guard above skips bolt and nuts
                                // entirely unless both BoltLength and BoltDiameter are positive.
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    // Nut1 is sized from the bolt's head: length HeadThickness,
                                    // width HeadWidth and shape HeadType. This branch runs only
                                    // when HeadWidth and HeadThickness are both positive, so a
                                    // bolt with no head data gets no nuts at all, not even Nut2.
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 sits at the bolt start plus BoltLength minus
                                    // HeadThickness. Continuing the case 1 example with BoltLength
                                    // 60 and HeadThickness 8, z = 60 - 40 + 6 + 4 + 10 - 8 = 32,
                                    // which is -20 + 52.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + beamClip.ClipThickness1 + beamClip.ClipThickness2 + clampThickness - beamClip.Bolt.HeadThickness);
                                    // AddNut gets the local placement in nutMatrix and stores the
                                    // nut in outputs under this exact name. The lookup below must
                                    // use the same key and must come after this call.
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    // The stored nut is fetched back by name and moved by matrix,
                                    // putting it in the same frame as the clip and bolt. If the
                                    // stored object is not a Projection3d the cast throws and
                                    // control goes to the catch.
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];
                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 sits at z = ClipThickness1, the top face of the upper
                                    // flange (6 in the example). It does not move with bolt length
                                    // or clamp thickness.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness1);
                                    // Unlike Nut1, Nut2 takes its sizes and shape from
                                    // beamClip.Nut as given.
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];
                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Case 2 is the case 1 outline without the bottom foot. With ClipHeight1 40,
                    // ClipThickness1 6, ClipThickness 5 and ClipWidth1 30 the points are (0,0),
                    // (0,-34), (5,-34), (5,6), (-25,6), (-25,0), (0,0): a web from z -34 to 6 and
                    // a top flange 30 wide and 6 thick.
                    case 2:
                        {
                            // ShapeType - Detail Five, QH-MB30.1-01-001
                            // Monorail
                            centerPositions = new Collection<Position>();

                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            // Same sweep as case 1: along +X by ClipDepth from x = -ClipDepth/2,
                            // centred on the bolt plane.
                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // With no foot, the bolt starts at the bottom of the web plus
                                // clampThickness. With clampThickness 10, z = -40 + 6 + 10 = -24,
                                // where the web bottom is at -34.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + beamClip.ClipThickness1 + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Same rule as case 1, the bolt start plus BoltLength minus
                                    // HeadThickness. With BoltLength 60 and HeadThickness 8, z =
                                    // -24 + 52 = 28.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + beamClip.ClipThickness1 + clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 again sits at the top face of the upper flange, z =
                                    // ClipThickness1.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness1);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Case 3 has a bottom foot like case 1, but it runs out on the opposite side
                    // of the web from the top flange.
                    case 3:
                        {
                            // ShapeType - Detail Five, QH-MB30.1-01-005
                            // Inverted Monorail
                            centerPositions = new Collection<Position>();

                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            // With ClipHeight1 40, ClipThickness1 6, ClipThickness2 4,
                            // ClipThickness 5, ClipWidth1 30 and ClipWidth2 20, the points are
                            // (0,0), (0,-34), (20,-34), (20,-30), (5,-30), (5,6), (-25,6),
                            // (-25,0), (0,0). The foot spans y 0 to 20, the flange y -25 to 5, and
                            // the foot is ClipWidth2 wide measured from y = 0.
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipWidth2, -(beamClip.ClipHeight1 - beamClip.ClipThickness1)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipWidth2, -(beamClip.ClipHeight1 - beamClip.ClipThickness1 - beamClip.ClipThickness2)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness1 - beamClip.ClipThickness2)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness1));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // Same formula as case 2, -ClipHeight1 + ClipThickness1 +
                                // clampThickness; ClipThickness2 plays no part in the bolt or nut
                                // heights here.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + beamClip.ClipThickness1 + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 follows the bolt: start plus BoltLength minus
                                    // HeadThickness, as in case 2.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + beamClip.ClipThickness1 + clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 at the top face of the upper flange, z =
                                    // ClipThickness1.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness1);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Cases 4 to 6 use ClipThickness for every wall and ignore ClipThickness1 and
                    // ClipThickness2. Case 4, with ClipHeight1 100, ClipThickness 6, ClipHeight2
                    // 40, ClipWidth2 50 and ClipWidth1 30, gives (0,0), (0,-88), (-38,-88),
                    // (-38,-54), (-44,-54), (-44,-94), (6,-94), (6,6), (-24,6), (-24,0). That is a
                    // bottom plate from z -94 to -88 with a lip turned up at y -44 to -38 whose
                    // top is ClipHeight2 above the plate's underside, plus a top flange 30 wide.
                    // The total height from -94 to 6 is ClipHeight1.
                    case 4:
                        {
                            // ShapeType - Detail Six
                            centerPositions = new Collection<Position>();

                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - 2 * beamClip.ClipThickness), -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - 2 * beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            // Same sweep as the other outline cases: along +X by ClipDepth from x
                            // = -ClipDepth/2.
                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // The bolt starts at the top of the upturned lip plus
                                // clampThickness. With the case 4 numbers above and clampThickness
                                // 10, z = -100 + 6 + 40 + 10 = -44, while the lip top is at -54.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + beamClip.ClipThickness + beamClip.ClipHeight2 + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 sits at the shank top: the bolt start plus BoltLength
                                    // minus HeadThickness. With the numbers above and BoltLength 60
                                    // and HeadThickness 8, the shank top and Nut1 are both at 8.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + beamClip.ClipThickness + beamClip.ClipHeight2 + clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 sits at z = ClipThickness, the top face of the top
                                    // flange (6 in the example). It takes its sizes from
                                    // beamClip.Nut.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Case 5 turns the lip down instead of up. With ClipHeight1 100, ClipThickness
                    // 6, ClipHeight2 40 and ClipWidth2 50 the points are (0,0), (0,-88),
                    // (-44,-88), (-44,-134), (-38,-134), (-38,-94), (6,-94), (6,6), (-24,6),
                    // (-24,0), (0,0). The lip at y -44 to -38 hangs ClipHeight2 below the plate's
                    // underside at -94.
                    case 5:
                        {
                            // ShapeType - Detail Six
                            centerPositions = new Collection<Position>();

                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));                            
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));                            
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - 2 * beamClip.ClipThickness), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - 2 * beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // Because the lip hangs below, the bolt starts on the bottom
                                // plate's top face plus clampThickness. With clampThickness 10, z
                                // = -100 + 12 + 10 = -78, while the plate top is at -88.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + 2 * beamClip.ClipThickness + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 follows the bolt: with BoltLength 60 and HeadThickness
                                    // 8, z = -78 + 60 - 8 = -26.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + 2 * beamClip.ClipThickness + clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 at the top face of the top flange, z = ClipThickness.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Case 6 adds an outward foot at the bottom of a hanging lip. With ClipHeight1
                    // 100, ClipThickness 6, ClipHeight2 40, ClipWidth2 50, ClipWidth3 20 and
                    // ClipWidth1 30 the points are (0,0), (0,-88), (-50,-88), (-50,-128),
                    // (-64,-128), (-64,-134), (-44,-134), (-44,-94), (6,-94), (6,6), (-24,6),
                    // (-24,0), (0,0).
                    case 6:
                        {
                            // ShapeType - Detail Six
                            centerPositions = new Collection<Position>();

                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2), -(beamClip.ClipHeight1 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - 2 * beamClip.ClipThickness)));
                            // The foot reaches y = -(ClipWidth2 + ClipWidth3 - ClipThickness), -64
                            // in the example, and is one ClipThickness deep, from z -134 to -128.
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 + beamClip.ClipWidth3 - beamClip.ClipThickness), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - 2 * beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 + beamClip.ClipWidth3 - beamClip.ClipThickness), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 + beamClip.ClipHeight2 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth2 - beamClip.ClipThickness), -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, -(beamClip.ClipHeight1 - beamClip.ClipThickness)));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, beamClip.ClipThickness, beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), beamClip.ClipThickness));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, -(beamClip.ClipWidth1 - beamClip.ClipThickness), 0));
                            centerPositions.Add(new Position(-beamClip.ClipDepth / 2, 0, 0));

                            Projection3d clip = new Projection3d(new LineString3d(centerPositions), new Vector(beamClip.ClipDepth, 0, 0), beamClip.ClipDepth, true);
                            clip.Transform(matrix);
                            outputs.Add(outputName + "Clip", clip);

                            if (objectColl != null)
                                objectColl.Add(outputName + "Clip");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // Same formula as case 5, the bottom plate's top face plus
                                // clampThickness: -78 with clampThickness 10.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -beamClip.ClipHeight1 + 2 * beamClip.ClipThickness + clampThickness);
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 is at the bolt start plus BoltLength minus
                                    // HeadThickness: -26 with BoltLength 60 and HeadThickness 8.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.Bolt.BoltLength - beamClip.ClipHeight1 + 2 * beamClip.ClipThickness + clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 at z = ClipThickness, the top face of the top flange.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Cases 7 and 8 build the clip from boxes rather than a swept outline, so they
                    // add TopBox and BotBox keys instead of Clip.
                    case 7:
                        {
                            //ShapeType - Detail Eight
                            // RAIL
                            HangerInputs = new SymbolGeometryHelper();
                            // The top plate's ActivePosition is (-ClipDepth/2, -ClipWidth1, 0),
                            // and its sizes are ClipDepth, ClipWidth1 and ClipThickness, matching
                            // the clip depth and top-flange width used by the outline cases.
                            HangerInputs.ActivePosition = new Position(-beamClip.ClipDepth / 2, -beamClip.ClipWidth1, 0);
                            HangerInputs.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            Projection3d boxTop = HangerInputs.CreateBox(null, beamClip.ClipDepth, beamClip.ClipWidth1, beamClip.ClipThickness, 9);
                            boxTop.Transform(matrix);
                            outputs.Add(outputName + "TopBox", boxTop);

                            if (objectColl != null)
                                objectColl.Add(outputName + "TopBox");

                            HangerInputs = new SymbolGeometryHelper();
                            // The bottom plate's ActivePosition is lowered by clampThickness plus
                            // ClipThickness. With clampThickness 10 and ClipThickness 6 it sits at
                            // z -16 against 0 for the top plate, one plate thickness more than the
                            // clamped thickness.
                            HangerInputs.ActivePosition = new Position(-beamClip.ClipDepth / 2, -beamClip.ClipWidth1, -clampThickness - beamClip.ClipThickness);
                            HangerInputs.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            Projection3d boxBottom = HangerInputs.CreateBox(null, beamClip.ClipDepth, beamClip.ClipWidth1, beamClip.ClipThickness, 9);
                            boxBottom.Transform(matrix);
                            outputs.Add(outputName + "BotBox", boxBottom);

                            if (objectColl != null)
                                objectColl.Add(outputName + "BotBox");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // The start is chosen so that a full BoltLength would be centred
                                // on z = -clampThickness/2, the middle of the clamped gap. With
                                // clampThickness 10 and BoltLength 60, z = -(5 + 30) = -35, and
                                // -35 + 60/2 = -5. The drawn cylinder is still BoltLength minus
                                // HeadThickness long, 52 in this example.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -(clampThickness / 2 + beamClip.Bolt.BoltLength / 2));
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Here Nut1 is fixed at z = ClipThickness (6 in the example).
                                    // Unlike cases 1 to 6 it does not move with BoltLength or
                                    // clampThickness.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // Nut2 goes below the bottom plate. With clampThickness 10,
                                    // ClipThickness 6 and HeadThickness 8, z = -10 - 6 - 8 = -24,
                                    // which is the bottom plate's ActivePosition of -16 minus the
                                    // bolt's HeadThickness rather than the thickness of
                                    // beamClip.Nut.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, -clampThickness - beamClip.ClipThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                    // Case 8 keeps only the top plate of case 7, so it writes TopBox but no
                    // BotBox; the bolt and Nut1 are placed the same way.
                    case 8:
                        {
                            //ShapeType - Detail Nine
                            // RAIL With Basebolt
                            HangerInputs = new SymbolGeometryHelper();
                            HangerInputs.ActivePosition = new Position(-beamClip.ClipDepth / 2, -beamClip.ClipWidth1, 0);
                            HangerInputs.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            Projection3d boxTop = HangerInputs.CreateBox(null, beamClip.ClipDepth, beamClip.ClipWidth1, beamClip.ClipThickness, 9);
                            boxTop.Transform(matrix);
                            outputs.Add(outputName + "TopBox", boxTop);

                            if (objectColl != null)
                                objectColl.Add(outputName + "TopBox");

                            // Hanger Rod
                            if (beamClip.Bolt.BoltLength > 0 && beamClip.Bolt.BoltDiameter > 0)
                            {
                                HangerInputs = new SymbolGeometryHelper();

                                // Same centring as case 7: with clampThickness 10 and BoltLength
                                // 60 the bolt starts at z -35.
                                HangerInputs.ActivePosition = new Position(0, -beamClip.BoltOffset, -(clampThickness / 2 + beamClip.Bolt.BoltLength / 2));
                                HangerInputs.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d bolt = HangerInputs.CreateCylinder(null, beamClip.Bolt.BoltDiameter / 2, beamClip.Bolt.BoltLength - beamClip.Bolt.HeadThickness);
                                bolt.Transform(matrix);
                                outputs.Add(outputName + "Bolt", bolt);

                                if (objectColl != null)
                                    objectColl.Add(outputName + "Bolt");

                                // Nut and Washer
                                if (beamClip.Bolt.HeadWidth > 0 && beamClip.Bolt.HeadThickness > 0)
                                {
                                    nutInputs.ShapeLength = beamClip.Bolt.HeadThickness;
                                    nutInputs.ShapeWidth1 = beamClip.Bolt.HeadWidth;
                                    nutInputs.ShapeType = beamClip.Bolt.HeadType;

                                    nutMatrix = new Matrix4X4();
                                    // Nut1 is fixed at z = ClipThickness, independent of bolt
                                    // length and clamp thickness.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, beamClip.ClipThickness);
                                    AddNut(nutInputs, nutMatrix, outputs, outputName + "Nut1");
                                    Projection3d nut1 = (Projection3d)outputs[outputName + "Nut1"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut1");

                                    nut1.Transform(matrix);

                                    nutMatrix = new Matrix4X4();
                                    // With no bottom plate, Nut2 sits clampThickness plus
                                    // HeadThickness below z 0: -10 - 8 = -18 in the example.
                                    nutMatrix.Origin = new Position(0, -beamClip.BoltOffset, -clampThickness - beamClip.Bolt.HeadThickness);
                                    AddNut(beamClip.Nut, nutMatrix, outputs, outputName + "Nut2");
                                    Projection3d nut2 = (Projection3d)outputs[outputName + "Nut2"];

                                    if (objectColl != null)
                                        objectColl.Add(outputName + "Nut2");

                                    nut2.Transform(matrix);
                                }
                            }
                        }

                        break;
                }

            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(285, "Error in AddBeamClip"));
                }
            }
        }        
    }
}
