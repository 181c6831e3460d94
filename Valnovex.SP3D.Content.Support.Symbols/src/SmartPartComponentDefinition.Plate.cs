namespace Valnovex.SP3D.Content.Support.Symbols
{
    using System;
    using System.Collections.ObjectModel;
    using System.Text;

    using global::Valnovex.SP3D.Common.Middle;
    using global::Valnovex.SP3D.Common.Middle.Services;
    using global::Valnovex.SP3D.Support.Middle;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Works in two passes over the same corner table: the first settles every corner and the
        /// curved end into edge points and a predicted segment count, because the straight edges
        /// between corners depend on all of them; the second emits lines and arcs into basePlate
        /// clockwise, starting at the top right corner and finishing with the top edge. matrix is
        /// applied only to the finished solid, and outputName is the key under which it is added to
        /// outputs.
        /// </summary>
        public void AddPlate(PlateInputs plate, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            // Any exception raised while building the geometry is caught below and turned into an
            // error message rather than passed to the caller.
            try
            {
                // alpha is the half angle, in radians, of the curved end's arc; it keeps its
                // starting 0 unless the curved end's Y offset lies inside its radius.
                double alpha = 0;
                // numCor is reused: first as the segment count of the corner being resolved, then
                // as the predicted total number of outline segments. iCount counts the segments
                // actually added to basePlate, so the two can be compared at the end.
                int numCor, iCount;
                // sb gathers every warning text; they are appended with no separator and published
                // together as one warning near the end.
                StringBuilder sb = new StringBuilder();
                // A non-positive width or length, or a thickness of exactly zero, stops the method
                // before any geometry is made; thickness is compared only with zero.
                if (plate.width1 <= 0 || plate.length1 <= 0 || plate.thickness1 == 0)
                {
                    sb.Append(SmartPartLocalizer.GetString(60, "Either Width, Length or Thickness wasn't valid. Can't create a plate graphic shape"));
                    // Returns here without adding anything to outputs.
                    return;
                }

                // Edge end points use a corner prefix (tl, tr, bl, br) plus Top, Side or Bot. Top
                // and Bot points lie on the top edge (y = length1) or bottom edge (y = 0) and only
                // their X is moved by a corner treatment; Side points lie on the left edge (x = 0)
                // or right edge (x = width1) and only their Y is moved. They start at the plain
                // rectangle corners and are overwritten once each corner is resolved.
                double tlTopX;
                double tlTopY = plate.length1;
                double trTopX;
                double trTopY = plate.length1;
                double tlSideX, tlSideY, trSideX, trSideY, blSideX, blSideY, brSideX, brSideY, blBotX;
                double blBotY = 0;
                double brBotX;
                double brBotY = 0;
                tlSideX = 0;
                blSideX = 0;
                trSideX = plate.width1;
                brSideX = plate.width1;
                tlTopX = 0;
                trTopX = plate.width1;
                blBotX = 0;
                brBotX = plate.width1;
                tlSideY = plate.length1;
                blSideY = 0;
                trSideY = plate.length1;
                brSideY = 0;
                // topCurveStartX and topCurveEndX are where the curved end meets the top edge, and
                // curvePts counts the straight top-edge pieces left on either side of it, from 0
                // to 2.
                double topCurveStartX = 0;
                double topCurveEndX = 0;
                int curvePts = 0;
                double x, y, cX, cY;
                // One PlateCorner per corner, indexed 0 top right, 1 bottom right, 2 bottom left,
                // 3 top left; this index order is also the drawing order. The elements are written
                // field by field without being constructed, so any field not set for a corner
                // (RoundedX, RoundedY, Alpha, Beta) keeps its default false or 0.
                PlateCorner[] cornerInfo = new PlateCorner[4];
                int ii;
                // basePlate receives the outline's lines and arcs one after another in the order
                // they follow each other around the plate, and the ComplexString3d below is built
                // from them in that order.
                Collection<ICurve> basePlate = new Collection<ICurve>();
                // Arcs are made about the origin in the XY plane, then turned and moved into place
                // with separate Matrix4X4 transforms; most arcs get a newly created helper first.
                SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                // transform is replaced by a fresh identity matrix before every step, so each step
                // applies one rotation or one translation on its own.
                Matrix4X4 transform = new Matrix4X4();

                //// Initialize parameters

                for (ii = 0; ii < 4; ii++)
                {
                    // Points is the corner's share of the predicted segment count: its own
                    // segments plus one for a straight edge, so a square corner contributes 1.
                    cornerInfo[ii].Points = 1;
                    // startX/startY is the plate corner and dirX/dirY points from it into the
                    // plate along each edge, so an offset d along an edge lands at start + dir * d
                    // for every corner alike. For the top right corner (width1, length1) with dir
                    // (-1, -1), an offset of 30 along the top edge gives x = width1 - 30.
                    switch (ii)
                    {
                        case 0:
                            cornerInfo[ii].name = "Top Right";
                            cornerInfo[ii].startX = plate.width1;
                            cornerInfo[ii].startY = plate.length1;
                            // direction to incread radius away on arc Which may be flipped if we make a rectangular notch
                            cornerInfo[ii].dirX = -1;
                            cornerInfo[ii].dirY = -1;
                            cornerInfo[ii].CornerType = plate.trCornerType;
                            cornerInfo[ii].CornerX = plate.trCornerX;
                            cornerInfo[ii].CornerY = plate.trCornerY;
                            cornerInfo[ii].CornerRad = plate.trCornerRad;
                            // pointX and pointY start at the corner itself, so a square or
                            // rejected corner leaves its edge points at the rectangle corner.
                            cornerInfo[ii].pointX = plate.width1; // next point pulled back for angle arc near corner
                            cornerInfo[ii].pointY = plate.length1;
                            break;
                        case 1:
                            cornerInfo[ii].name = "Bottom Right";
                            cornerInfo[ii].startX = plate.width1;
                            cornerInfo[ii].startY = 0;
                            cornerInfo[ii].dirX = -1;
                            cornerInfo[ii].dirY = 1; // Which may be flipped if we make a rectangular notch
                            cornerInfo[ii].CornerType = plate.brCornerType;
                            cornerInfo[ii].CornerX = plate.brCornerX;
                            cornerInfo[ii].CornerY = plate.brCornerY;
                            cornerInfo[ii].CornerRad = plate.brCornerRad;
                            cornerInfo[ii].pointX = plate.width1; // next point pulled back for angle arc near corner
                            cornerInfo[ii].pointY = 0;
                            break;
                        case 2:
                            cornerInfo[ii].name = "Bottom Left";
                            cornerInfo[ii].startX = 0;
                            cornerInfo[ii].startY = 0;
                            cornerInfo[ii].dirX = 1;
                            cornerInfo[ii].dirY = 1; // Which may be flipped if we make a rectangular notch
                            cornerInfo[ii].CornerType = plate.blCornerType;
                            cornerInfo[ii].CornerX = plate.blCornerX;
                            cornerInfo[ii].CornerY = plate.blCornerY;
                            cornerInfo[ii].CornerRad = plate.blCornerRad;
                            cornerInfo[ii].pointX = 0; // next point pulled back for angle arc near corner
                            cornerInfo[ii].pointY = 0;
                            break;
                        case 3:
                            cornerInfo[ii].name = "Top Left";
                            cornerInfo[ii].startX = 0;
                            cornerInfo[ii].startY = plate.length1;
                            cornerInfo[ii].dirX = 1;
                            cornerInfo[ii].dirY = -1; // Which may be flipped if we make a rectangular notch
                            cornerInfo[ii].CornerType = plate.tlCornerType;
                            cornerInfo[ii].CornerX = plate.tlCornerX;
                            cornerInfo[ii].CornerY = plate.tlCornerY;
                            cornerInfo[ii].CornerRad = plate.tlCornerRad;
                            cornerInfo[ii].pointX = 0; // next point pulled back for angle arc near corner
                            cornerInfo[ii].pointY = plate.length1;
                            break;
                    }
                    // Each case either validates the corner's sizes and sets pointX, pointY and
                    // Points, or resets the corner to type 0 with a warning so that it is drawn
                    // square.
                    switch (cornerInfo[ii].CornerType)
                    {
                        case 0: // Flat Corner
                            break;
                        case 1: // Rectangular corner cut
                            // A rectangular cut needs both sizes strictly inside the plate: 0 <
                            // CornerX < width1 and 0 < CornerY < length1.
                            if (cornerInfo[ii].CornerX <= 0 || cornerInfo[ii].CornerX >= plate.width1 || cornerInfo[ii].CornerY <= 0 || cornerInfo[ii].CornerY >= plate.length1)
                            {
                                // Rejecting a corner zeroes its sizes and sets type 0, so the
                                // drawing stage adds nothing for it; the same pattern recurs in
                                // the rejections below.
                                cornerInfo[ii].CornerX = 0;
                                cornerInfo[ii].CornerY = 0;
                                cornerInfo[ii].CornerRad = 0;
                                cornerInfo[ii].CornerType = 0;
                                sb.Append(SmartPartLocalizer.GetString(60, "Rectangular Notch sizes invalid - ignoring corner type -" + cornerInfo[ii].name));
                            }
                            else
                            {
                                // Example on the top right of a 200 x 100 plate with CornerX 30
                                // and CornerY 20: pointX = 200 - 30 = 170 and pointY = 100 - 20 =
                                // 80, and Points 3 covers the two cut lines plus an edge.
                                cornerInfo[ii].pointX = cornerInfo[ii].startX + cornerInfo[ii].dirX * cornerInfo[ii].CornerX;
                                cornerInfo[ii].pointY = cornerInfo[ii].startY + cornerInfo[ii].dirY * cornerInfo[ii].CornerY;
                                cornerInfo[ii].Points = 3;
                            }
                            break;
                        case 2: // Angled Notch
                        case 3: // Standard Coped End
                        case 4: // Coped End per Angle (BETA)
                        case 5: // Coped End per Angle (Alpha)
                            // For type 3 the inputs give what remains of the plate rather than the
                            // notch, so they are turned into notch sizes: with width1 200 and
                            // CornerX 150 the notch is 50 wide, and an input of width1 or more
                            // leaves a non-positive size that is rejected below.
                            if (cornerInfo[ii].CornerType == 3) // Standard Positive Dirs for R,S coped end
                            {
                                cornerInfo[ii].CornerX = plate.width1 - cornerInfo[ii].CornerX;
                                cornerInfo[ii].CornerY = plate.length1 - cornerInfo[ii].CornerY;
                            }
                            if (cornerInfo[ii].CornerType == 4)
                            {
                                // For type 4, CornerY holds an angle; a value above 0.000001 and
                                // at most 0.361 is first multiplied by 1000. Beta carries that
                                // angle only until it is overwritten below by the fillet angle or
                                // 0.
                                if (cornerInfo[ii].CornerY > .000001 && cornerInfo[ii].CornerY <= .361)
                                    cornerInfo[ii].CornerY = cornerInfo[ii].CornerY * 1000.0;
                                // The notch height is derived from its width: CornerY becomes
                                // CornerX times Math3d.TanDeg of the given angle.
                                cornerInfo[ii].Beta = cornerInfo[ii].CornerY;
                                cornerInfo[ii].CornerY = cornerInfo[ii].CornerX * Math3d.TanDeg(cornerInfo[ii].Beta);
                            }
                            if (cornerInfo[ii].CornerType == 5)
                            {
                                // Type 5 mirrors type 4 with the axes swapped: CornerX holds the
                                // angle, Alpha keeps it for now, and the notch width becomes
                                // CornerY times Math3d.TanDeg of it.
                                if (cornerInfo[ii].CornerX > .000001 && cornerInfo[ii].CornerX <= .361)
                                    cornerInfo[ii].CornerX = cornerInfo[ii].CornerX * 1000.0;
                                cornerInfo[ii].Alpha = cornerInfo[ii].CornerX;
                                cornerInfo[ii].CornerX = cornerInfo[ii].CornerY * Math3d.TanDeg(cornerInfo[ii].Alpha);
                            }

                            // Any notch that ends up with a zero or negative width or height falls
                            // back to a square corner.
                            if (cornerInfo[ii].CornerX <= 0 || cornerInfo[ii].CornerY <= 0)
                            {
                                cornerInfo[ii].CornerX = 0;
                                cornerInfo[ii].CornerY = 0;
                                cornerInfo[ii].CornerRad = 0;
                                cornerInfo[ii].CornerType = 0;
                                sb.Append(SmartPartLocalizer.GetString(61, "Angled Notch sizes invalid - ignoring corner type-" + cornerInfo[ii].name));
                            }
                            else
                            {
                                if (cornerInfo[ii].CornerRad > 0)
                                {
                                    // Alpha and Beta become the angles, in radians, between the
                                    // straight cut and the side edge and the top or bottom edge
                                    // respectively, so Alpha + Beta is 90°. The fillet where the
                                    // cut meets the top or bottom edge turns through Beta, and the
                                    // one at the side edge through Alpha.
                                    cornerInfo[ii].Alpha = Math.Atan(cornerInfo[ii].CornerX / cornerInfo[ii].CornerY);
                                    cornerInfo[ii].Beta = Math.Atan(cornerInfo[ii].CornerY / cornerInfo[ii].CornerX);
                                    numCor = 4;
                                    // Both ends start as filleted, giving four segments (arc, cut,
                                    // arc, edge), and lose a fillet below when the cut ends at the
                                    // far corner of an edge.
                                    cornerInfo[ii].RoundedX = true;
                                    cornerInfo[ii].RoundedY = true;
                                    // A notch as wide as the plate ends at the opposite corner of
                                    // the top or bottom edge rather than on it, so no fillet is
                                    // put at that end and one segment is dropped.
                                    if (Math.Abs(cornerInfo[ii].CornerX - plate.width1) < .000001)
                                    {
                                        numCor--;
                                        cornerInfo[ii].RoundedX = false;
                                    }
                                    // Likewise a notch as tall as the plate ends at the far corner
                                    // of the side edge and gets no fillet there.
                                    if (Math.Abs(cornerInfo[ii].CornerY - plate.length1) < .000001)
                                    {
                                        numCor--;
                                        cornerInfo[ii].RoundedY = false;
                                    }
                                    // With neither end filleted the corner is a single straight
                                    // cut, so the radius is dropped and Points stays 2.
                                    if (numCor == 2)
                                    {
                                        cornerInfo[ii].CornerRad = 0;
                                    }
                                }
                                else
                                {
                                    // Without a radius the notch is one straight cut plus an edge,
                                    // 2 segments, and RoundedX and RoundedY stay false.
                                    cornerInfo[ii].Alpha = 0;
                                    cornerInfo[ii].Beta = 0;
                                    numCor = 2;
                                }
                                if (cornerInfo[ii].RoundedX)
                                {
                                    // A fillet moves the cut's end further along the edge by its
                                    // tangent length CornerRad * tan(Beta / 2); if that passes
                                    // width1 the corner is rejected, and break leaves the corner
                                    // switch at once, skipping the point updates.
                                    if (cornerInfo[ii].CornerX + cornerInfo[ii].CornerRad * Math.Tan(cornerInfo[ii].Beta / 2) > plate.width1)
                                    {
                                        cornerInfo[ii].CornerX = 0;
                                        cornerInfo[ii].CornerY = 0;
                                        cornerInfo[ii].CornerRad = 0;
                                        cornerInfo[ii].CornerType = 0;
                                        sb.Append(SmartPartLocalizer.GetString(62, "Angled Notch X size with specified radius is larger than plate width - ignoring corner type " + cornerInfo[ii].name));
                                        break;
                                    }
                                }
                                // Same test along the side edge, using the side fillet's Alpha and
                                // length1 as the limit.
                                if (cornerInfo[ii].RoundedY)
                                {
                                    if (cornerInfo[ii].CornerY + cornerInfo[ii].CornerRad * Math.Tan(cornerInfo[ii].Alpha / 2) > plate.length1)
                                    {
                                        cornerInfo[ii].CornerX = 0;
                                        cornerInfo[ii].CornerY = 0;
                                        cornerInfo[ii].CornerRad = 0;
                                        cornerInfo[ii].CornerType = 0;
                                        sb.Append(SmartPartLocalizer.GetString(63, "Angled Notch Y size with specified radius is larger than plate width - ignoring corner type " + cornerInfo[ii].name));
                                        break;
                                    }
                                }
                                // Example on the top right of a 200 x 100 plate with CornerX =
                                // CornerY = 40 and CornerRad 10: Alpha = Beta = 45°, tan 22.5° ≈
                                // 0.414, so pointX = 200 - 44.14 = 155.86 and pointY = 100 - 44.14
                                // = 55.86, the tangent points where the fillets leave the straight
                                // edges.
                                if (cornerInfo[ii].RoundedX)
                                    cornerInfo[ii].pointX = cornerInfo[ii].startX + cornerInfo[ii].dirX * (cornerInfo[ii].CornerX + cornerInfo[ii].CornerRad * Math.Tan(cornerInfo[ii].Beta / 2));
                                else
                                    cornerInfo[ii].pointX = cornerInfo[ii].startX + cornerInfo[ii].dirX * cornerInfo[ii].CornerX;
                                if (cornerInfo[ii].RoundedY)
                                    cornerInfo[ii].pointY = cornerInfo[ii].startY + cornerInfo[ii].dirY * (cornerInfo[ii].CornerY + cornerInfo[ii].CornerRad * Math.Tan(cornerInfo[ii].Alpha / 2));
                                else
                                    cornerInfo[ii].pointY = cornerInfo[ii].startY + cornerInfo[ii].dirY * cornerInfo[ii].CornerY;
                                // Points is 4 with both ends filleted, 3 with one, and 2 for a
                                // plain cut.
                                cornerInfo[ii].Points = numCor;
                            }
                            break;
                        case 6: // Round Corner
                            // When the circle's centre lies outside the plate beyond both edges,
                            // it must be closer than CornerRad to the plate corner or no part of
                            // the circle reaches the plate.
                            if (cornerInfo[ii].CornerX < 0 && cornerInfo[ii].CornerY < 0)
                                if (Math.Sqrt(cornerInfo[ii].CornerX * cornerInfo[ii].CornerX + cornerInfo[ii].CornerY * cornerInfo[ii].CornerY) >= cornerInfo[ii].CornerRad)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerRad = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(64, "Round Notch is offset too far off plate, not visible - ignoring corner type " + cornerInfo[ii].name));
                                    break;
                                }
                            // A centre more than CornerRad beyond either edge also misses the
                            // plate; && binds tighter than ||, so each negative offset is tested
                            // on its own.
                            if (cornerInfo[ii].CornerX < 0 && Math.Abs(cornerInfo[ii].CornerX) >= cornerInfo[ii].CornerRad ||
                                cornerInfo[ii].CornerY < 0 && Math.Abs(cornerInfo[ii].CornerY) >= cornerInfo[ii].CornerRad)
                            {
                                cornerInfo[ii].CornerX = 0;
                                cornerInfo[ii].CornerY = 0;
                                cornerInfo[ii].CornerRad = 0;
                                cornerInfo[ii].CornerType = 0;
                                sb.Append(SmartPartLocalizer.GetString(65, "Round Notch X or Y is offset too far off plate, not visible - ignoring corner type " + cornerInfo[ii].name));
                            }
                            else if (cornerInfo[ii].CornerRad <= 0)
                            {
                                cornerInfo[ii].CornerX = 0;
                                cornerInfo[ii].CornerY = 0;
                                cornerInfo[ii].CornerRad = 0;
                                cornerInfo[ii].CornerType = 0;
                                sb.Append(SmartPartLocalizer.GetString(66, "Round Notch has invalid radius - ignoring corner type " + cornerInfo[ii].name));
                            }
                            else
                            {
                                // For a centre beyond an edge, the arc is clipped where the circle
                                // crosses that edge: Alpha = asin(|CornerY| / CornerRad) is the
                                // angle at the centre between the edge-parallel direction and the
                                // crossing on the top or bottom edge, and Beta does the same for
                                // CornerX and the side edge. A centre inside the plate uses 0.
                                if (cornerInfo[ii].CornerX < 0)
                                    cornerInfo[ii].Beta = Math.Asin(Math.Abs(cornerInfo[ii].CornerX) / cornerInfo[ii].CornerRad);
                                else
                                    cornerInfo[ii].Beta = 0;
                                if (cornerInfo[ii].CornerY < 0)
                                    cornerInfo[ii].Alpha = Math.Asin(Math.Abs(cornerInfo[ii].CornerY) / cornerInfo[ii].CornerRad);
                                else
                                    cornerInfo[ii].Alpha = 0;
                                // Along the top or bottom edge the circle reaches CornerX +
                                // CornerRad * cos(Alpha) from the corner; beyond width1 the notch
                                // would cross the whole plate and the corner is dropped.
                                if (cornerInfo[ii].CornerX + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha) > plate.width1)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(67, "Round Notch radius with specified offsets is larger than plate width - ignoring corner type " + cornerInfo[ii].name));
                                }
                                else if (cornerInfo[ii].CornerY + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta) > plate.length1)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(67, "Round Notch radius with specified offsets is larger than plate width - ignoring corner type " + cornerInfo[ii].name));
                                }
                                else
                                {
                                    // Points is the arc plus an edge, plus one straight wall for
                                    // each positive offset: a positive CornerY adds a wall running
                                    // from the top or bottom edge parallel to the side, and a
                                    // positive CornerX adds one running from the side edge.
                                    numCor = 2;
                                    if (cornerInfo[ii].CornerX > 0)
                                        numCor++;
                                    if (cornerInfo[ii].CornerY > 0)
                                        numCor++;
                                    // Example at the top right with width1 200, length1 100,
                                    // CornerRad 20, CornerX 0 and CornerY -10: Alpha = asin(0.5) =
                                    // 30°, so pointX = 200 - 20 * cos 30° ≈ 182.68, where the
                                    // circle crosses the top edge; Beta 0 gives pointY = 100 -
                                    // (-10 + 20) = 90, and Points is 2.
                                    cornerInfo[ii].pointX = cornerInfo[ii].startX + cornerInfo[ii].dirX * (cornerInfo[ii].CornerX + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha));
                                    cornerInfo[ii].pointY = cornerInfo[ii].startY + cornerInfo[ii].dirY * (cornerInfo[ii].CornerY + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta));
                                    cornerInfo[ii].Points = numCor;
                                }
                            }
                            break;
                        case 7: // Rounded Corner
                            // A rounded corner needs a positive radius; its offsets may then only
                            // be zero or negative.
                            if (cornerInfo[ii].CornerRad <= 0)
                            {
                                cornerInfo[ii].CornerX = 0;
                                cornerInfo[ii].CornerY = 0;
                                cornerInfo[ii].CornerRad = 0;
                                cornerInfo[ii].CornerType = 0;
                                sb.Append(SmartPartLocalizer.GetString(67, "Rounded Corner has invalid radius - ignoring corner type " + cornerInfo[ii].name));
                            }
                            else
                            {
                                // A positive offset is turned into its negative with a warning
                                // rather than rejected.
                                if (cornerInfo[ii].CornerX > 0)
                                {
                                    cornerInfo[ii].CornerX = -cornerInfo[ii].CornerX;
                                    sb.Append(SmartPartLocalizer.GetString(69, "Rounded Top Corner has positive X offset, not allowed - using negative of value"));
                                }
                                if (cornerInfo[ii].CornerY > 0)
                                {
                                    cornerInfo[ii].CornerY = -cornerInfo[ii].CornerY;
                                    sb.Append(SmartPartLocalizer.GetString(70, "Rounded Top Corner has positive Y offset, not allowed - using negative of value"));
                                }
                                // A negative offset moves the fillet's circle centre toward the
                                // edge, so the circle cuts that edge instead of touching it: Beta
                                // = acos((CornerRad + CornerY) / CornerRad) is the crossing angle
                                // on the top or bottom edge, measured from the edge's
                                // perpendicular through the centre, and Alpha does the same for
                                // CornerX and the side edge.
                                if (cornerInfo[ii].CornerY < 0)
                                    cornerInfo[ii].Beta = Math.Acos((cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY) / cornerInfo[ii].CornerRad);
                                else
                                    cornerInfo[ii].Beta = 0;
                                if (cornerInfo[ii].CornerX < 0)
                                    cornerInfo[ii].Alpha = Math.Acos((cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX) / cornerInfo[ii].CornerRad);
                                else
                                    cornerInfo[ii].Alpha = 0;
                                // pointX below is start + dir * (CornerRad + CornerX - CornerRad *
                                // sin(Beta)); this test rejects offsets that would make that
                                // distance, or its Y counterpart, negative, which would put the
                                // crossing beyond the corner.
                                if (cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta) > cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX ||
                                    cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha) > cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerRad = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(71, "Rounded Corner with offsets would be off the plate - ignoring " + cornerInfo[ii].name));
                                }
                                else if (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta) > plate.width1)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(71, "Round Corner with offsets larger than plate width - ignoring " + cornerInfo[ii].name));
                                }
                                else if (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha) > plate.length1)
                                {
                                    cornerInfo[ii].CornerX = 0;
                                    cornerInfo[ii].CornerY = 0;
                                    cornerInfo[ii].CornerType = 0;
                                    sb.Append(SmartPartLocalizer.GetString(72, "Round Corner with offsets larger than plate width - ignoring " + cornerInfo[ii].name));
                                }
                                else
                                {
                                    // Example at the top right with width1 200, length1 100,
                                    // CornerRad 10, CornerX 0 and CornerY -2: the centre sits at
                                    // (190, 92), Beta = acos(0.8) ≈ 36.87° with sin 0.6, so pointX
                                    // = 200 - (10 - 6) = 196; Alpha 0 gives pointY = 100 - 8 = 92,
                                    // where the circle touches the right edge.
                                    cornerInfo[ii].pointX = cornerInfo[ii].startX + cornerInfo[ii].dirX * (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta));
                                    cornerInfo[ii].pointY = cornerInfo[ii].startY + cornerInfo[ii].dirY * (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha));
                                    cornerInfo[ii].Points = 2;
                                }
                            }
                            break;
                    }
                    // Copies the corner's points into the edge end variables used by the drawing
                    // stage.
                    switch (ii)
                    {
                        case 0:
                            trTopX = cornerInfo[ii].pointX;
                            trSideY = cornerInfo[ii].pointY;
                            break;
                        case 1:
                            brBotX = cornerInfo[ii].pointX;
                            brSideY = cornerInfo[ii].pointY;
                            break;
                        case 2:
                            blBotX = cornerInfo[ii].pointX;
                            blSideY = cornerInfo[ii].pointY;
                            break;
                        case 3:
                            tlTopX = cornerInfo[ii].pointX;
                            tlSideY = cornerInfo[ii].pointY;
                            break;
                    }
                }
                // Curved end check and setup
                if (plate.curvedEndRad > 0)
                {
                    // The curved end is a circular arc centred curvedEndX right of the top edge's
                    // midpoint and curvedEndY above the top edge; it is kept only if the circle
                    // crosses the top edge, which needs |curvedEndY| < curvedEndRad.
                    if (Math.Abs(plate.curvedEndY) >= plate.curvedEndRad)
                    {
                        // The reset is written into plate so that the top edge is later drawn as a
                        // straight line.
                        plate.curvedEndRad = 0;
                        plate.curvedEndX = 0;
                        plate.curvedEndY = 0;
                        sb.Append(SmartPartLocalizer.GetString(73, "Curved End Y offset is greater than specified Curved End radius - ignoring Curved End."));
                    }
                    else
                    {
                        // cos(alpha) = curvedEndY / curvedEndRad, so a positive Y offset gives
                        // alpha under 90° and a negative one gives alpha over 90°, an arc wider
                        // than a half circle.
                        alpha = Math.Acos(plate.curvedEndY / plate.curvedEndRad);

                        // Example with width1 200, curvedEndX 0, curvedEndRad 50 and curvedEndY
                        // 30: alpha = acos(0.6) ≈ 53.13° with sin 0.8, so the arc meets the top
                        // edge at 100 - 40 = 60 and 100 + 40 = 140.
                        topCurveStartX = plate.width1 / 2 + plate.curvedEndX - plate.curvedEndRad * Math.Sin(alpha);
                        topCurveEndX = plate.width1 / 2 + plate.curvedEndX + plate.curvedEndRad * Math.Sin(alpha);
                        // The arc must fit between the top edge's end points left by the top
                        // corners; rounding both sides to 4 decimals lets an arc ending exactly on
                        // a corner point pass despite floating error.
                        if (Math.Round(topCurveStartX, 4) < Math.Round(tlTopX, 4) || Math.Round(topCurveEndX, 4) > Math.Round(trTopX, 4))
                        {
                            plate.curvedEndRad = 0;
                            plate.curvedEndX = 0;
                            plate.curvedEndY = 0;
                            topCurveEndX = 0;
                            topCurveStartX = 0;
                            sb.Append(SmartPartLocalizer.GetString(74, "Curved End doesn't fit on remaining top edge - ignoring Curved End."));
                        }
                        else
                        {
                            // A top-edge piece is counted only on a side where some length remains
                            // between the arc and the corner point.
                            if (topCurveStartX > tlTopX && Math.Abs(topCurveStartX - tlTopX) > .000001)
                                curvePts++;
                            if (topCurveEndX < trTopX && Math.Abs(topCurveEndX - trTopX) > .000001)
                                curvePts++;
                        }
                    }
                }
                // The predicted total is each corner's Points plus the curved end's side pieces,
                // less one for each straight edge whose two ends coincide and which is therefore
                // not drawn below.
                numCor = cornerInfo[0].Points + cornerInfo[1].Points + cornerInfo[2].Points + cornerInfo[3].Points + curvePts;
                // The same 0.000001 tolerance decides below whether each straight edge is drawn,
                // which keeps the prediction and the drawing in step.
                if (Math.Abs(tlTopX - trTopX) < .000001)
                    numCor--;
                if (Math.Abs(trSideY - brSideY) < .000001)
                    numCor--;
                if (Math.Abs(blBotX - brBotX) < .000001)
                    numCor--;
                if (Math.Abs(tlSideY - blSideY) < .000001)
                    numCor--;
                // iCount starts at 1 and is lowered by one before the comparison at the end, so it
                // then equals the number of segments added.
                iCount = 1;
                ii = 0;
                Line3d botLine;
                Arc3d arc, arc2;
                // Top right corner, running from the top edge point (trTopX, trTopY) to the right
                // edge point (trSideX, trSideY); a square corner adds nothing because both points
                // are the plate corner and the edges meet there.
                switch (cornerInfo[ii].CornerType)
                {
                    case 0: // Flat Corner
                        break;
                    case 1: // Rectangular corner cut (Square cut)
                        // Rectangular cut: down from the top edge to the cut depth, then across to
                        // the right edge.
                        botLine = new Line3d(new Position(trTopX, trTopY, 0), new Position(trTopX, trSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        botLine = new Line3d(new Position(trTopX, trSideY, 0), new Position(trSideX, trSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        break;
                    case 2: // Angled Notch
                    case 3: // Standard (rectangular positive) Coped Edge 
                    case 4: // Coped Edge per Angle (Beta)
                    case 5: // Coped Edge per Angle (Alpha)
                        // With a radius the notch is drawn as top fillet, straight cut, side
                        // fillet, leaving out the fillet of an end that was not rounded.
                        if (cornerInfo[ii].CornerRad > 0)
                        {
                            if (cornerInfo[ii].RoundedX)
                            {
                                // The top fillet's circle is centred CornerRad below the top edge
                                // at trTopX, so it touches the top edge where the edge ends; its
                                // sweep of 90° - Alpha (equal to Beta) is turned by Alpha so it
                                // runs from Alpha to 90° about that centre.
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Rotate(Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0, new Vector(0, 0, 1));
                                arc.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(trTopX, trTopY - cornerInfo[ii].CornerRad, 0));
                                arc.Transform(transform);
                                basePlate.Add(arc);
                                iCount++;
                                // First get start points for line between curves
                                x = trTopX + cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta);
                                y = trTopY - cornerInfo[ii].CornerRad + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta);
                            }
                            else
                            {
                                x = trTopX;
                                y = trTopY;
                            }
                            // (cX, cY) is where the cut meets the side fillet, whose circle is
                            // centred CornerRad left of the right edge at trSideY.
                            if (cornerInfo[ii].RoundedY)
                            {
                                // Get the end points for the line
                                cX = trSideX - cornerInfo[ii].CornerRad + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha);
                                cY = trSideY + cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha);
                            }
                            else
                            {
                                cX = trSideX;
                                cY = trSideY;
                            }
                            // The straight cut between the two fillets, or between the edge points
                            // where a fillet is missing.
                            botLine = new Line3d(new Position(x, y, 0), new Position(cX, cY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                            // Close Off End
                            if (cornerInfo[ii].RoundedY)
                            {
                                // The side fillet sweeps Alpha from angle 0, where it touches the
                                // right edge at trSideY, to the cut's end point (cX, cY).
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(trSideX - cornerInfo[ii].CornerRad, trSideY, 0));
                                arc.Transform(transform);
                                basePlate.Add(arc);
                                iCount++;
                            }
                        }
                        else
                        {
                            // Plain angled notch: one straight line from the top edge point to the
                            // right edge point.
                            botLine = new Line3d(new Position(trTopX, trTopY, 0), new Position(trSideX, trSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 6: // Round Corner
                        // Round notch: an optional wall down from the top edge by CornerY, the
                        // arc, then an optional wall out to the right edge; each wall is drawn
                        // only for a positive offset, matching the count in Points.
                        if (cornerInfo[ii].CornerY > 0)
                        {
                            botLine = new Line3d(new Position(trTopX, trTopY, 0), new Position(trTopX, trTopY - cornerInfo[ii].CornerY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // The arc is centred at (width1 - CornerX, length1 - CornerY) and spans
                        // 90° - Alpha - Beta starting from 180° + Alpha, from the top-edge
                        // crossing to the right-edge crossing. In the earlier example (Alpha 30°,
                        // Beta 0) it spans 60°, from 210° to 270°.
                        arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((180.0 + Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc2.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(plate.width1 - cornerInfo[ii].CornerX, plate.length1 - cornerInfo[ii].CornerY, 0));
                        arc2.Transform(transform);
                        basePlate.Add(arc2);
                        iCount++;
                        if (cornerInfo[ii].CornerX > 0)
                        {
                            // Wall from below the arc back out to the right edge, for a centre
                            // moved in from that edge.
                            botLine = new Line3d(new Position(trSideX - cornerInfo[ii].CornerX, trSideY, 0), new Position(trSideX, trSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 7: // Rounded Corner
                        // Rounded corner: one arc centred at (width1 - (CornerRad + CornerX),
                        // length1 - (CornerRad + CornerY)) spanning 90° - Alpha - Beta from angle
                        // Alpha; with both offsets 0 it is a plain quarter-circle fillet between
                        // (width1, length1 - CornerRad) and (width1 - CornerRad, length1).
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate(Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc2.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(plate.width1 - (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX), plate.length1 - (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY), 0));
                        arc2.Transform(transform);
                        basePlate.Add(arc2);
                        iCount++;
                        break;
                }
                // Right edge, from the top right corner's side point down to the bottom right one,
                // left out when the two coincide.
                if (Math.Abs(trSideY - brSideY) >= .000001)
                {
                    botLine = new Line3d(new Position(trSideX, trSideY, 0), new Position(brSideX, brSideY, 0));
                    basePlate.Add(botLine);
                    iCount++;
                }
                ii = 1;
                // Bottom right corner, from the right edge point (brSideX, brSideY) to the bottom
                // edge point (brBotX, brBotY); it mirrors the top right corner top to bottom, so
                // here the side fillet comes first and the bottom fillet last.
                switch (cornerInfo[ii].CornerType)
                {
                    case 0: // Flat Corner
                        break;
                    case 1: // Rectangular corner cut
                        // Rectangular cut: in from the right edge to the cut width, then down to
                        // the bottom edge.
                        botLine = new Line3d(new Position(brSideX, brSideY, 0), new Position(brBotX, brSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        botLine = new Line3d(new Position(brBotX, brSideY, 0), new Position(brBotX, brBotY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        break;
                    case 2: // Angled Notch
                    case 3: // Standard (rectangular positive) Coped Edge 
                    case 4: // Coped Edge per Angle (Beta)
                    case 5: // Coped Edge per Angle (Alpha)
                        if (cornerInfo[ii].CornerRad > 0)
                        {
                            // The side fillet is drawn first because the outline reaches this
                            // corner coming down the right edge.
                            if (cornerInfo[ii].RoundedY)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                // The side fillet's circle is centred CornerRad left of the right
                                // edge at brSideY, and the arc spans 360° - Alpha to 360°,
                                // touching the right edge at brSideY.
                                arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Rotate((360 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                                arc2.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(brSideX - cornerInfo[ii].CornerRad, brSideY, 0));
                                arc2.Transform(transform);
                                basePlate.Add(arc2);
                                iCount++;
                                // (x, y) is the side fillet's lower end, where the straight cut
                                // begins.
                                x = brSideX - cornerInfo[ii].CornerRad + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha);
                                y = brSideY - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha);
                            }
                            else
                            {
                                x = brSideX;
                                y = brSideY;
                            }
                            // (cX, cY) is where the cut meets the bottom fillet, whose circle is
                            // centred CornerRad above the bottom edge at brBotX.
                            if (cornerInfo[ii].RoundedX)
                            {
                                cX = brBotX + cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta);
                                cY = brBotY + cornerInfo[ii].CornerRad - cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta);
                            }
                            else
                            {
                                cX = brBotX;
                                cY = brBotY;
                            }

                            // The straight cut between the two fillets, or between the edge points
                            // where a fillet is missing.
                            botLine = new Line3d(new Position(x, y, 0), new Position(cX, cY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                            // Create Round Off for end
                            if (cornerInfo[ii].RoundedX)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                // The bottom fillet spans 90° - Alpha (equal to Beta) starting
                                // straight down at 270°, touching the bottom edge at brBotX.
                                arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Rotate(270 * Math.PI / 180.0, new Vector(0, 0, 1));
                                arc2.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(brBotX, brBotY + cornerInfo[ii].CornerRad, 0));
                                arc2.Transform(transform);
                                basePlate.Add(arc2);
                                iCount++;
                            }
                        }
                        else
                        {
                            // Plain angled notch: one straight line from the right edge point to
                            // the bottom edge point.
                            botLine = new Line3d(new Position(brSideX, brSideY, 0), new Position(brBotX, brBotY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 6: // Round Corner
                        // Round notch: an optional wall in from the right edge for a positive
                        // CornerX, the arc, and an optional wall down to the bottom edge for a
                        // positive CornerY.
                        if (cornerInfo[ii].CornerX > 0)
                        {
                            botLine = new Line3d(new Position(brSideX, brSideY, 0), new Position(brSideX - cornerInfo[ii].CornerX, brSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // The arc is centred at (width1 - CornerX, CornerY) and spans from 90° +
                        // Beta to 180° - Alpha.
                        arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((90.0 + Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(plate.width1 - cornerInfo[ii].CornerX, cornerInfo[ii].CornerY, 0));
                        arc.Transform(transform);
                        basePlate.Add(arc);
                        iCount++;
                        if (cornerInfo[ii].CornerY > 0)
                        {
                            // Wall from the arc's lower end down to the bottom edge point.
                            botLine = new Line3d(new Position(brBotX, brBotY + cornerInfo[ii].CornerY, 0), new Position(brBotX, brBotY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 7: // Rounded Corner
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // Rounded corner: one arc centred at (width1 - (CornerRad + CornerX),
                        // CornerRad + CornerY), turned to start at 270° + Beta.
                        arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((270.0 + Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(plate.width1 - (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX), cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY, 0));
                        arc.Transform(transform);
                        basePlate.Add(arc);
                        iCount++;
                        break;
                }
                // Bottom edge, from the bottom right corner's point to the bottom left one, left
                // out when the two coincide.
                if (Math.Abs(brBotX - blBotX) >= .000001)
                {
                    botLine = new Line3d(new Position(brBotX, brBotY, 0), new Position(blBotX, blBotY, 0));
                    basePlate.Add(botLine);
                    iCount++;
                }
                ii = 2;
                // Bottom left corner, from the bottom edge point (blBotX, blBotY) to the left edge
                // point (blSideX, blSideY); its arcs are those of the top right corner turned by
                // 180°.
                switch (cornerInfo[ii].CornerType)
                {
                    case 0: // Flat Corner
                        break;
                    case 1: // Rectangular corner cut
                        // Rectangular cut: up from the bottom edge to the cut depth, then across
                        // to the left edge.
                        botLine = new Line3d(new Position(blBotX, blBotY, 0), new Position(blBotX, blSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        botLine = new Line3d(new Position(blBotX, blSideY, 0), new Position(blSideX, blSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        break;
                    case 2: // Angled Notch
                    case 3: // Standard (rectangular positive) Coped Edge 
                    case 4: // Coped Edge per Angle (Beta)
                    case 5: // Coped Edge per Angle (Alpha)
                        if (cornerInfo[ii].CornerRad > 0)
                        {
                            if (cornerInfo[ii].RoundedX)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                // The bottom fillet's circle is centred CornerRad above the bottom
                                // edge at blBotX, and the arc spans from 180° + Alpha to 270°,
                                // touching the bottom edge there.
                                arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Rotate((180.0 + Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                                arc.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(blBotX, blBotY + cornerInfo[ii].CornerRad, 0));
                                arc.Transform(transform);
                                basePlate.Add(arc);
                                iCount++;
                                // (x, y) is the bottom fillet's point at 180° + Alpha, where the
                                // cut toward the left edge begins.
                                x = blBotX - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta);
                                y = blBotY + cornerInfo[ii].CornerRad - cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta);
                            }
                            else
                            {
                                x = blBotX;
                                y = blBotY;
                            }
                            // (cX, cY) is where the cut meets the side fillet, whose circle is
                            // centred CornerRad right of the left edge at blSideY.
                            if (cornerInfo[ii].RoundedY)
                            {
                                cX = blSideX + cornerInfo[ii].CornerRad - cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha);
                                cY = blSideY - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha);
                            }
                            else
                            {
                                cX = blSideX;
                                cY = blSideY;
                            }

                            botLine = new Line3d(new Position(x, y, 0), new Position(cX, cY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                            // Create Round Off for end
                            if (cornerInfo[ii].RoundedY)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                // Turned by π, the side fillet spans 180° to 180° + Alpha,
                                // touching the left edge at blSideY.
                                transform.Rotate(Math.PI, new Vector(0, 0, 1));
                                arc.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(blSideX + cornerInfo[ii].CornerRad, blSideY, 0));
                                arc.Transform(transform);
                                basePlate.Add(arc);
                                iCount++;
                            }
                        }
                        else
                        {
                            // Plain angled notch: one straight line from the bottom edge point to
                            // the left edge point.
                            botLine = new Line3d(new Position(blBotX, blBotY, 0), new Position(blSideX, blSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 6: // Round Corner
                        // Round notch: an optional wall up from the bottom edge for a positive
                        // CornerY, the arc, and an optional wall out to the left edge for a
                        // positive CornerX.
                        if (cornerInfo[ii].CornerY > 0)
                        {
                            botLine = new Line3d(new Position(blBotX, blBotY, 0), new Position(blBotX, blBotY + cornerInfo[ii].CornerY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // The arc is centred at (CornerX, CornerY) and spans from Alpha to 90° -
                        // Beta.
                        arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc2.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(cornerInfo[ii].CornerX, cornerInfo[ii].CornerY, 0));
                        arc2.Transform(transform);
                        basePlate.Add(arc2);
                        iCount++;
                        if (cornerInfo[ii].CornerX > 0)
                        {
                            // Wall from the arc's upper end back out to the left edge point.
                            botLine = new Line3d(new Position(blSideX + cornerInfo[ii].CornerX, blSideY, 0), new Position(blSideX, blSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 7: // Rounded Corner
                        // Rounded corner: one arc centred at (CornerRad + CornerX, CornerRad +
                        // CornerY), turned to start at 180° + Alpha.
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((180.0 + Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc2.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX, cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY, 0));
                        arc2.Transform(transform);
                        basePlate.Add(arc2);
                        iCount++;
                        break;
                }
                // Left edge, from the bottom left corner's side point up to the top left one, left
                // out when the two coincide.
                if (Math.Abs(blSideY - tlSideY) >= .000001)
                {
                    botLine = new Line3d(new Position(blSideX, blSideY, 0), new Position(tlSideX, tlSideY, 0));
                    basePlate.Add(botLine);
                    iCount++;
                }
                ii = 3;
                // Top left corner, from the left edge point (tlSideX, tlSideY) to the top edge
                // point (tlTopX, tlTopY); the top edge drawn afterward closes the outline back to
                // the top right corner.
                switch (cornerInfo[ii].CornerType)
                {
                    case 0: // Flat Corner
                        break;
                    case 1: // Rectangular corner cut
                        // Rectangular cut: in from the left edge to the cut width, then up to the
                        // top edge.
                        botLine = new Line3d(new Position(tlSideX, tlSideY, 0), new Position(tlTopX, tlSideY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        botLine = new Line3d(new Position(tlTopX, tlSideY, 0), new Position(tlTopX, tlTopY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                        break;
                    case 2: // Angled Notch
                    case 3: // Standard (rectangular positive) Coped Edge 
                    case 4: // Coped Edge per Angle (Beta)
                    case 5: // Coped Edge per Angle (Alpha)
                        if (cornerInfo[ii].CornerRad > 0)
                        {
                            if (cornerInfo[ii].RoundedY)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                // The side fillet's circle is centred CornerRad right of the left
                                // edge at tlSideY, and the arc spans 180° - Alpha to 180°.
                                arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, Math3d.Deg(cornerInfo[ii].Alpha) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Rotate((180.0 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                                arc2.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(tlSideX + cornerInfo[ii].CornerRad, tlSideY, 0));
                                arc2.Transform(transform);
                                basePlate.Add(arc2);
                                iCount++;
                                x = tlSideX + cornerInfo[ii].CornerRad - cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Alpha);
                                y = tlSideY + cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Alpha);
                            }
                            else
                            {
                                x = tlSideX;
                                y = tlSideY;
                            }
                            // (cX, cY) is where the cut meets the top fillet, whose circle is
                            // centred CornerRad below the top edge at tlTopX.
                            if (cornerInfo[ii].RoundedX)
                            {
                                cX = tlTopX - cornerInfo[ii].CornerRad * Math.Sin(cornerInfo[ii].Beta);
                                cY = tlTopY - cornerInfo[ii].CornerRad + cornerInfo[ii].CornerRad * Math.Cos(cornerInfo[ii].Beta);
                            }
                            else
                            {
                                cX = tlTopX;
                                cY = tlTopY;
                            }
                            botLine = new Line3d(new Position(x, y, 0), new Position(cX, cY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                            // Create Round Off for end
                            if (cornerInfo[ii].RoundedX)
                            {
                                geomHelper = new SymbolGeometryHelper();
                                geomHelper.ActivePosition = new Position(0, 0, 0);
                                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                arc2 = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha)) * Math.PI / 180.0);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                // Turned by π/2, the top fillet spans 90° to 90° + Beta, touching
                                // the top edge at tlTopX.
                                transform.Rotate(Math.PI / 2.0, new Vector(0, 0, 1));
                                arc2.Transform(transform);
                                transform = new Matrix4X4();
                                transform.SetIdentity();
                                transform.Translate(new Vector(tlTopX, tlTopY - cornerInfo[ii].CornerRad, 0));
                                arc2.Transform(transform);
                                basePlate.Add(arc2);
                                iCount++;
                            }
                        }
                        else
                        {
                            // Plain angled notch: one straight line from the left edge point to
                            // the top edge point.
                            botLine = new Line3d(new Position(tlSideX, tlSideY, 0), new Position(tlTopX, tlTopY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 6: // Round Corner
                        // Round notch: an optional wall in from the left edge for a positive
                        // CornerX, the arc, and an optional wall up to the top edge for a positive
                        // CornerY.
                        if (cornerInfo[ii].CornerX > 0)
                        {
                            botLine = new Line3d(new Position(tlSideX, tlSideY, 0), new Position(tlSideX + cornerInfo[ii].CornerX, tlSideY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // The arc is centred at (CornerX, length1 - CornerY) and spans from 270° +
                        // Beta to 360° - Alpha.
                        arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((Math3d.Deg(cornerInfo[ii].Beta) + 270.0) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(cornerInfo[ii].CornerX, plate.length1 - cornerInfo[ii].CornerY, 0));
                        arc.Transform(transform);
                        basePlate.Add(arc);
                        iCount++;
                        if (cornerInfo[ii].CornerY > 0)
                        {
                            // Wall from the arc's upper end up to the top edge point.
                            botLine = new Line3d(new Position(tlTopX, tlTopY - cornerInfo[ii].CornerY, 0), new Position(tlTopX, tlTopY, 0));
                            basePlate.Add(botLine);
                            iCount++;
                        }
                        break;
                    case 7: // Rounded Corner
                        // Rounded corner: one arc centred at (CornerRad + CornerX, length1 -
                        // (CornerRad + CornerY)), turned to start at 90° + Beta.
                        geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        arc = geomHelper.CreateArc(null, cornerInfo[ii].CornerRad, (90.0 - Math3d.Deg(cornerInfo[ii].Alpha) - Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Rotate((90.0 + Math3d.Deg(cornerInfo[ii].Beta)) * Math.PI / 180.0, new Vector(0, 0, 1));
                        arc.Transform(transform);
                        transform = new Matrix4X4();
                        transform.SetIdentity();
                        transform.Translate(new Vector(cornerInfo[ii].CornerRad + cornerInfo[ii].CornerX, plate.length1 - (cornerInfo[ii].CornerRad + cornerInfo[ii].CornerY), 0));
                        arc.Transform(transform);
                        basePlate.Add(arc);
                        iCount++;
                        break;
                }
                // Top edge: with a curved end it is a line to the arc, the arc, and a line on to
                // the top right corner's point, each line left out when it would have no length;
                // otherwise it is one line from the top left point to the top right point.
                if (plate.curvedEndRad > 0)
                {
                    if (Math.Abs(topCurveStartX - tlTopX) >= .000001)
                    {
                        // Line from the top left corner's point to where the arc starts.
                        botLine = new Line3d(new Position(tlTopX, tlTopY, 0), new Position(topCurveStartX, tlTopY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                    }
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(0, 0, 0);
                    // isconcave sets the helper's second axis: 2 gives -Y and 1 gives +Y; any
                    // other value leaves the new helper's orientation as it was created.
                    if (plate.isconcave == 2) // concave
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, -1, 0));
                    else if (plate.isconcave == 1) // convex
                        geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    // The arc spans 2 * alpha, is turned to start at 270° - alpha and is centred
                    // at (width1 / 2 + curvedEndX, length1 + curvedEndY), so in the +Y orientation
                    // it is symmetric about the downward direction from its centre and its ends
                    // land at topCurveStartX and topCurveEndX on the top edge. In the earlier
                    // example it spans about 106.26° and dips 50 - 30 = 20 below the top edge.
                    arc = geomHelper.CreateArc(null, plate.curvedEndRad, 2.0 * Math3d.Deg(alpha) * Math.PI / 180.0);
                    transform = new Matrix4X4();
                    transform.SetIdentity();
                    transform.Rotate((270.0 - Math3d.Deg(alpha)) * Math.PI / 180.0, new Vector(0, 0, 1));
                    arc.Transform(transform);
                    transform = new Matrix4X4();
                    transform.SetIdentity();
                    transform.Translate(new Vector(plate.width1 / 2 + plate.curvedEndX, plate.length1 + plate.curvedEndY, 0));
                    arc.Transform(transform);
                    basePlate.Add(arc);
                    iCount++;
                    if (Math.Abs(topCurveEndX - trTopX) >= .000001)
                    {
                        // Line from where the arc ends to the top right corner's point.
                        botLine = new Line3d(new Position(topCurveEndX, trTopY, 0), new Position(trTopX, trTopY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                    }
                }
                else
                {
                    // Without a curved end the top edge is a single line, left out when the two
                    // top corners leave it no length.
                    if (Math.Abs(tlTopX - trTopX) >= .000001)
                    {
                        botLine = new Line3d(new Position(tlTopX, tlTopY, 0), new Position(trTopX, trTopY, 0));
                        basePlate.Add(botLine);
                        iCount++;
                    }
                }
                // Removes the starting 1 so iCount equals the number of segments in basePlate.
                iCount--;
                // A mismatch between drawn and predicted segment counts only adds a warning; any
                // change to what a corner draws needs the matching change to its Points or to the
                // edge checks.
                if (iCount != numCor)
                    sb.Append("iCount of " + iCount + " doesn't match nPts of " + numCor);
                if (sb.Length > 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, sb.ToString());

                //* Create a projection with a material
                ComplexString3d basePlatePath = new ComplexString3d(basePlate);
                // The outline is swept along +Z by thickness1 in the plate's own frame, with the
                // bottom left corner at the origin.
                Projection3d plateMatProjection = new Projection3d(basePlatePath, new Vector(0, 0, 1), plate.thickness1, true);
                // matrix places the finished solid; all outline coordinates above are local to the
                // plate.
                plateMatProjection.Transform(matrix);
                // Adding the solid is the last step, so an exception anywhere before it leaves
                // outputs unchanged.
                outputs.Add(outputName, plateMatProjection);
            }
            catch
            {
                // An exception is swallowed here, and the error message is set only when no
                // message exists yet, so an earlier message such as the warnings above is kept.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(75, "Error in AddPlate"));
                    return;
                }
            }
        }
    }
}
