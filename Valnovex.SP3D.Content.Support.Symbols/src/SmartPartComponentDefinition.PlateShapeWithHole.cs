/*
 * Builds the solid graphic of a rectangular plate, with width along X and length along Y. Its
 * outline may be cut at each corner, bitten on the top edge by an arc, and pierced by one round
 * hole. A first pass checks each corner's inputs, drops unusable ones with a warning, and records
 * where each corner meets its two edges. A second pass walks the outline clockwise from the top
 * right corner, joining those points with lines and arcs into one closed string, and checks the
 * curve count against the first pass's prediction. The string is then either projected by the
 * thickness or, when there is a hole, made into two holed planes joined by ruled faces.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using System.Collections.ObjectModel;



namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        // method to add plate shape with possible hole, the outline may have corner notches and a curved end


        public void AddPlateShapeWithHole(SmartPartComponentDefinition.PlateInputs plate, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            // Everything below runs inside this try. Any exception, including one from the
            // geometry helpers, is caught at the end of the method and only becomes an error to-do
            // message if no other message was already set.
            try
            {
                // nPts1 counts the curves actually added to the outline. nPts2 is first reused as
                // a per-corner point count and is finally set to the number of curves the first
                // pass predicts, so the two can be compared.
                System.Int32 nPts1, nPts2;
                // Only used as a flag in the round-on-cut check: any non-empty text means the
                // notch is dropped, and the text itself is never shown.
                System.String StrIgnored;
                // Holds the half angle, in radians, of the curved-end arc rather than the constant
                // π. It stays 0 when there is no curved end, and the arc drawn later sweeps twice
                // this value.
                System.Double PI = 0;

                // Collects every warning from the corner and curved-end checks. The pieces are
                // appended with no separator and are reported together as one warning after the
                // outline is built.
                System.Text.StringBuilder todoMsg = new System.Text.StringBuilder();

                // start of plate graphics code
                if (plate.width1 <= 0 || plate.length1 <= 0 || plate.thickness1 == 0)
                {
                    // Width and length must be strictly positive, but thickness is only compared
                    // with zero, so a negative thickness passes this check.
                    todoMsg.Append(SmartPartLocalizer.GetString(60,
                        "Either Width, Length or Thickness wasn't valid. Can't create a plate graphic shape"));
                    // Returns before any curve or output is created.
                    return;
                }

                // (X,Y) approach, with X being the width direction (dimension a), and Y being the length direction (dimension L).
                // Origin is assumed to be at the Bottom Left corner with a view from above.


                // points where each corner meets its top/bottom edge and its side edge
                System.Double TRTopX, TRTopY, TRSideX, TRSideY, BRSideX, BRSideY, BRBotX, BRBotY;
                // Each corner owns two points: one on the top or bottom edge and one on the side
                // edge. They all start at the plate corner, so an unchanged corner has both points
                // equal. The first pass later overwrites only the X of the top and bottom points
                // and the Y of the side points, while the other coordinate stays on its edge.
                System.Double BLBotX, BLBotY, BLSideX, BLSideY, TLSideX, TLSideY, TLTopX, TLTopY;
                TRTopX = plate.width1;
                TRTopY = plate.length1;
                TRSideX = plate.width1;
                TRSideY = plate.length1;
                BRSideX = plate.width1;
                BRSideY = 0;
                BRBotX = plate.width1;
                BRBotY = 0;
                BLBotX = 0;
                BLBotY = 0;
                BLSideX = 0;
                BLSideY = 0;
                TLSideX = 0;
                TLSideY = plate.length1;
                TLTopX = 0;
                TLTopY = plate.length1;

                // X3 and X4 are the left and right ends of the curved end on the top edge, and u1
                // and u2 are their rounded copies for the fit test. ax, ay to bx, by are the ends
                // of an angled cut line, and nptw is the number of extra top-edge lines the curved
                // end needs.
                System.Double X3 = 0, X4 = 0, u1, u2;
                System.Double ax, ay, bx, by;
                System.Int32 nptw = 0;
                System.Int32 i;


                //cb[4] is for our corners, being TR, BR, BL, TL
                PlateCorner[] cb = new PlateCorner[4];

                // Holds the outline in drawing order. The closed string is built from this
                // collection after the second pass, so each curve is added where the previous one
                // ended and the order of the blocks below matters.
                Collection<ICurve> Curves = new Collection<ICurve>();
                // Every arc below is made the same way: the helper is pointed at the origin with
                // an XY orientation, the arc is built about the origin, and then it is rotated
                // about Z and translated so its centre sits at the required point.
                SymbolGeometryHelper SG3d = new SymbolGeometryHelper();
                Matrix4X4 rMatrix = new Matrix4X4();
                Line3d simpleLine;
                Arc3d e1, e2;

                // First pass: for each corner, set its fixed data, validate and adjust its inputs
                // by corner type, then store where it meets its two edges. The corners are handled
                // independently, and no corner's result depends on another's.
                for (i = 0; i < 4; i++)
                {
                    // Points starts at 1, the value kept by a square corner or by a corner whose
                    // inputs are rejected. A corner contributes Points minus 1 curves in the
                    // second pass, which is how the curve total is predicted.
                    cb[i].Points = 1;
                    switch (i)
                    {
                        case 0:
                            // Set Top Right Corner (cb[0])
                            cb[i].name = "Top Right";
                            // startX, startY is the plate corner itself, and dirX, dirY point into
                            // the plate, so start plus dir times an offset moves inward along the
                            // edges. For a plate 100 wide and 200 long, an offset of 20 here gives
                            // X = 100 - 20 = 80.
                            cb[i].startX = plate.width1;
                            cb[i].startY = plate.length1;
                            cb[i].dirX = -1;
                            cb[i].dirY = -1;
                            cb[i].CornerType = plate.trCornerType;
                            cb[i].CornerX = plate.trCornerX;
                            cb[i].CornerY = plate.trCornerY;
                            cb[i].CornerRad = plate.trCornerRad;
                            // pointX and pointY default to the corner, so a corner that is
                            // rejected or left square keeps its edge points at the plate corner.
                            cb[i].pointX = plate.width1;
                            cb[i].pointY = plate.length1;

                            break;

                        case 1:
                            // Set Bottom Right Corner (cb[1])
                            cb[i].name = "Bottom Right";
                            // Bottom right starts at (width, 0); its X direction points left and
                            // its Y direction points up into the plate.
                            cb[i].startX = plate.width1;
                            cb[i].startY = 0;
                            cb[i].dirX = -1;
                            cb[i].dirY = 1;
                            cb[i].CornerType = plate.brCornerType;
                            cb[i].CornerX = plate.brCornerX;
                            cb[i].CornerY = plate.brCornerY;
                            cb[i].CornerRad = plate.brCornerRad;
                            cb[i].pointX = plate.width1;
                            cb[i].pointY = 0;

                            break;

                        case 2:
                            // Set Bottom Left Corner (cb[2])
                            cb[i].name = "Bottom Left";
                            // Bottom left is at the origin, so both directions are positive and
                            // offsets map straight to coordinates.
                            cb[i].startX = 0;
                            cb[i].startY = 0;
                            cb[i].dirX = 1;
                            cb[i].dirY = 1;
                            cb[i].CornerType = plate.blCornerType;
                            cb[i].CornerX = plate.blCornerX;
                            cb[i].CornerY = plate.blCornerY;
                            cb[i].CornerRad = plate.blCornerRad;
                            cb[i].pointX = 0;
                            cb[i].pointY = 0;

                            break;

                        case 3:
                            // Set Top Left Corner (cb[3])
                            cb[i].name = "Top Left";
                            // Top left starts at (0, length), with X pointing right and Y pointing
                            // down into the plate.
                            cb[i].startX = 0;
                            cb[i].startY = plate.length1;
                            cb[i].dirX = 1;
                            cb[i].dirY = -1;
                            cb[i].CornerType = plate.tlCornerType;
                            cb[i].CornerX = plate.tlCornerX;
                            cb[i].CornerY = plate.tlCornerY;
                            cb[i].CornerRad = plate.tlCornerRad;
                            cb[i].pointX = 0;
                            cb[i].pointY = plate.length1;

                            break;
                    }

                    //we now process the corners for the (i)th corner, setting points in the cb array for the (i)th corner
                    switch (cb[i].CornerType)
                    {
                        // No cut: Points stays 1 and the corner's edge points stay at the plate
                        // corner.
                        case PlateEndType.EndNone:
                            break;

                        // A rectangular notch removes a CornerX by CornerY block from the corner.
                        // Both sizes must lie strictly inside the plate, so zero or a full width
                        // or length is rejected.
                        case PlateEndType.EndRectangular:
                            // Rectangle
                            // parameters A (CornerX) is X displacement from corner, B (CornerY) is Y displacement from corner

                            // notch X or Y below 0 or greater than plate width or length, can't work, must be within the plate
                            if (cb[i].CornerX <= 0 || cb[i].CornerX >= plate.width1 || cb[i].CornerY <= 0 || cb[i].CornerY >= plate.length1)
                            {
                                // On rejection the sizes are cleared and the type becomes EndNone,
                                // so the second pass draws nothing for this corner and the edges
                                // run straight to the plate corner. Every rejected corner below is
                                // reset the same way.
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(60,
                                    "Rectangular Notch sizes invalid - ignoring corner type -" + cb[i].name));
                            }
                            else
                            {
                                //this is the logic for a start of a small notch, creating 3 corner points
                                cb[i].pointX = cb[i].startX + cb[i].dirX * cb[i].CornerX;
                                // For the top right corner of a 100 by 200 plate with CornerX 20
                                // and CornerY 30, the top point becomes (80, 200) and the side
                                // point becomes (100, 170).
                                cb[i].pointY = cb[i].startY + cb[i].dirY * cb[i].CornerY;
                                // Three points mean two curves: one line down from the top edge
                                // and one line across to the side edge.
                                cb[i].Points = 3;
                            }
                            break;

                        // All four angled types end up as two positive leg lengths measured from
                        // the corner: CornerX along the top or bottom edge and CornerY along the
                        // side. The cut is the straight line between the ends of the two legs.
                        case PlateEndType.EndAngledOutside:
                        case PlateEndType.EndAngledInside:
                        case PlateEndType.EndAngledTop:
                        case PlateEndType.EndAngledBottom:
                            if (cb[i].CornerType == PlateEndType.EndAngledInside)
                            {
                                // offsets are measured from the opposite edges
                                cb[i].CornerX = plate.width1 - cb[i].CornerX;
                                cb[i].CornerY = plate.length1 - cb[i].CornerY;
                            }
                            if (cb[i].CornerType == PlateEndType.EndAngledTop)
                            {
                                // Corner Y holds the angle in degrees, small values are scaled up by 1000
                                if (cb[i].CornerY > 1e-06 && cb[i].CornerY <= 0.361) cb[i].CornerY = cb[i].CornerY * 1000;
                                cb[i].Beta = cb[i].CornerY;
                                cb[i].CornerY = cb[i].CornerX * Math3d.TanDeg(cb[i].Beta);
                            }
                            if (cb[i].CornerType == PlateEndType.EndAngledBottom)
                            {
                                // Corner X holds the angle in degrees, small values are scaled up by 1000
                                if (cb[i].CornerX > 1e-06 && cb[i].CornerX <= 0.361) cb[i].CornerX = cb[i].CornerX * 1000;
                                cb[i].Alpha = cb[i].CornerX;
                                cb[i].CornerX = cb[i].CornerY * Math3d.TanDeg(cb[i].Alpha);
                            }
                            // notch X or Y below 0, can't work, must be within the plate
                            if (cb[i].CornerX <= 0 || cb[i].CornerY <= 0)
                            {
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(61,
                                    "Angled Notch sizes invalid - ignoring corner type-" + cb[i].name));
                            }
                            else
                            {
                                // With a radius, both ends of the cut get fillets. Alpha =
                                // atan(X/Y) and Beta = atan(Y/X) are in radians and add up to π/2.
                                // Beta is the cut's angle to the top or bottom edge and Alpha its
                                // angle to the side edge; they replace any degree value stored
                                // earlier.
                                if (cb[i].CornerRad > 0)
                                {
                                    cb[i].Alpha = System.Math.Atan(cb[i].CornerX / cb[i].CornerY);
                                    cb[i].Beta = System.Math.Atan(cb[i].CornerY / cb[i].CornerX);
                                    // start with 4 points (2 for beginning for each end), subtract 1 if we don't round X edge, subtract 1
                                    // if Y edge isn't rounded
                                    nPts2 = 4;
                                    cb[i].RoundedX = true;
                                    cb[i].RoundedY = true;
                                    // A leg equal to the full width ends at the opposite edge, so
                                    // no fillet is made at the top or bottom end and one point
                                    // fewer is needed. The Y test below does the same for the
                                    // length.
                                    if (System.Math.Abs(cb[i].CornerX - plate.width1) < 1e-06)
                                    {
                                        nPts2--;
                                        cb[i].RoundedX = false;
                                    }
                                    if (System.Math.Abs(cb[i].CornerY - plate.length1) < 1e-06)
                                    {
                                        nPts2--;
                                        cb[i].RoundedY = false;
                                    }
                                    // When both legs span the whole plate, the cut runs corner to
                                    // corner. The radius is set to 0, so the second pass draws one
                                    // straight line and the corner keeps 2 points.
                                    if (nPts2 == 2)
                                    {
                                        // this is a clean corner, so set radius to 0 so we don't do any round logic
                                        cb[i].CornerRad = 0;
                                    }
                                }
                                else
                                {
                                    // Without a radius the cut is one straight line. RoundedX and
                                    // RoundedY are not assigned on this path; the drawing code
                                    // only reads them when the radius is positive.
                                    cb[i].Alpha = 0;
                                    cb[i].Beta = 0;
                                    nPts2 = 2;
                                }

                                // check restrictions on geometry
                                if (cb[i].RoundedX)
                                {
                                    // A fillet of radius R between the edge and a cut at angle
                                    // Beta starts R times tan(Beta/2) before the sharp corner
                                    // point, so that length is added to the leg. With X = Y = 20
                                    // and R = 5, Beta is π/4 and the extra length is about 2.07,
                                    // so X plus 2.07 must not exceed the width.
                                    if (cb[i].CornerX + cb[i].CornerRad * System.Math.Tan(cb[i].Beta / 2) > plate.width1)
                                    {
                                        cb[i].CornerX = 0;
                                        cb[i].CornerY = 0;
                                        cb[i].CornerRad = 0;
                                        cb[i].CornerType = PlateEndType.EndNone;
                                        todoMsg.Append(SmartPartLocalizer.GetString(62,
                                            "Angled Notch X size with specified radius is larger than plate width - ignoring corner type " + cb[i].name));
                                        // Leaves the switch early. pointX and pointY have not been
                                        // moved yet, so the corner is stored as square, matching
                                        // its EndNone type.
                                        break;
                                    }
                                }
                                if (cb[i].RoundedY)
                                {
                                    // The same test for the side end, using Alpha and the plate
                                    // length.
                                    if (cb[i].CornerY + cb[i].CornerRad * System.Math.Tan(cb[i].Alpha / 2) > plate.length1)
                                    {
                                        cb[i].CornerX = 0;
                                        cb[i].CornerY = 0;
                                        cb[i].CornerRad = 0;
                                        cb[i].CornerType = PlateEndType.EndNone;
                                        todoMsg.Append(SmartPartLocalizer.GetString(63,
                                            "Angled Notch Y size with specified radius is larger than plate width - ignoring corner type " + cb[i].name));
                                        break;
                                    }
                                }

                                // we now actually set the end points of the notch
                                if (cb[i].RoundedX)
                                    cb[i].pointX = cb[i].startX + cb[i].dirX * (cb[i].CornerX +
                                        cb[i].CornerRad * System.Math.Tan(cb[i].Beta / 2));
                                else
                                    cb[i].pointX = cb[i].startX + cb[i].dirX * cb[i].CornerX;

                                // The stored edge points are the fillet tangent points when an end
                                // is rounded and the sharp cut ends otherwise. In the example
                                // above, on the top right corner of a 100 by 200 plate, they
                                // become X = 100 - 22.07 = 77.93 and Y = 200 - 22.07 = 177.93.
                                if (cb[i].RoundedY)
                                    cb[i].pointY = cb[i].startY + cb[i].dirY * (cb[i].CornerY +
                                        cb[i].CornerRad * System.Math.Tan(cb[i].Alpha / 2));
                                else
                                    cb[i].pointY = cb[i].startY + cb[i].dirY * cb[i].CornerY;
                                // 2, 3 or 4 points give the cut line plus one arc for each rounded
                                // end.
                                cb[i].Points = nPts2;
                            }
                            break;

                        // A round notch is a circle of radius CornerRad centred CornerX, CornerY
                        // in from the corner. A positive offset leaves a straight run between the
                        // arc and that edge. A negative offset puts the centre outside the plate,
                        // so the arc meets the edge directly.
                        case PlateEndType.EndRoundOnCut:
                            // Both offsets negative, with the centre at least one radius from the
                            // corner, means the circle misses the plate. For example, X = Y = -8
                            // with radius 10 gives a distance of about 11.31 and is rejected.
                            if ((cb[i].CornerX < 0 && cb[i].CornerY < 0) && (System.Math.Sqrt(cb[i].CornerX * cb[i].CornerX + cb[i].CornerY * cb[i].CornerY) >= cb[i].CornerRad))
                            {
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(64,
                                    "Round Notch is offset too far off plate, not visible - ignoring corner type " + cb[i].name));
                                break;
                            }
                            // One negative offset whose size reaches the radius also keeps the
                            // circle off the plate.
                            if ((cb[i].CornerX < 0 && System.Math.Abs(cb[i].CornerX) >= cb[i].CornerRad) || (cb[i].CornerY < 0 && System.Math.Abs(cb[i].CornerY) >= cb[i].CornerRad))
                            {
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(65,
                                    "Round Notch X or Y is offset too far off plate, not visible - ignoring corner type " + cb[i].name));
                            }
                            else if (cb[i].CornerRad <= 0)
                            {
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(66,
                                    "Round Notch has invalid radius - ignoring corner type " + cb[i].name));
                            }
                            else
                            {
                                // Beta is the angle at which the circle crosses the side edge when
                                // the centre lies beyond it, and Alpha likewise for the top or
                                // bottom edge. Both are 0 when the offset is not negative. With X
                                // = -6 and radius 10, Beta = asin(0.6), about 0.6435 rad, whose
                                // cosine is 0.8.
                                if (cb[i].CornerX < 0)
                                    cb[i].Beta = System.Math.Asin(System.Math.Abs(cb[i].CornerX) / cb[i].CornerRad);
                                else
                                    cb[i].Beta = 0;

                                if (cb[i].CornerY < 0)
                                    cb[i].Alpha = System.Math.Asin(System.Math.Abs(cb[i].CornerY) / cb[i].CornerRad);
                                else
                                    cb[i].Alpha = 0;

                                StrIgnored = String.Empty;
                                // The notch must end within the plate. The offset plus the half
                                // chord where the circle meets the top or bottom edge must fit in
                                // the width, and likewise for the side edge and the length.
                                if (cb[i].CornerX + cb[i].CornerRad * System.Math.Cos(cb[i].Alpha) > plate.width1)
                                    StrIgnored = " offsets would be off the plate";
                                else
                                    if (cb[i].CornerY + cb[i].CornerRad * System.Math.Cos(cb[i].Beta) > plate.length1)
                                        StrIgnored = " Y offset would be off the plate";

                                // On this path the radius is not cleared, but the EndNone type
                                // means the second pass still draws nothing for this corner.
                                if (StrIgnored != String.Empty)
                                {
                                    cb[i].CornerX = 0;
                                    cb[i].CornerY = 0;
                                    cb[i].CornerType = PlateEndType.EndNone;
                                    todoMsg.Append(SmartPartLocalizer.GetString(67,
                                        "Round Notch radius with specified offsets is larger than plate width - ignoring corner type " + cb[i].name));
                                    break;
                                }

                                // we now actually set points on notch
                                nPts2 = 2;
                                // Two points for the arc alone, plus one for each positive offset,
                                // which needs a straight line joining the arc to that edge.
                                if (cb[i].CornerX > 0)
                                    nPts2++;
                                if (cb[i].CornerY > 0)
                                    nPts2++;

                                // For a top right notch on a 100 by 200 plate with offsets 10, 10
                                // and radius 15, both angles are 0. The top point is therefore
                                // (75, 200) and the side point (100, 175).
                                cb[i].pointX = cb[i].startX + cb[i].dirX * (cb[i].CornerX + cb[i].CornerRad * System.Math.Cos(cb[i].Alpha));
                                cb[i].pointY = cb[i].startY + cb[i].dirY * (cb[i].CornerY + cb[i].CornerRad * System.Math.Cos(cb[i].Beta));
                                cb[i].Points = nPts2;
                            }
                            break;

                        // A convex rounding of the corner by an arc of radius CornerRad. With zero
                        // offsets it is a plain fillet whose centre sits one radius in from each
                        // edge; negative offsets push the centre outward, so less material is
                        // removed.
                        case PlateEndType.EndRoundOnRadius:
                            if (cb[i].CornerRad <= 0)
                            {
                                cb[i].CornerX = 0;
                                cb[i].CornerY = 0;
                                cb[i].CornerRad = 0;
                                cb[i].CornerType = PlateEndType.EndNone;
                                todoMsg.Append(SmartPartLocalizer.GetString(67,
                                    "Rounded Corner has invalid radius - ignoring corner type " + cb[i].name));
                            }
                            else
                            {
                                // If the user inputs round corner X or Y values that are positive we make them negative
                                // (Reason: because the X and Y positive values don't really make sense.  You can only
                                // enter negatives because it affects the plate by removing material and the user
                                // wants a rounded look to the corner of the plate.
                                if (cb[i].CornerX > 0)
                                {
                                    // Positive offsets are made negative with a warning, so the
                                    // centre is never pulled further inward than one radius from
                                    // each edge.
                                    cb[i].CornerX = -cb[i].CornerX;
                                    todoMsg.Append(SmartPartLocalizer.GetString(69,
                                        "Rounded Top Corner has positive X offset, not allowed - using negative of value"));
                                }
                                if (cb[i].CornerY > 0)
                                {
                                    cb[i].CornerY = -cb[i].CornerY;
                                    todoMsg.Append(SmartPartLocalizer.GetString(70,
                                        "Rounded Top Corner has positive Y offset, not allowed - using negative of value"));
                                }

                                // Beta = acos((R + Y) / R) is the angle at which the circle
                                // crosses the top or bottom edge once the centre has moved out by
                                // the size of Y; Alpha does the same for the side. With R = 10 and
                                // X = -3, Alpha = acos(0.7), about 0.795 rad, with a sine of about
                                // 0.714.
                                if (cb[i].CornerY < 0)
                                    cb[i].Beta = System.Math.Acos((cb[i].CornerRad + cb[i].CornerY) / cb[i].CornerRad);
                                else
                                    cb[i].Beta = 0;

                                if (cb[i].CornerX < 0)
                                    cb[i].Alpha = System.Math.Acos((cb[i].CornerRad + cb[i].CornerX) / cb[i].CornerRad);
                                else
                                    cb[i].Alpha = 0;

                                //error messages for if the user inputs bad values for the corner
                                if ((cb[i].CornerRad * System.Math.Sin(cb[i].Beta)) > cb[i].CornerRad + cb[i].CornerX ||
                                    (cb[i].CornerRad * System.Math.Sin(cb[i].Alpha)) > cb[i].CornerRad + cb[i].CornerY)
                                {
                                    // Reached when R sin Beta exceeds R + X or R sin Alpha exceeds
                                    // R + Y, meaning the crossing on one edge would fall past the
                                    // rounding's own extent. The corner is dropped.
                                    cb[i].CornerX = 0;
                                    cb[i].CornerY = 0;
                                    cb[i].CornerRad = 0;
                                    cb[i].CornerType = PlateEndType.EndNone;
                                    todoMsg.Append(SmartPartLocalizer.GetString(71,
                                        "Rounded Corner with offsets would be off the plate - ignoring " + cb[i].name));
                                }
                                else if ((cb[i].CornerRad + cb[i].CornerX - cb[i].CornerRad * System.Math.Sin(cb[i].Beta)) > plate.width1)
                                {
                                    // The rounding must also fit within the width, and the next
                                    // test checks the length. The radius is left as it is here,
                                    // but EndNone stops it being drawn.
                                    cb[i].CornerX = 0;
                                    cb[i].CornerY = 0;
                                    cb[i].CornerType = PlateEndType.EndNone;
                                    todoMsg.Append(SmartPartLocalizer.GetString(71,
                                        "Round Corner with offsets larger than plate width - ignoring " + cb[i].name));
                                }
                                else if ((cb[i].CornerRad + cb[i].CornerY - cb[i].CornerRad * System.Math.Sin(cb[i].Alpha)) > plate.length1)
                                {
                                    cb[i].CornerX = 0;
                                    cb[i].CornerY = 0;
                                    cb[i].CornerType = PlateEndType.EndNone;
                                    todoMsg.Append(SmartPartLocalizer.GetString(72,
                                        "Round Corner with offsets larger than plate width - ignoring " + cb[i].name));
                                }
                                else
                                {
                                    // we now actually set the points for the round corner
                                    cb[i].pointX = cb[i].startX + cb[i].dirX * (cb[i].CornerRad + cb[i].CornerX - cb[i].CornerRad * System.Math.Sin(cb[i].Beta));
                                    // The edge points are where the circle leaves each edge. With
                                    // R = 10 and zero offsets on the top right of a 100 by 200
                                    // plate, they are (90, 200) and (100, 190). With X = -3 they
                                    // become X = 100 - 7 = 93 and Y = 200 - (10 - 7.14) = 197.14.
                                    cb[i].pointY = cb[i].startY + cb[i].dirY * (cb[i].CornerRad + cb[i].CornerY - cb[i].CornerRad * System.Math.Sin(cb[i].Alpha));
                                    // Two points, because the rounding is a single arc.
                                    cb[i].Points = 2;
                                }
                            }
                            break;

                    }

                    // save where the corner meets its neighbouring edges
                    switch (i)
                    {
                        // Only the moved coordinate of each point is stored, since the fixed one
                        // already lies on its edge. These values are what both the curved-end fit
                        // and the second pass read.
                        case 0:
                            TRTopX = cb[i].pointX;
                            TRSideY = cb[i].pointY;
                            break;

                        case 1:
                            BRBotX = cb[i].pointX;
                            BRSideY = cb[i].pointY;
                            break;

                        case 2:
                            BLBotX = cb[i].pointX;
                            BLSideY = cb[i].pointY;
                            break;

                        case 3:
                            TLTopX = cb[i].pointX;
                            TLSideY = cb[i].pointY;
                            break;
                    }

                } // for (i = 0; i < 4; i++) to process the corners

                // curved end on the top edge: the arc center is at (width/2 + X offset, length + Y offset)
                if (plate.curvedEndRad > 0)
                {
                    // The arc's centre sits at (width/2 + X offset, length + Y offset). It only
                    // crosses the top edge when the size of the Y offset is smaller than the
                    // radius, which also keeps the acos below defined.
                    if (Math.Abs(plate.curvedEndY) >= plate.curvedEndRad)
                    {
                        // Y offset larger than rad, don't supply internal curved end
                        plate.curvedEndRad = 0;
                        plate.curvedEndX = 0;
                        plate.curvedEndY = 0;
                        todoMsg.Append(SmartPartLocalizer.GetString(73,
                            "Curved End Y offset is greater than specified Curved End radius - ignoring Curved End."));
                    }
                    else
                    {
                        // The arc meets the top edge where the vertical drop from its centre
                        // equals the Y offset, at a half angle of acos(Y/R) from straight down.
                        // With radius 20, X offset 0 and Y offset 10 on a 100 wide plate, PI is
                        // π/3, X3 is 50 - 17.32 = 32.68, X4 is 67.32, and the bite is 10 deep.
                        PI = System.Math.Acos(plate.curvedEndY / plate.curvedEndRad); // half angle of the arc
                        // A Y offset of 0 gives PI = π/2, a half circle spanning one radius either
                        // side of the centre. A negative Y offset gives more than half a circle,
                        // with the centre inside the plate.
                        X3 = plate.width1 / 2 + plate.curvedEndX - plate.curvedEndRad * System.Math.Sin(PI);
                        X4 = plate.width1 / 2 + plate.curvedEndX + plate.curvedEndRad * System.Math.Sin(PI);
                        // The ends are rounded to 10 places, and then both sides of the test to 4
                        // places, so ends that touch a corner's top point within that precision
                        // still fit.
                        u1 = System.Math.Round(X3, 10);
                        u2 = System.Math.Round(X4, 10);

                        // X3/X4 being left and right are outside the remaining top edge
                        if (System.Math.Round(u1, 4) < System.Math.Round(TLTopX, 4) || System.Math.Round(u2, 4) > System.Math.Round(TRTopX, 4))
                        {
                            // remaining end isn't wide enough to have Curved End, so don't do anything with this geometry
                            plate.curvedEndRad = 0;
                            // On failure the whole curved end is cleared, including X3 and X4, so
                            // the top edge is drawn later as a plain line.
                            plate.curvedEndX = 0;
                            plate.curvedEndY = 0;
                            X4 = 0;
                            X3 = 0;
                            todoMsg.Append(SmartPartLocalizer.GetString(74,
                                "Curved End doesn't fit on remaining top edge - ignoring Curved End."));
                        }
                        else
                        {
                            // Each end lying more than 1e-06 inside the remaining top edge needs a
                            // straight line to its corner point, and each such line adds one
                            // expected curve.
                            if (X3 > TLTopX && System.Math.Abs(X3 - TLTopX) > 1e-06)
                                nptw += 1;
                            if (X4 < TRTopX && System.Math.Abs(X4 - TRTopX) > 1e-06)
                                nptw += 1;
                        }
                    }
                }

                // Expected curve count: each corner gives Points minus 1 curves and each of the
                // four edges gives one line, so the total comes back to the sum of Points, plus
                // the curved end's extra lines. A plain rectangle gives 4.
                nPts2 = cb[0].Points + cb[1].Points + cb[2].Points + cb[3].Points + nptw;

                // collapsed edges need no line
                if (System.Math.Abs(TLTopX - TRTopX) < 1e-06) nPts2--;     //top edge collapsed
                // An edge whose two end points coincide within 1e-06, for example when two notches
                // meet, gets no line, so it is taken off the expected count.
                if (System.Math.Abs(TRSideY - BRSideY) < 1e-06) nPts2--;   //right edge collapsed
                if (System.Math.Abs(BLBotX - BRBotX) < 1e-06) nPts2--;     //bottom edge collapsed
                if (System.Math.Abs(TLSideY - BLSideY) < 1e-06) nPts2--;   //left edge collapsed

                // start logic to connect geometry points with lines and arcs based on the corner types

                nPts1 = 1;

                //Orientations:
                //   cb[3] upper left  cb[0] upper right
                //   cb[2] Lower left  cb[1] Lower right

                //upper right corner 0
                i = 0;
                // Second pass: the outline runs clockwise seen from above. It goes through the top
                // right corner from its top point to its side point, down the right edge, through
                // the bottom right, leftward along the bottom edge, through the bottom left, up
                // the left edge, through the top left, and finally along the top edge back to the
                // start. Each added curve increments nPts1.
                switch (cb[i].CornerType)
                {
                    case PlateEndType.EndNone:
                        break;

                    case PlateEndType.EndRectangular:
                        // The notch is two lines: down from the top point to the notch's inner
                        // corner, then across to the side point.
                        simpleLine = new Line3d(new Position(TRTopX, TRTopY, 0), new Position(TRTopX, TRSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        simpleLine = new Line3d(new Position(TRTopX, TRSideY, 0), new Position(TRSideX, TRSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        break;

                    case PlateEndType.EndAngledOutside:
                    case PlateEndType.EndAngledInside:
                    case PlateEndType.EndAngledTop:
                    case PlateEndType.EndAngledBottom:
                        if (cb[i].CornerRad > 0)
                        {
                            if (cb[i].RoundedX)
                            {
                                // Top-edge fillet: an arc of sweep π/2 - Alpha, rotated by Alpha
                                // and centred one radius below the top tangent point. It spans
                                // from angle Alpha to π/2, so its upper end is (TRTopX, TRTopY).
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Rotate(cb[i].Alpha, new Vector(0, 0, 1));
                                e1.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(TRTopX, TRTopY - cb[i].CornerRad, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;

                                // The lower end of that fillet, where the straight cut begins.
                                // Since Alpha plus Beta is π/2, sin Beta equals the cosine of the
                                // rotation angle Alpha.
                                ax = TRTopX + cb[i].CornerRad * System.Math.Sin(cb[i].Beta);
                                ay = TRTopY - cb[i].CornerRad + cb[i].CornerRad * System.Math.Cos(cb[i].Beta);
                            }
                            else
                            {
                                ax = TRTopX;
                                ay = TRTopY;
                            }

                            if (cb[i].RoundedY)
                            {
                                // The start of the side fillet, at angle Alpha on a circle centred
                                // one radius left of the side point. Without a fillet the cut
                                // reaches the side point itself.
                                bx = TRSideX - cb[i].CornerRad + cb[i].CornerRad * System.Math.Cos(cb[i].Alpha);
                                by = TRSideY + cb[i].CornerRad * System.Math.Sin(cb[i].Alpha);
                            }
                            else
                            {
                                bx = TRSideX;
                                by = TRSideY;
                            }

                            //angled line of the cut out
                            simpleLine = new Line3d(new Position(ax, ay, 0), new Position(bx, by, 0));
                            // The straight part of the cut, between the two fillets or between the
                            // sharp ends.
                            Curves.Add(simpleLine);
                            nPts1++;

                            if (cb[i].RoundedY)
                            {
                                // Side fillet: an arc of sweep Alpha from angle 0, centred one
                                // radius left of the side point, joining the cut to the right
                                // edge.
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(TRSideX - cb[i].CornerRad, TRSideY, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;
                            }

                        }
                        else
                        {
                            //simple line because of no radius on edges
                            simpleLine = new Line3d(new Position(TRTopX, TRTopY, 0), new Position(TRSideX, TRSideY, 0));
                            // With no fillets the cut is the single line from the top point to the
                            // side point.
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnCut:
                        // A positive Y offset needs a straight line from the top edge down to the
                        // height of the circle centre before the arc starts.
                        if (cb[i].CornerY > 0)
                        {
                            simpleLine = new Line3d(new Position(TRTopX, TRTopY, 0), new Position(TRTopX, TRTopY - cb[i].CornerY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }

                        // create arc at origin, then rotate and move it to the corner
                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        // The arc sweeps π/2 - Alpha - Beta and is rotated by π + Alpha about its
                        // centre at (width - X, length - Y), so it runs from angle π + Alpha to
                        // 3π/2 - Beta. Those ends fall on the top and side points found in the
                        // first pass, or on the ends of the straight runs.
                        e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Rotate(Math.PI + cb[i].Alpha, new Vector(0, 0, 1));
                        e2.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(plate.width1 - cb[i].CornerX, plate.length1 - cb[i].CornerY, 0));
                        e2.Transform(rMatrix);
                        Curves.Add(e2);
                        nPts1++;

                        // A positive X offset adds the line from the arc's lowest point, directly
                        // below the centre, across to the right edge.
                        if (cb[i].CornerX > 0)
                        {
                            simpleLine = new Line3d(new Position(TRSideX - cb[i].CornerX, TRSideY, 0), new Position(TRSideX, TRSideY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnRadius:
                        // A rounding arc of sweep π/2 - Alpha - Beta, rotated by Alpha about a
                        // centre one radius plus the zero or negative offset in from each edge. It
                        // spans from angle Alpha on the right edge to π/2 - Beta on the top edge.
                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta); // create from circle origin
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Rotate(cb[i].Alpha, new Vector(0, 0, 1));
                        e2.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(plate.width1 - (cb[i].CornerRad + cb[i].CornerX), plate.length1 - (cb[i].CornerRad + cb[i].CornerY), 0));
                        e2.Transform(rMatrix);
                        Curves.Add(e2);
                        nPts1++;
                        break;
                }
                // right edge line
                if (System.Math.Abs(TRSideY - BRSideY) >= 1e-06)
                {
                    // The right edge joins this corner's side point to the bottom right side point
                    // and is skipped when the two coincide.
                    simpleLine = new Line3d(new Position(TRSideX, TRSideY, 0), new Position(BRSideX, BRSideY, 0));
                    Curves.Add(simpleLine);
                    nPts1++;
                }


                //lower right corner 1
                i = 1;
                // Bottom right is walked from its side point to its bottom point, so the order is
                // reversed compared with the top right: side fillet, cut line, then bottom fillet.
                switch (cb[i].CornerType)
                {
                    case PlateEndType.EndNone:
                        break;

                    case PlateEndType.EndRectangular:
                        simpleLine = new Line3d(new Position(BRSideX, BRSideY, 0), new Position(BRBotX, BRSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        simpleLine = new Line3d(new Position(BRBotX, BRSideY, 0), new Position(BRBotX, BRBotY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        break;

                    case PlateEndType.EndAngledOutside:
                    case PlateEndType.EndAngledInside:
                    case PlateEndType.EndAngledTop:
                    case PlateEndType.EndAngledBottom:
                        if (cb[i].CornerRad > 0)
                        {
                            if (cb[i].RoundedY)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Rotating the sweep-Alpha arc by 2π - Alpha makes it span from
                                // -Alpha to 0 about a centre one radius left of the side point, so
                                // ax, ay below is its lower end.
                                rMatrix.Rotate(2 * Math.PI - cb[i].Alpha, new Vector(0, 0, 1));
                                e1.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(BRSideX - cb[i].CornerRad, BRSideY, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;
                                ax = BRSideX - cb[i].CornerRad + cb[i].CornerRad * System.Math.Cos(cb[i].Alpha);
                                ay = BRSideY - cb[i].CornerRad * System.Math.Sin(cb[i].Alpha);
                            }
                            else
                            {
                                ax = BRSideX;
                                ay = BRSideY;
                            }

                            if (cb[i].RoundedX)
                            {
                                // Where the bottom fillet meets the cut, on a circle centred one
                                // radius above the bottom point (BRBotX, 0).
                                bx = BRBotX + cb[i].CornerRad * System.Math.Sin(cb[i].Beta);
                                by = BRBotY + cb[i].CornerRad - cb[i].CornerRad * System.Math.Cos(cb[i].Beta);
                            }
                            else
                            {
                                bx = BRBotX;
                                by = BRBotY;
                            }

                            //angled line of the cut out
                            simpleLine = new Line3d(new Position(ax, ay, 0), new Position(bx, by, 0));
                            Curves.Add(simpleLine);
                            nPts1++;

                            if (cb[i].RoundedX)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Rotated by 3π/2, the sweep π/2 - Alpha arc runs from the bottom
                                // tangent point (BRBotX, 0) round to the end of the cut.
                                rMatrix.Rotate(3 * Math.PI / 2, new Vector(0, 0, 1));
                                e1.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(BRBotX, BRBotY + cb[i].CornerRad, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;

                            }

                        }
                        else
                        {
                            //simple line because of no radius on edges
                            simpleLine = new Line3d(new Position(BRSideX, BRSideY, 0), new Position(BRBotX, BRBotY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnCut:
                        // A positive X offset adds a line from the right edge leftward to the
                        // arc's start, directly above the circle centre.
                        if (cb[i].CornerX > 0)
                        {
                            simpleLine = new Line3d(new Position(BRSideX, BRSideY, 0), new Position(BRSideX - cb[i].CornerX, BRSideY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }

                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        // Rotated by π/2 + Beta about the centre (width - X, Y), the arc spans to
                        // π - Alpha. It ends on the bottom point or at the top of the vertical
                        // line that follows.
                        rMatrix.Rotate(Math.PI / 2 + cb[i].Beta, new Vector(0, 0, 1));
                        e2.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(plate.width1 - cb[i].CornerX, cb[i].CornerY, 0));
                        e2.Transform(rMatrix);
                        Curves.Add(e2);
                        nPts1++;

                        if (cb[i].CornerY > 0)
                        {
                            simpleLine = new Line3d(new Position(BRBotX, BRBotY + cb[i].CornerY, 0), new Position(BRBotX, BRBotY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnRadius:
                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta); // create from circle origin
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        // Rotated by 3π/2 + Beta about (width - R - X, R + Y), the rounding runs
                        // between the bottom point and the side point (width, BRSideY).
                        rMatrix.Rotate(3 * Math.PI / 2 + cb[i].Beta, new Vector(0, 0, 1));
                        e1.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(plate.width1 - (cb[i].CornerRad + cb[i].CornerX), cb[i].CornerRad + cb[i].CornerY, 0));
                        e1.Transform(rMatrix);
                        Curves.Add(e1);
                        nPts1++;
                        break;
                }
                // bottom edge line
                if (System.Math.Abs(BRBotX - BLBotX) >= 1e-06)
                {
                    // The bottom edge runs right to left between the two bottom points and is
                    // skipped when they coincide.
                    simpleLine = new Line3d(new Position(BRBotX, BRBotY, 0), new Position(BLBotX, BLBotY, 0));
                    Curves.Add(simpleLine);
                    nPts1++;
                }

                //lower left corner 2
                i = 2;
                // Bottom left goes from its bottom point to its side point. Each of its arcs is
                // the top right's layout turned by a half turn, so every rotation gains π and the
                // centres sit inward from the left and bottom edges.
                switch (cb[i].CornerType)
                {
                    case PlateEndType.EndNone:
                        break;

                    case PlateEndType.EndRectangular:
                        simpleLine = new Line3d(new Position(BLBotX, BLBotY, 0), new Position(BLBotX, BLSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        simpleLine = new Line3d(new Position(BLBotX, BLSideY, 0), new Position(BLSideX, BLSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        break;

                    case PlateEndType.EndAngledOutside:
                    case PlateEndType.EndAngledInside:
                    case PlateEndType.EndAngledTop:
                    case PlateEndType.EndAngledBottom:
                        if (cb[i].CornerRad > 0)
                        {
                            if (cb[i].RoundedX)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Spans π + Alpha to 3π/2 about (BLBotX, R), joining the bottom
                                // tangent point (BLBotX, 0) to the start of the cut at ax, ay.
                                rMatrix.Rotate(Math.PI + cb[i].Alpha, new Vector(0, 0, 1));
                                e1.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(BLBotX, BLBotY + cb[i].CornerRad, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;
                                ax = BLBotX - cb[i].CornerRad * System.Math.Sin(cb[i].Beta);
                                ay = BLBotY + cb[i].CornerRad - cb[i].CornerRad * System.Math.Cos(cb[i].Beta);
                            }
                            else
                            {
                                ax = BLBotX;
                                ay = BLBotY;
                            }

                            if (cb[i].RoundedY)
                            {
                                bx = BLSideX + cb[i].CornerRad - cb[i].CornerRad * System.Math.Cos(cb[i].Alpha);
                                by = BLSideY - cb[i].CornerRad * System.Math.Sin(cb[i].Alpha);
                            }
                            else
                            {
                                bx = BLSideX;
                                by = BLSideY;
                            }

                            //angled line of the cut out
                            simpleLine = new Line3d(new Position(ax, ay, 0), new Position(bx, by, 0));
                            Curves.Add(simpleLine);
                            nPts1++;

                            if (cb[i].RoundedY)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e1 = SG3d.CreateArc(null, cb[i].CornerRad, cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Sweep Alpha turned by π spans π to π + Alpha about (R, BLSideY),
                                // joining the cut's end bx, by to the left edge at the side point.
                                rMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                                e1.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(BLSideX + cb[i].CornerRad, BLSideY, 0));
                                e1.Transform(rMatrix);
                                Curves.Add(e1);
                                nPts1++;
                            }

                        }
                        else
                        {
                            //simple line because of no radius on edges
                            simpleLine = new Line3d(new Position(BLBotX, BLBotY, 0), new Position(BLSideX, BLSideY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnCut:
                        // A positive Y offset adds the vertical line from the bottom edge up to
                        // the arc. The arc about centre (X, Y), rotated by Alpha, spans from Alpha
                        // to π/2 - Beta.
                        if (cb[i].CornerY > 0)
                        {
                            simpleLine = new Line3d(new Position(BLBotX, BLBotY, 0), new Position(BLBotX, BLBotY + cb[i].CornerY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }

                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Rotate(cb[i].Alpha, new Vector(0, 0, 1));
                        e2.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(cb[i].CornerX, cb[i].CornerY, 0));
                        e2.Transform(rMatrix);
                        Curves.Add(e2);
                        nPts1++;

                        if (cb[i].CornerX > 0)
                        {
                            simpleLine = new Line3d(new Position(BLSideX + cb[i].CornerX, BLSideY, 0), new Position(BLSideX, BLSideY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnRadius:
                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta); // create from circle origin
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        // Turned by π + Alpha about (R + X, R + Y), the rounding runs between the
                        // left-edge side point and the bottom point.
                        rMatrix.Rotate(Math.PI + cb[i].Alpha, new Vector(0, 0, 1));
                        e2.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(cb[i].CornerRad + cb[i].CornerX, cb[i].CornerRad + cb[i].CornerY, 0));
                        e2.Transform(rMatrix);
                        Curves.Add(e2);
                        nPts1++;
                        break;
                }
                // left edge line
                if (System.Math.Abs(BLSideY - TLSideY) >= 1e-06)
                {
                    // The left edge runs from bottom to top and is skipped when the two side
                    // points coincide.
                    simpleLine = new Line3d(new Position(BLSideX, BLSideY, 0), new Position(TLSideX, TLSideY, 0));
                    Curves.Add(simpleLine);
                    nPts1++;
                }

                //upper left corner 3
                i = 3;
                // Top left goes from its side point to its top point and mirrors the bottom right
                // by a half turn: side fillet first, then the cut, then the top fillet.
                switch (cb[i].CornerType)
                {
                    case PlateEndType.EndNone:
                        break;

                    case PlateEndType.EndRectangular:
                        simpleLine = new Line3d(new Position(TLSideX, TLSideY, 0), new Position(TLTopX, TLSideY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        simpleLine = new Line3d(new Position(TLTopX, TLSideY, 0), new Position(TLTopX, TLTopY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                        break;

                    case PlateEndType.EndAngledOutside:
                    case PlateEndType.EndAngledInside:
                    case PlateEndType.EndAngledTop:
                    case PlateEndType.EndAngledBottom:
                        if (cb[i].CornerRad > 0)
                        {
                            if (cb[i].RoundedY)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e2 = SG3d.CreateArc(null, cb[i].CornerRad, cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Sweep Alpha rotated by π - Alpha spans π - Alpha to π about (R,
                                // TLSideY). ax, ay below is its upper end, where the cut starts.
                                rMatrix.Rotate(Math.PI - cb[i].Alpha, new Vector(0, 0, 1));
                                e2.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(TLSideX + cb[i].CornerRad, TLSideY, 0));
                                e2.Transform(rMatrix);
                                Curves.Add(e2);
                                nPts1++;

                                ax = TLSideX + cb[i].CornerRad - cb[i].CornerRad * System.Math.Cos(cb[i].Alpha);
                                ay = TLSideY + cb[i].CornerRad * System.Math.Sin(cb[i].Alpha);
                            }
                            else
                            {
                                ax = TLSideX;
                                ay = TLSideY;
                            }

                            if (cb[i].RoundedX)
                            {
                                bx = TLTopX - cb[i].CornerRad * System.Math.Sin(cb[i].Beta);
                                by = TLTopY - cb[i].CornerRad + cb[i].CornerRad * System.Math.Cos(cb[i].Beta);
                            }
                            else
                            {
                                bx = TLTopX;
                                by = TLTopY;
                            }

                            //angled line of the cut out
                            simpleLine = new Line3d(new Position(ax, ay, 0), new Position(bx, by, 0));
                            Curves.Add(simpleLine);
                            nPts1++;

                            if (cb[i].RoundedX)
                            {
                                SG3d = new SymbolGeometryHelper();
                                SG3d.ActivePosition = new Position(0, 0, 0);
                                SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                e2 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                // Rotated by π/2, the sweep π/2 - Alpha arc spans from the top
                                // tangent point (TLTopX, length) to π - Alpha, where the cut ends.
                                rMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                                e2.Transform(rMatrix);
                                rMatrix = new Matrix4X4();
                                rMatrix.SetIdentity();
                                rMatrix.Translate(new Vector(TLTopX, TLTopY - cb[i].CornerRad, 0));
                                e2.Transform(rMatrix);
                                Curves.Add(e2);
                                nPts1++;
                            }

                        }
                        else
                        {
                            //simple line because of no radius on edges
                            simpleLine = new Line3d(new Position(TLSideX, TLSideY, 0), new Position(TLTopX, TLTopY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }

                        break;

                    case PlateEndType.EndRoundOnCut:
                        // A positive X offset adds a line from the left edge rightward to the arc.
                        // The arc about (X, length - Y) is turned by 3π/2 + Beta and ends on the
                        // top point or on the vertical line that follows.
                        if (cb[i].CornerX > 0)
                        {
                            simpleLine = new Line3d(new Position(TLSideX, TLSideY, 0), new Position(TLSideX + cb[i].CornerX, TLSideY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }

                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Rotate(3 * Math.PI / 2 + cb[i].Beta, new Vector(0, 0, 1));
                        e1.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(cb[i].CornerX, plate.length1 - cb[i].CornerY, 0));
                        e1.Transform(rMatrix);
                        Curves.Add(e1);
                        nPts1++;

                        if (cb[i].CornerY > 0)
                        {
                            simpleLine = new Line3d(new Position(TLTopX, TLTopY - cb[i].CornerY, 0), new Position(TLTopX, TLTopY, 0));
                            Curves.Add(simpleLine);
                            nPts1++;
                        }
                        break;

                    case PlateEndType.EndRoundOnRadius:
                        SG3d = new SymbolGeometryHelper();
                        SG3d.ActivePosition = new Position(0, 0, 0);
                        SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        e1 = SG3d.CreateArc(null, cb[i].CornerRad, Math.PI / 2 - cb[i].Alpha - cb[i].Beta); // create from circle origin
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        // Turned by π/2 + Beta about (R + X, length - R - Y), the rounding joins
                        // the left-edge side point and the top point.
                        rMatrix.Rotate(Math.PI / 2 + cb[i].Beta, new Vector(0, 0, 1));
                        e1.Transform(rMatrix);
                        rMatrix = new Matrix4X4();
                        rMatrix.SetIdentity();
                        rMatrix.Translate(new Vector(cb[i].CornerRad + cb[i].CornerX, plate.length1 - (cb[i].CornerRad + cb[i].CornerY), 0));
                        e1.Transform(rMatrix);
                        Curves.Add(e1);
                        nPts1++;
                        break;
                }

                // top edge, with curved end if there is one
                if (plate.curvedEndRad > 0)
                {
                    // The top edge is drawn last, closing the loop at the top right top point.
                    // With a curved end it is split into an optional line to X3, the arc, and an
                    // optional line from X4. A line is omitted when its end already meets the
                    // corner point.
                    if (System.Math.Abs(X3 - TLTopX) >= 1e-06)
                    {
                        // connect the top left corner to the start of the arc
                        simpleLine = new Line3d(new Position(TLTopX, TLTopY, 0), new Position(X3, TLTopY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                    }
                    SG3d = new SymbolGeometryHelper();
                    SG3d.ActivePosition = new Position(0, 0, 0);
                    SG3d.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    // The arc sweeps 2 × PI and is rotated by 3π/2 - PI, so it is centred on
                    // straight down. Moved to the arc centre, its ends land on (X3, length) and
                    // (X4, length). In the earlier example it spans from 7π/6 to 11π/6.
                    e2 = SG3d.CreateArc(null, plate.curvedEndRad, 2 * PI);
                    rMatrix = new Matrix4X4();
                    rMatrix.SetIdentity();
                    rMatrix.Rotate(3 * Math.PI / 2 - PI, new Vector(0, 0, 1));
                    e2.Transform(rMatrix);
                    rMatrix = new Matrix4X4();
                    rMatrix.SetIdentity();
                    // The centre is taken from the middle of the top edge: the X offset moves it
                    // sideways and the Y offset moves it up from the edge.
                    rMatrix.Translate(new Vector(plate.width1 / 2 + plate.curvedEndX, plate.length1 + plate.curvedEndY, 0));
                    e2.Transform(rMatrix);
                    Curves.Add(e2);
                    nPts1++;

                    if (System.Math.Abs(X4 - TRTopX) >= 1e-06)
                    {
                        // connect the end of the arc to the top right corner
                        simpleLine = new Line3d(new Position(X4, TRTopY, 0), new Position(TRTopX, TRTopY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                    }
                }
                else
                {
                    // Without a curved end the top edge is one line, skipped if the two top points
                    // coincide.
                    if (System.Math.Abs(TLTopX - TRTopX) >= 1e-06)
                    {
                        simpleLine = new Line3d(new Position(TLTopX, TLTopY, 0), new Position(TRTopX, TRTopY, 0));
                        Curves.Add(simpleLine);
                        nPts1++;
                    }
                }
                // remove 1 for the overlap final point being the same as the first
                nPts1--;

                // check out number of points generated against the number of points required
                if (nPts1 != nPts2) todoMsg.Append("iCount of " + nPts1 + " doesn't match nPts of " + nPts2);

                // The closing point equals the first, hence the decrement above. Any mismatch with
                // the predicted count adds an unlocalized note to the warning text. The combined
                // text becomes a warning here, but any hole error set below replaces it, since
                // each assignment overwrites the previous message.
                if (todoMsg.Length > 0)
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, todoMsg.ToString());

                // The ordered curves become one closed string, used either as the outer boundary
                // of holed planes or as the profile of a projection.
                ComplexString3d complexCurve = new ComplexString3d(Curves);
                // A hole is made only for a positive diameter; a zero or negative one gives a
                // plain projected plate.
                if (plate.Hole1Diameter > 0)
                {
                    // These checks set an error message but do not stop the hole from being built.
                    // When several fail, the message left is the last one assigned.
                    if (plate.Hole1HInset + plate.Hole1Diameter / 2 >= plate.width1)
                    {
                        base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                            SmartPartLocalizer.GetString(444,
                            "Error in Hole1HInset input of plate with hole"));
                    }
                    if (plate.Hole1VInset + plate.Hole1Diameter / 2 >= plate.length1)
                    {
                        base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                            SmartPartLocalizer.GetString(445,
                            "Error in Hole1VInset input of plate with hole"));
                    }
                    if (plate.Hole1Diameter >= plate.width1)
                    {
                        base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                            SmartPartLocalizer.GetString(446,
                            "Error in Hole1Diameter input of plate with hole"));
                    }
                    SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                    List<ComplexString3d> list = new List<ComplexString3d>();
                    list.Add(complexCurve);
                    // The hole centre is the plate centre moved by the two insets, so insets of 0
                    // put it in the middle. A 100 by 200 plate with HInset 10 and VInset 0 gives a
                    // centre at (60, 100).
                    Circle3d circle = new Circle3d(new Position(plate.Hole1HInset + plate.width1 / 2, plate.Hole1VInset + plate.length1 / 2, 0), new Vector(0, 0, 1), plate.Hole1Diameter / 2);
                    Collection<ICurve> circleCurve = new Collection<ICurve>();
                    circleCurve.Add(circle);
                    // The hole circle is wrapped as its own string so it can sit in the list next
                    // to the outline.
                    ComplexString3d holeCurve = new ComplexString3d(circleCurve);
                    // the plane is the perimeter of the plate with the circle as hole
                    list.Add(holeCurve);

                    // The outline string is first in the list and the hole string second. Both
                    // planes are built from the same list, so they share the outline and hole, and
                    // each becomes one face of the plate.
                    Plane3d plane1 = geomHelper.CreatePlaneWithHoles(null, list);
                    Plane3d plane2 = geomHelper.CreatePlaneWithHoles(null, list);
                    plane1.Transform(matrix);
                    // Outputs are named by suffixing outputName, so the holed plate produces four
                    // outputs and the plain plate produces a single output.
                    outputs.Add(outputName + "Plane1", plane1);
                    Vector normal = new Vector();
                    // The normal is read after placement, so the thickness offset follows the
                    // placed orientation of the first face.
                    normal = plane1.Normal;

                    //the second plane is moved by the thickness against the normal of the first one
                    if (normal != null)
                    {
                        // The matrix is given a further translation of minus thickness times the
                        // normal before it places plane2. Without a normal, plane2 uses the matrix
                        // unchanged and coincides with plane1.
                        matrix.Translate(new Vector(-plate.thickness1 * normal.X, -plate.thickness1 * normal.Y, -plate.thickness1 * normal.Z));
                    }
                    plane2.Transform(matrix);
                    outputs.Add(outputName + "Plane2", plane2);

                    Collection<ComplexString3d> face1 = new Collection<ComplexString3d>();
                    // Each face's boundaries are read back, and entries 1 and 0 of one face are
                    // paired with the same entries of the other. Both are indexed directly, so
                    // each face is expected to hold at least two boundaries.
                    plane1.GetBoundaries(out face1);
                    ICurve face1Curve1 = null, face1Curve2 = null, face2Curve1 = null, face2Curve2 = null;
                    if (face1 != null)
                    {
                        face1Curve1 = face1[1];
                        face1Curve2 = face1[0];
                    }
                    Collection<ComplexString3d> face2 = new Collection<ComplexString3d>();
                    plane2.GetBoundaries(out face2);
                    if (face2 != null)
                    {
                        face2Curve1 = face2[1];
                        face2Curve2 = face2[0];
                    }
                    // Each ruled surface spans between matching boundaries of the two faces,
                    // forming the side wall of one boundary. Together with the two planes they
                    // enclose the plate around both the outline and the hole.
                    Ruled3d ruleFace = new Ruled3d(face2Curve1, face1Curve1, false);
                    Ruled3d ruleFace1 = new Ruled3d(face2Curve2, face1Curve2, false);
                    outputs.Add(outputName + "rule3d", ruleFace);
                    outputs.Add(outputName + "rule3d1", ruleFace1);
                }
                else
                {
                    // without hole the plate is a projection of the outline
                    Projection3d projection = new Projection3d(complexCurve, new Vector(0, 0, 1),
                            plate.thickness1, true);
                    // The outline is swept along local Z by the thickness, then the whole solid is
                    // placed by the caller's matrix and added under the plain output name.
                    projection.Transform(matrix);
                    outputs.Add(outputName, projection);
                }
            }
            catch
            {
                // Exceptions are swallowed. An error is recorded only when no message is set yet,
                // so an exception after a warning or a hole error leaves that earlier message in
                // place.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                        SmartPartLocalizer.GetString(443,
                        "Error in AddPlateShapewithHole"));
                }
            }
        }

    }
}
