using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Support.Middle;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Structure.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
      public partial class SmartPartComponentDefinition
    {
        /// <summary>
        /// This method has the protection saddle symbol logic added
        /// </summary>
        public void AddProtectSaddle(ProtectSaddleInputs protectSaddle, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            // Any exception thrown while building the geometry is caught below, so the caller
            // never sees it; outputs added before the failure stay in the dictionary.
            try
            {
                // Holds the curves of one closed cross-section in the order they are added;
                // ComplexString3d later chains them, so each branch must add edges that meet end
                // to end.
                Collection<ICurve> saddle = new Collection<ICurve>();
                StringBuilder messageBuilder = new StringBuilder();
                // The helper and matrix are created again before each arc, so no orientation or
                // transform carries over from one arc to the next.
                SymbolGeometryHelper currSGHelper;
                Matrix4X4 currMatrix;
                Vector vector;

                int numberOfPoints;
                // Mode flags: exactly one of specialProfile, hollowRectPipe, compressionpad or
                // whitbybrace is set by the chain below, or none if the inputs fit no mode.
                bool staggeredStiffener = false;
                bool compressionpad = false;
                bool whitbybrace = false;
                bool specialProfile = false;
                bool hollowRectPipe = false;

                // All angles are in radians because they go straight into Math.Sin, Math.Cos and
                // Math.Tan; they are measured from the vertical through the pipe center, with
                // angle1 on the +Y side and angle2 mirrored to the -Y side.
                double angle1 = protectSaddle.Angle1;
                double angle2 = protectSaddle.Angle2;
                double angle3 = protectSaddle.Angle3;
                double angle4 = protectSaddle.Angle4;
                double width1 = protectSaddle.Width1;
                double width2 = protectSaddle.Width2;
                double width3 = protectSaddle.Width3;
                double width4 = protectSaddle.Width4;
                // geometricRadius is the outer radius of the saddle shell; the inner face of the
                // shell lies at geometricRadius - Thickness1.
                double geometricRadius = protectSaddle.Radius1;
                double length2 = protectSaddle.Length2;
                // Starting the profile at -Length1/2 and extruding by Length1 centers the solid on
                // the origin along X, from -Length1/2 to +Length1/2.
                double offsetForSpineCurve = -protectSaddle.Length1 / 2;

                // When Radius1 is not given, the shell is wrapped directly over the pipe and both
                // thicknesses; for example PipeOD 200, Thickness1 10 and Thickness2 5 give 100 +
                // 10 + 5 = 115.
                if (geometricRadius == 0)
                    geometricRadius = protectSaddle.PipeOD / 2 + protectSaddle.Thickness1 + protectSaddle.Thickness2;

                // Only the Y and Z fields of these points are set and read; every branch below
                // assigns each one it later uses before drawing.
                CoordinatesInputs point1, point2, point3, point4, point5, point6, point7, point8, point9, point10,
                         point11, point12, point13, point14, point15, point16;
                double fillet1, fillet2, beta1;
                // Sweep limits for the arcs: thetaOuterInner is on the inner shell face,
                // thetaOutOfRods on the outer shell face, and thetaRod at the outer edge of a side
                // plate on the inner face.
                double thetaOuterInner1, thetaOuterInner2, thetaOutOfRods1, thetaOutOfRods2, thetaRod1, thetaRod2;
                CoordinatesInputs point17, point18, point19, point20, point21, point22, point23, point24;
                // The corrections widen the flat-face points of the hollow rectangular profile by
                // half a plate thickness measured horizontally, since the plate is inclined at the
                // given angle.
                double correction1, correction2;

                //if width1,width2,width3 and width4 are zero - providing trapezoidal profile
                if (width1 + width2 + width3 + width4 == 0)
                {
                    // Trapezoidal mode is chosen first, so it wins regardless of the heights; its
                    // shape is driven only by angles, with angle2 and angle4 copied from angle1
                    // and angle3 when not given.
                    specialProfile = true;
                    // A third angle beyond the first means the stiffeners are staggered outward,
                    // which adds the angle3/angle4 arcs and ties to the profile.
                    if (angle3 > angle1)
                        staggeredStiffener = true;
                    if (angle2 <= 0)
                        angle2 = angle1;
                    if (angle4 <= 0)
                        angle4 = angle3;
                }
                else if (!specialProfile && protectSaddle.Height1 == 0 && protectSaddle.Height3 == 0)
                {
                    // Hollow rectangular mode applies when neither Height1 nor Height3 is set; it
                    // is drawn with flat faces whose corners come from tangents of the angles.
                    hollowRectPipe = true;
                    // Staggered only when both outer widths exceed both inner widths on their own
                    // sides.
                    if (width3 > width1 && width4 > width2)
                        staggeredStiffener = true;
                    if (width2 <= 0)
                        width2 = width1;
                    
                    // A missing angle is derived from the width so the plate meets the flat face
                    // at that width; for example width1 = 115 with geometricRadius 115 gives
                    // atan(1) = π/4.
                    if (angle1 <= 0)
                        angle1 = Math.Atan(width1 / geometricRadius);
                    if (angle2 <= 0)
                        angle2 = Math.Atan(width2 / geometricRadius);
                }
                else if (protectSaddle.Height1 > 0)
                {
                    // A positive Height1 selects the compression pad, a block hanging below the
                    // shell from the pipe contact arc to a flat base.
                    compressionpad = true;

                    // The -Y side copies the +Y side when it is not given, giving a symmetric pad.
                    if (angle2 <= 0)
                        angle2 = angle1;
                    if ((width2 <= 0))
                        width2 = width1;

                    // width1 is checked only after width2 may have copied it, so a zero width1
                    // leaves both sides at zero and raises this warning.
                    if (width1 == 0)
                        messageBuilder.Append(SmartPartLocalizer.GetString(104, "Width1 is required"));
                    // A footing height with no footing length makes the footing run the full
                    // saddle length.
                    if (protectSaddle.Height2 > 0 && length2 == 0)
                        length2 = protectSaddle.Length1;
                }
                else if (protectSaddle.Height3 > 0)
                    whitbybrace = true;
                else
                    messageBuilder.Append(SmartPartLocalizer.GetString(203, "Required inputs are  missing"));

                // These checks only append warnings; the geometry below is still attempted
                // whatever the inputs are.
                if (protectSaddle.PipeOD <= 0)
                    messageBuilder.Append(SmartPartLocalizer.GetString(204, "PipeOD is required"));
                
                if (protectSaddle.Thickness1 <= 0)
                    messageBuilder.Append(SmartPartLocalizer.GetString(108, "Thickness1 is required"));
                 
                if (protectSaddle.Length1 <= 0)
                    messageBuilder.Append(SmartPartLocalizer.GetString(144, "Length1 is required"));
                
                // This warning can only fire when Thickness1 is non-positive and the radius
                // defaulting above also gave a non-positive value.
                if ((protectSaddle.Thickness1 <= 0 && geometricRadius <= 0))
                    messageBuilder.Append(SmartPartLocalizer.GetString(205, "Either Thickness1 or Radius1 should be defined"));
               
                // The brace mode works from widths alone, so Angle1 is not required there.
                if (angle1 <= 0 && !whitbybrace)
                    messageBuilder.Append(SmartPartLocalizer.GetString(206, "Angle1 is required"));
                
                // The warnings are joined as they were appended into one warning entry; if the
                // catch block runs later, it keeps this warning instead of the error message.
                if (messageBuilder.Length > 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeWarning, messageBuilder.ToString());

                // Half the thickness divided by the cosine gives the horizontal half-width of a
                // plate inclined at that angle; for example Thickness1 10 at π/3 gives 5 / 0.5 =
                // 10.
                correction1 = (protectSaddle.Thickness1 / 2 / (Math.Cos(angle2)));
                correction2 = (protectSaddle.Thickness1 / 2 / (Math.Cos(angle1)));

                // ToEdge = 1 puts each side plate's outer face exactly at the given angle with the
                // plate lying inward; any other value centers the plate on the angle.
                if (protectSaddle.ToEdge == 1)
                {
                    // fillet1 is half the plate thickness as an angle on the pipe surface, found
                    // as arc length over radius; for example Thickness1 10 on PipeOD 200 gives 5 /
                    // 100 = 0.05 rad.
                    fillet1 = protectSaddle.Thickness1 / 2 / ((protectSaddle.PipeOD / 2));
                    // fillet2 and beta1 are the same half-thickness angle on the outer shell
                    // radius and on the inner shell face; with radius 115 and thickness 10, beta1
                    // = asin(5 / 105) ≈ 0.0476 rad.
                    fillet2 = Math.Asin(protectSaddle.Thickness1 / 2 / (geometricRadius));
                    beta1 = Math.Asin(protectSaddle.Thickness1 / 2 / ((geometricRadius) - protectSaddle.Thickness1));
                    // Point1 and point2 are the two sides of the plate where it touches the pipe;
                    // here point2 sits at angle1 and point1 a full thickness (two fillet1) inside
                    // it.
                    point1.Y = (Math.Sin(angle1 - fillet1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point1.Z = (Math.Cos(angle1 - fillet1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point2.Y = (Math.Sin(angle1) * ((protectSaddle.PipeOD / 2)));
                    point2.Z = (Math.Cos(angle1) * ((protectSaddle.PipeOD / 2)));
                    // Point9 is where angle1 meets the outer shell radius, and point10 is where
                    // the inner side of the plate meets the inner shell face, two beta1 inside
                    // angle1.
                    point9.Y = (Math.Sin(angle1) * (geometricRadius));
                    point9.Z = (Math.Cos(angle1) * (geometricRadius));

                    // The plate runs from point1 on the pipe out to point10 on the inner shell
                    // face, giving a radial plate of thickness Thickness1.
                    point10.Y = Math.Sin(angle1 - beta1 - beta1) * (geometricRadius - protectSaddle.Thickness1);
                    point10.Z = Math.Cos(angle1 - beta1 - beta1) * (geometricRadius - protectSaddle.Thickness1);

                    // The angle2 plate mirrors the angle1 plate; its points are later negated in Y
                    // to place it on the -Y side.
                    point4.Y = (Math.Sin(angle2 - fillet1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point4.Z = (Math.Cos(angle2 - fillet1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point3.Y = (Math.Sin(angle2) * ((protectSaddle.PipeOD / 2)));
                    point3.Z = (Math.Cos(angle2) * ((protectSaddle.PipeOD / 2)));
                    point11.Y = (Math.Sin(angle2) * (geometricRadius));
                    point11.Z = (Math.Cos(angle2) * (geometricRadius));

                    point12.Y = Math.Sin(angle2 - beta1 - beta1) * (geometricRadius - protectSaddle.Thickness1);
                    point12.Z = Math.Cos(angle2 - beta1 - beta1) * (geometricRadius - protectSaddle.Thickness1);

                    // Point6 and point5 bound half of the central stiffener under the pipe: point6
                    // on the pipe surface and point5 on the inner shell face, each half a
                    // thickness off the vertical.
                    point6.Y = Math.Sin(fillet1) * ((protectSaddle.PipeOD / 2));
                    point6.Z = Math.Cos(fillet1) * ((protectSaddle.PipeOD / 2));

                    point5.Y = (Math.Sin(beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    point5.Z = (Math.Cos(beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    //these are outer + inner points
                    point7.Y = (Math.Sin(angle1) * ((geometricRadius) - protectSaddle.Thickness1));
                    point7.Z = (Math.Cos(angle1) * ((geometricRadius) - protectSaddle.Thickness1));

                    // Point13 to point16 are the inner and outer shell points at the stagger
                    // angles angle3 and angle4.
                    point13.Y = (Math.Sin(angle3) * ((geometricRadius) - protectSaddle.Thickness1));
                    point13.Z = (Math.Cos(angle3) * ((geometricRadius) - protectSaddle.Thickness1));
                    //end of part-1
                    //part-2
                    //these points must be selected 1 by 1 no need to select two points and make a difference
                    point16.Y = (Math.Sin(angle3) * ((geometricRadius)));
                    point16.Z = (Math.Cos(angle3) * ((geometricRadius)));

                    point8.Y = (Math.Sin(angle2) * ((geometricRadius) - protectSaddle.Thickness1));
                    point8.Z = (Math.Cos(angle2) * ((geometricRadius) - protectSaddle.Thickness1));

                    point14.Y = (Math.Sin(angle4) * ((geometricRadius) - protectSaddle.Thickness1));
                    point14.Z = (Math.Cos(angle4) * ((geometricRadius) - protectSaddle.Thickness1));

                    point15.Y = (Math.Sin(angle4) * ((geometricRadius)));
                    point15.Z = (Math.Cos(angle4) * ((geometricRadius)));

                    // With flush plates, the inner arc starts two beta1 inside each angle, where
                    // the plate's inner face meets the shell.
                    thetaOuterInner1 = angle1 - beta1 - beta1;
                    thetaOuterInner2 = angle2 - beta1 - beta1;

                    // With flush plates, the outer shell arc and the rod edges end exactly at the
                    // given angles.
                    thetaOutOfRods1 = angle1;
                    thetaOutOfRods2 = angle2;
                    thetaRod1 = angle1;
                    thetaRod2 = angle2;


                    // Point17 to point22 are the corners of the hollow rectangular profile: Y is
                    // tan(angle) times the depth of a flat face, at depth R for the outer face and
                    // R - Thickness1 for the inner face.
                    point17.Y = Math.Tan(angle2) * (geometricRadius);
                    
                    // On the inner face, the flush plate's inner side is a full plate width (two
                    // corrections) inside the tangent point.
                    point18.Y = Math.Tan(angle2) * (geometricRadius - protectSaddle.Thickness1) - correction1 - correction1;

                    point17.Z = geometricRadius;
                    point18.Z = geometricRadius - protectSaddle.Thickness1;

                    point19.Y = Math.Tan(angle1) * (geometricRadius);
                    point20.Y = Math.Tan(angle1) * (geometricRadius - protectSaddle.Thickness1) - correction2 - correction2;

                    point19.Z = geometricRadius;
                    point20.Z = geometricRadius - protectSaddle.Thickness1;

                    // Point21 and point22 are the inner-face tangent points with no correction,
                    // used by the staggered ties of the hollow rectangular profile.
                    point21.Y = Math.Tan(angle1) * (geometricRadius - protectSaddle.Thickness1);
                    point22.Y = Math.Tan(angle2) * (geometricRadius - protectSaddle.Thickness1);

                    //end of geometric construction part-2 
                }
                #region Simple trom configuration
                else
                {
                    // Centered-plate case: the same construction as above, with each plate
                    // straddling its angle by half a thickness on either side.
                    fillet1 = protectSaddle.Thickness1 / 2 / ((protectSaddle.PipeOD / 2));
                    fillet2 = Math.Asin(protectSaddle.Thickness1 / 2 / (geometricRadius));
                    beta1 = Math.Asin(protectSaddle.Thickness1 / 2 / ((geometricRadius) - protectSaddle.Thickness1));
                    // Point1 is half a thickness inside angle1 and point2 half a thickness outside
                    // it, so the plate is centered on angle1.
                    point1.Y = (Math.Sin(angle1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point1.Z = (Math.Cos(angle1 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point2.Y = (Math.Sin(angle1 + fillet1) * ((protectSaddle.PipeOD / 2)));
                    point2.Z = (Math.Cos(angle1 + fillet1) * ((protectSaddle.PipeOD / 2)));
                    // The outer shell point lies fillet2 beyond angle1, matching the plate's outer
                    // face at the outer radius.
                    point9.Y = (Math.Sin(angle1 + fillet2) * (geometricRadius));
                    point9.Z = (Math.Cos(angle1 + fillet2) * (geometricRadius));

                    // Point10 is half a thickness inside angle1 on the inner face, where the
                    // plate's inner side meets the shell.
                    point10.Y = Math.Sin(angle1 - beta1) * (geometricRadius - protectSaddle.Thickness1);
                    point10.Z = Math.Cos(angle1 - beta1) * (geometricRadius - protectSaddle.Thickness1);

                    point4.Y = (Math.Sin(angle2 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point4.Z = (Math.Cos(angle2 - fillet1) * ((protectSaddle.PipeOD / 2)));
                    point3.Y = (Math.Sin(angle2 + fillet1) * ((protectSaddle.PipeOD / 2)));
                    point3.Z = (Math.Cos(angle2 + fillet1) * ((protectSaddle.PipeOD / 2)));
                    point11.Y = (Math.Sin(angle2 + fillet2) * (geometricRadius));
                    point11.Z = (Math.Cos(angle2 + fillet2) * (geometricRadius));

                    point12.Y = Math.Sin(angle2 - beta1) * (geometricRadius - protectSaddle.Thickness1);
                    point12.Z = Math.Cos(angle2 - beta1) * (geometricRadius - protectSaddle.Thickness1);

                    point6.Y = Math.Sin(fillet1) * ((protectSaddle.PipeOD / 2));
                    point6.Z = Math.Cos(fillet1) * ((protectSaddle.PipeOD / 2));

                    point5.Y = (Math.Sin(beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    point5.Z = (Math.Cos(beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    //these are outer + inner points
                    point7.Y = (Math.Sin(angle1 + beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    point7.Z = (Math.Cos(angle1 + beta1) * ((geometricRadius) - protectSaddle.Thickness1));

                    point13.Y = (Math.Sin(angle3) * ((geometricRadius) - protectSaddle.Thickness1));
                    point13.Z = (Math.Cos(angle3) * ((geometricRadius) - protectSaddle.Thickness1));
                    //end of part-1
                    //part-2
                    //these points must be selected 1 by 1 no need to select two points and make a difference
                    point16.Y = (Math.Sin(angle3) * ((geometricRadius)));
                    point16.Z = (Math.Cos(angle3) * ((geometricRadius)));

                    point8.Y = (Math.Sin(angle2 + beta1) * ((geometricRadius) - protectSaddle.Thickness1));
                    point8.Z = (Math.Cos(angle2 + beta1) * ((geometricRadius) - protectSaddle.Thickness1));

                    point14.Y = (Math.Sin(angle4) * ((geometricRadius) - protectSaddle.Thickness1));
                    point14.Z = (Math.Cos(angle4) * ((geometricRadius) - protectSaddle.Thickness1));

                    point15.Y = (Math.Sin(angle4) * ((geometricRadius)));
                    point15.Z = (Math.Cos(angle4) * ((geometricRadius)));

                    // The inner shell arc stops half a thickness inside each angle, at the plate's
                    // inner side.
                    thetaOuterInner1 = angle1 - beta1;
                    thetaOuterInner2 = angle2 - beta1;

                    // The outer shell arc spans out to the plate's outer face at the outer radius;
                    // thetaRod is the same edge on the inner face, used as a stagger arc limit.
                    thetaOutOfRods1 = angle1 + fillet2;
                    thetaOutOfRods2 = angle2 + fillet2;
                    thetaRod1 = angle1 + beta1;
                    thetaRod2 = angle2 + beta1;

                    // Centered plates on the flat faces: the outer corner gains one correction and
                    // the inner corner loses one, so the plate straddles the tangent line.
                    point17.Y = Math.Tan(angle2) * (geometricRadius) + correction1;
                    point18.Y = Math.Tan(angle2) * (geometricRadius - protectSaddle.Thickness1) - correction1;

                    point17.Z = geometricRadius;
                    point18.Z = geometricRadius - protectSaddle.Thickness1;

                    point19.Y = Math.Tan(angle1) * (geometricRadius) + correction2;
                    point20.Y = Math.Tan(angle1) * (geometricRadius - protectSaddle.Thickness1) - correction2;

                    point19.Z = geometricRadius;
                    point20.Z = geometricRadius - protectSaddle.Thickness1;

                    // The inner-face points gain one correction, giving the plate's outer side on
                    // the inner face.
                    point21.Y = Math.Tan(angle1) * (geometricRadius - protectSaddle.Thickness1) + correction2;
                    point22.Y = Math.Tan(angle2) * (geometricRadius - protectSaddle.Thickness1) + correction1;
                }
               #endregion


                #region "Create Profile"

                numberOfPoints = 4;

                if (protectSaddle.InclStiffener == 1)
                    numberOfPoints += 5;
                else
                    numberOfPoints++;

                if (staggeredStiffener)
                    numberOfPoints += 7;
                else
                    numberOfPoints += 3;

                // Profile order for the trapezoid: the angle1 plate, the inner shell face (split
                // by the stiffener or not), the angle2 plate, then the outer shell closing the
                // loop, either directly or through the staggered stiffeners.
                if (specialProfile)
                {
                    // Plate on the +Y side: its pipe-contact edge and then its inner side up to
                    // the shell; Z is negated so the saddle lies below the pipe axis.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, point1.Y, -point1.Z), new Position(offsetForSpineCurve, point2.Y, -point2.Z)));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, point1.Y, -point1.Z), new Position(offsetForSpineCurve, point10.Y, -point10.Z)));

                    // InclStiffener = 1 splits the inner shell arc at the vertical and inserts a
                    // central web down to the pipe; any other value draws one unbroken inner arc.
                    if (protectSaddle.InclStiffener == 1)
                    {
                        // Each arc is built the same way: the helper makes an arc of the given
                        // radius and sweep, a rotation about Z sets its start angle, and the
                        // quarter turn about Y, half turn about Z and translation to the spine
                        // offset carry it into the profile plane.
                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        // Starting at -thetaOuterInner1 after rotation makes this arc run from the
                        // angle1 plate's inner side toward the central web.
                        currMatrix.Rotate(-thetaOuterInner1, new Vector(0, 0, 1));

                        // The sweep is thetaOuterInner1 - beta1, so the arc stops half a thickness
                        // short of the vertical, at point5 beside the web.
                        Arc3d arc1 = currSGHelper.CreateArc(null, geometricRadius - protectSaddle.Thickness1, -beta1 + thetaOuterInner1);
                        arc1.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc1.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc1.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc1.Transform(currMatrix);
                        saddle.Add(arc1);

                        // The web is drawn as its +Y side down to the pipe, its bottom across the
                        // pipe surface between ±point6, then its -Y side back up.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point5.Y, -point5.Z), new Position(offsetForSpineCurve, point6.Y, -point6.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point6.Y, -point6.Z), new Position(offsetForSpineCurve, point6.Y, -point6.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point5.Y, -point5.Z), new Position(offsetForSpineCurve, -point6.Y, -point6.Z)));

                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(beta1, new Vector(0, 0, 1));
                        // The second half of the inner arc starts at beta1 and sweeps
                        // thetaOuterInner2 - beta1, running from the web's -Y side to the angle2
                        // plate.
                        Arc3d arcForp5p6 = currSGHelper.CreateArc(null, geometricRadius - protectSaddle.Thickness1, thetaOuterInner2 - beta1);
                        arcForp5p6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arcForp5p6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arcForp5p6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arcForp5p6.Transform(currMatrix);
                        saddle.Add(arcForp5p6);
                    }
                    else
                    {
                        // Without a stiffener, the inner arc runs unbroken from the angle1 plate
                        // to the angle2 plate, a sweep of thetaOuterInner1 + thetaOuterInner2.
                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(-thetaOuterInner1, new Vector(0, 0, 1));

                        // For example, in the centered case with angle1 = angle2 = 0.8 and beta1 =
                        // 0.05, the sweep is 0.75 + 0.75 = 1.5 rad.
                        Arc3d arc2 = currSGHelper.CreateArc(null, geometricRadius - protectSaddle.Thickness1, thetaOuterInner2 + thetaOuterInner1);
                        arc2.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc2.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc2.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc2.Transform(currMatrix);
                        saddle.Add(arc2);
                    }

                    // The angle2 plate mirrors the angle1 plate: its inner side to the shell and
                    // its pipe-contact edge, with Y negated to place it on the -Y side.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point4.Y, -point4.Z), new Position(offsetForSpineCurve, -point12.Y, -point12.Z)));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point4.Y, -point4.Z), new Position(offsetForSpineCurve, -point3.Y, -point3.Z)));

                    // The staggered outer boundary goes from the angle1 plate out along the inner
                    // face to angle3, up to the outer radius, across to angle4, down, back along
                    // the inner face to the angle2 plate, and up its outer side.
                    if (staggeredStiffener)
                    {
                        // The angle1 plate's outer side runs from the pipe to the inner shell face
                        // at point7.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point2.Y, -point2.Z), new Position(offsetForSpineCurve, point7.Y, -point7.Z)));

                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(-angle3, new Vector(0, 0, 1));
                        // The sweep angle3 - thetaRod1 after rotating by -angle3 covers the inner
                        // face from the stagger angle back to the plate edge.
                        Arc3d arc3 = currSGHelper.CreateArc(null, geometricRadius - protectSaddle.Thickness1, -thetaRod1 + angle3);
                        arc3.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc3.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc3.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc3.Transform(currMatrix);
                        saddle.Add(arc3);

                        // A radial edge at angle3 joins the inner face to the outer shell.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point13.Y, -point13.Z), new Position(offsetForSpineCurve, point16.Y, -point16.Z)));

                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(-angle3, new Vector(0, 0, 1));
                        // The outer arc spans from angle3 on the +Y side to angle4 on the -Y side,
                        // a sweep of angle3 + angle4.
                        Arc3d arc4 = currSGHelper.CreateArc(null, geometricRadius, angle4 + angle3);
                        arc4.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc4.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc4.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc4.Transform(currMatrix);
                        saddle.Add(arc4);

                        // The radial edge at angle4 on the -Y side returns from the outer shell to
                        // the inner face.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point14.Y, -point14.Z), new Position(offsetForSpineCurve, -point15.Y, -point15.Z)));

                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(thetaRod2, new Vector(0, 0, 1));

                        // This arc starts at thetaRod2 and sweeps angle4 - thetaRod2, covering the
                        // inner face between the angle2 plate and the stagger angle.
                        Arc3d arc5 = currSGHelper.CreateArc(null, geometricRadius - protectSaddle.Thickness1, angle4 - thetaRod2);
                        arc5.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc5.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc5.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc5.Transform(currMatrix);
                        saddle.Add(arc5);

                        // The angle2 plate's outer side from the pipe to the inner face closes the
                        // staggered loop.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point3.Y, -point3.Z), new Position(offsetForSpineCurve, -point8.Y, -point8.Z)));
                    }
                    else
                    {
                        // Without staggering, the plates run straight out to the outer shell and
                        // one outer arc closes the profile.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point2.Y, -point2.Z), new Position(offsetForSpineCurve, point9.Y, -point9.Z)));

                        currSGHelper = new SymbolGeometryHelper();
                        currSGHelper.ActivePosition = new Position(0, 0, 0);
                        currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(-thetaOutOfRods1, new Vector(0, 0, 1));
                        // The outer shell arc spans thetaOutOfRods1 on the +Y side to
                        // thetaOutOfRods2 on the -Y side.
                        Arc3d arc6 = currSGHelper.CreateArc(null, geometricRadius, thetaOutOfRods2 + thetaOutOfRods1);
                        arc6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                        arc6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                        arc6.Transform(currMatrix);
                        currMatrix = new Matrix4X4();
                        currMatrix.SetIdentity();
                        currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                        arc6.Transform(currMatrix);
                        saddle.Add(arc6);

                        // The angle2 plate's outer side from the pipe to the outer shell closes
                        // the loop at the arc's far end.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point3.Y, -point3.Z), new Position(offsetForSpineCurve, -point11.Y, -point11.Z)));
                    }

                    // The extrusion runs along +X by Length1 from the profile at -Length1/2, and
                    // the true flag is passed so the projection is built as a capped solid.
                    vector = new Vector(protectSaddle.Length1, 0, 0);
                    Projection3d saddleAlongX = new Projection3d(new ComplexString3d(saddle), vector, vector.Length, true);
                    // The caller's matrix is applied last, so every coordinate above is local to
                    // the saddle with the pipe axis along X.
                    saddleAlongX.Transform(matrix);

                    // A duplicate key for the same outputName cannot arise here because only one
                    // profile branch runs per call, but a second call with the same outputName
                    // would add the same key again.
                    outputs.Add(outputName + "PRTSADDLE", saddleAlongX);
                }
                else if (hollowRectPipe)
                {
                    // The hollow rectangular profile keeps the same plates as the trapezoid but
                    // replaces the shell arcs with flat faces at depths R - Thickness1 (inner) and
                    // R (outer).
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point4.Y, -point4.Z), new Position(offsetForSpineCurve, -point3.Y, -point3.Z)));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, point1.Y, -point1.Z), new Position(offsetForSpineCurve, point2.Y, -point2.Z)));
                    // The side plates run from the pipe to the inner flat face at the tangent
                    // corners point20 and point18.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, point1.Y, -point1.Z), new Position(offsetForSpineCurve, point20.Y, -point20.Z)));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point4.Y, -point4.Z), new Position(offsetForSpineCurve, -point18.Y, -point18.Z)));

                    // With a stiffener, the inner flat face is split by a central web down to the
                    // pipe, using the same point5/point6 web as the trapezoid but with its top on
                    // the flat face.
                    if (protectSaddle.InclStiffener == 1)
                    {
                        // The inner face runs from the angle1 plate to half a thickness right of
                        // the center line, where the web begins.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point20.Y, -point20.Z), new Position(offsetForSpineCurve, protectSaddle.Thickness1 / 2, -point18.Z)));
                        // The web's sides drop from the flat inner face at depth R - Thickness1 to
                        // the pipe surface at ±point6.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point5.Y, -(geometricRadius - protectSaddle.Thickness1)), new Position(offsetForSpineCurve, point6.Y, -point6.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point6.Y, -point6.Z), new Position(offsetForSpineCurve, point6.Y, -point6.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point5.Y, -(geometricRadius - protectSaddle.Thickness1)), new Position(offsetForSpineCurve, -point6.Y, -point6.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -protectSaddle.Thickness1 / 2, -point20.Z), new Position(offsetForSpineCurve, -point18.Y, -point18.Z)));
                    }
                    else
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point20.Y, -point20.Z), new Position(offsetForSpineCurve, -point18.Y, -point18.Z)));

                    // Staggered ties add vertical members at width3 (+Y) and -width4 (-Y) spanning
                    // the Thickness1 gap between the flat faces, linked to the plates on the inner
                    // face.
                    if (staggeredStiffener)
                    {
                        // Each vertical member runs from the outer face at depth R up to the inner
                        // face at depth R - Thickness1.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -width4, -point17.Z), new Position(offsetForSpineCurve, -width4, -point19.Z + protectSaddle.Thickness1)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, width3, -point17.Z), new Position(offsetForSpineCurve, width3, -point19.Z + protectSaddle.Thickness1)));
                        // This bottom line is drawn from depth R at -width4 to depth R at width3.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -width4, -point17.Z), new Position(offsetForSpineCurve, width3, -point19.Z)));
                        // The inner face is extended from each plate's tangent point out to the
                        // stagger members.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point21.Y, -point20.Z), new Position(offsetForSpineCurve, width3, -point20.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point22.Y, -point18.Z), new Position(offsetForSpineCurve, -width4, -point20.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point22.Y, -point18.Z), new Position(offsetForSpineCurve, -point3.Y, -point3.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point21.Y, -point20.Z), new Position(offsetForSpineCurve, point2.Y, -point2.Z)));
                    }
                    else
                    {
                        // Without staggering, the plates' outer sides run to the outer flat face,
                        // and one horizontal line across at depth R closes the loop.
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point3.Y, -point3.Z), new Position(offsetForSpineCurve, -point17.Y, -point17.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, -point17.Y, -point17.Z), new Position(offsetForSpineCurve, point19.Y, -point19.Z)));
                        saddle.Add(new Line3d(new Position(offsetForSpineCurve, point2.Y, -point2.Z), new Position(offsetForSpineCurve, point19.Y, -point19.Z)));
                    }

                    // Same extrusion and placement as the trapezoid: Length1 along X from the
                    // spine offset, then the caller's matrix.
                    vector = new Vector(protectSaddle.Length1, 0, 0);
                    Projection3d saddleAlongX = new Projection3d(new ComplexString3d(saddle), vector, vector.Length, true);
                    saddleAlongX.Transform(matrix);

                    outputs.Add(outputName + "PRTSADDLE", saddleAlongX);
                }
                else if (compressionpad)
                {
                    // Point23 and point24 are where the pad meets the pipe surface at angle1 and
                    // angle2.
                    point23.Y = Math.Sin(angle1) * (protectSaddle.PipeOD / 2);
                    point23.Z = Math.Cos(angle1) * (protectSaddle.PipeOD / 2);

                    point24.Y = Math.Sin(angle2) * (protectSaddle.PipeOD / 2);
                    point24.Z = Math.Cos(angle2) * (protectSaddle.PipeOD / 2);

                    // The pad's top follows the pipe surface from -angle1 through the vertical to
                    // angle2, so it sits tight on the pipe rather than on the shell radius.
                    currSGHelper = new SymbolGeometryHelper();
                    currSGHelper.ActivePosition = new Position(0, 0, 0);
                    currSGHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    currMatrix = new Matrix4X4();
                    currMatrix.SetIdentity();
                    currMatrix.Rotate(-angle1, new Vector(0, 0, 1));
                    // For example, angle1 = angle2 = 0.5 gives a contact arc of 1.0 rad on the
                    // pipe radius.
                    Arc3d arc8 = currSGHelper.CreateArc(null, protectSaddle.PipeOD / 2, angle2 + angle1);
                    arc8.Transform(currMatrix);
                    currMatrix = new Matrix4X4();
                    currMatrix.SetIdentity();
                    currMatrix.Rotate(Math.PI / 2, new Vector(0, 1, 0));
                    arc8.Transform(currMatrix);
                    currMatrix = new Matrix4X4();
                    currMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    arc8.Transform(currMatrix);
                    currMatrix = new Matrix4X4();
                    currMatrix.SetIdentity();
                    currMatrix.Translate(new Vector(offsetForSpineCurve, 0, 0));
                    arc8.Transform(currMatrix);
                    saddle.Add(arc8);

                    // The base is flat at depth geometricRadius + Height1, running from width1 on
                    // the +Y side to -width2 on the -Y side.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, width1, -(geometricRadius + protectSaddle.Height1)), new Position(offsetForSpineCurve, -width2, -(geometricRadius + protectSaddle.Height1))));
                    // Short horizontal lines join each end of the contact arc out to the pad's
                    // side width at the same depth.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, width1, -point23.Z), new Position(offsetForSpineCurve, point23.Y, -point23.Z)));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -width2, -point24.Z), new Position(offsetForSpineCurve, -point24.Y, -point24.Z)));
                    // The sides drop vertically at width1 and -width2 from the contact depth to
                    // the base.
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, width1, -point23.Z), new Position(offsetForSpineCurve, width1, -(geometricRadius + protectSaddle.Height1))));
                    saddle.Add(new Line3d(new Position(offsetForSpineCurve, -width2, -point24.Z), new Position(offsetForSpineCurve, -width2, -(geometricRadius + protectSaddle.Height1))));

                    // The pad is extruded over Length1 like the other profiles and stored under
                    // the same PRTSADDLE key.
                    vector = new Vector(protectSaddle.Length1, 0, 0);
                    Projection3d saddlealongx = new Projection3d(new ComplexString3d(saddle), vector, vector.Length, true);
                    saddlealongx.Transform(matrix);
                    outputs.Add(outputName + "PRTSADDLE", saddlealongx);
                    //end of compressionpad symbol
                    double offset = -length2 / 2;

                    // The footing is built only when both its height and length are positive;
                    // length2 may already have been copied from Length1 above.
                    if ((protectSaddle.Height2 > 0) && length2 > 0)
                    {
                        // A new collection is used so the footing profile does not pick up the
                        // pad's curves.
                        saddle = new Collection<ICurve>();
                        // The footing is a rectangle from the pad's base down by Height2, between
                        // width1 and -width2, in its own plane at -length2/2.
                        saddle.Add(new Line3d(new Position(offset, width1, -(geometricRadius + protectSaddle.Height1)), new Position(offset, -width2, -(geometricRadius + protectSaddle.Height1))));
                        saddle.Add(new Line3d(new Position(offset, width1, -(geometricRadius + protectSaddle.Height1 + protectSaddle.Height2)), new Position(offset, -width2, -(geometricRadius + protectSaddle.Height1 + protectSaddle.Height2))));
                        saddle.Add(new Line3d(new Position(offset, width1, -(geometricRadius + protectSaddle.Height1 + protectSaddle.Height2)), new Position(offset, width1, -(geometricRadius + protectSaddle.Height1))));
                        saddle.Add(new Line3d(new Position(offset, -width2, -(geometricRadius + protectSaddle.Height1 + protectSaddle.Height2)), new Position(offset, -width2, -(geometricRadius + protectSaddle.Height1))));

                        // Extruding by length2 from -length2/2 centers the footing on the origin
                        // along X independently of the pad's length.
                        Vector footingVector = new Vector(length2, 0, 0);
                        Projection3d footing = new Projection3d(new ComplexString3d(saddle), footingVector, footingVector.Length, true);
                        footing.Transform(matrix);

                        // The footing is stored under a separate key so it is a second output of
                        // the same part.
                        outputs.Add(outputName + "footing", footing);
                    }
                    //end of footing symbol
                }
                else if (whitbybrace)
                {
                    // The brace legs stand at Y = width1 and Y = -width2; asin of width over pipe
                    // radius gives the angle where each leg meets the pipe, so each width must not
                    // exceed PipeOD/2.
                    thetaOutOfRods1 = Math.Asin(width1 / (protectSaddle.PipeOD / 2));
                    thetaOutOfRods2 = Math.Asin(width2 / (protectSaddle.PipeOD / 2));
                    // The inner face of each leg is Thickness1 closer to the center, so its pipe
                    // contact angle is found from width - Thickness1.
                    double oldthetaOutOfRods1 = Math.Asin((width1 - protectSaddle.Thickness1) / (protectSaddle.PipeOD / 2));
                    double oldthetaOutOfRods2 = Math.Asin((width2 - protectSaddle.Thickness1) / (protectSaddle.PipeOD / 2));
                    // The brace uses its own spine offset, equal to -Length1/2.
                    double offset = -protectSaddle.Length1 / 2;
                    // The cosines give the contact depths below the axis; for example PipeOD 200,
                    // width1 60 and Thickness1 10 give y2 = cos(asin(0.6)) × 100 = 80 and y1 =
                    // cos(asin(0.5)) × 100 ≈ 86.6.
                    double y1 = Math.Cos(oldthetaOutOfRods1) * (protectSaddle.PipeOD / 2);
                    double y2 = Math.Cos(thetaOutOfRods1) * (protectSaddle.PipeOD / 2);
                    double y3 = Math.Cos(oldthetaOutOfRods2) * (protectSaddle.PipeOD / 2);
                    double y4 = Math.Cos(thetaOutOfRods2) * (protectSaddle.PipeOD / 2);

                    // The brace is a channel below the pipe: its outer bottom is at PipeOD/2 +
                    // Height3, and its inner bottom is Thickness1 higher and Thickness1 in from
                    // each leg.
                    saddle.Add(new Line3d(new Position(offset, width1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3)), new Position(offset, -width2, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3))));
                    saddle.Add(new Line3d(new Position(offset, width1 - protectSaddle.Thickness1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3 - protectSaddle.Thickness1)), new Position(offset, -width2 + protectSaddle.Thickness1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3 - protectSaddle.Thickness1))));
                    // Each leg is drawn as its outer side, its inner side, and a short slanted
                    // edge across the pipe contact between them.
                    saddle.Add(new Line3d(new Position(offset, width1, -y2), new Position(offset, width1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3))));
                    saddle.Add(new Line3d(new Position(offset, width1 - protectSaddle.Thickness1, -y1), new Position(offset, width1 - protectSaddle.Thickness1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3 - protectSaddle.Thickness1))));
                    saddle.Add(new Line3d(new Position(offset, width1 - protectSaddle.Thickness1, -y1), new Position(offset, width1, -y2)));
                    saddle.Add(new Line3d(new Position(offset, -width2, -y4), new Position(offset, -width2, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3))));
                    saddle.Add(new Line3d(new Position(offset, -width2 + protectSaddle.Thickness1, -y3), new Position(offset, -width2 + protectSaddle.Thickness1, -(protectSaddle.PipeOD / 2 + protectSaddle.Height3 - protectSaddle.Thickness1))));
                    saddle.Add(new Line3d(new Position(offset, -width2 + protectSaddle.Thickness1, -y3), new Position(offset, -width2, -y4)));

                    // The brace extrudes over Length1 and takes the same PRTSADDLE key as the
                    // other profiles.
                    vector = new Vector(protectSaddle.Length1, 0, 0);
                    Projection3d whilcby = new Projection3d(new ComplexString3d(saddle), vector, vector.Length, true);
                    whilcby.Transform(matrix);

                    outputs.Add(outputName + "PRTSADDLE", whilcby);
                }
                #endregion
            }
            catch
            {
                // An error is recorded only if no warning was set earlier, so a warning about the
                // inputs takes the place of this generic error.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(208, "Error in AddProtectSaddle"));
            }
        }

    }
}
