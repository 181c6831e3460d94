using System;
using System.Text;
using System.Collections.ObjectModel;

using Valnovex.SP3D.Common;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    { 
        public void AddClevisHanger(ClevisHangerInputs clevisHgr, 
            double pipeOD,
            double rodDiameter,
            Matrix4X4 matrix, 
            OutputDictionary outputs, string outputName)
        {
            // The validation and every geometry call sit inside this try, so a failure anywhere
            // becomes a to-do message instead of propagating to the caller. Solids added to
            // outputs before the failure are not removed here.
            try
            {
                //---------------------------------------
                ///<summary>validate inputs
                ///</summary>
                //---------------------------------------    
                System.Text.StringBuilder sbError = new System.Text.StringBuilder();

                // Validation messages are appended, not thrown, so the later checks and the
                // geometry still run with whatever values are present. Several messages end up
                // concatenated into one warning. A Height1 equal to RodTakeOut, for example 150
                // and 150, already fails this check.
                if (clevisHgr.Height1 <= clevisHgr.RodTakeOut)
                    sbError.Append(SmartPartLocalizer.GetString(236 
                        , "The distance from the pipe centerline to the top of the clevis must be longer than rod takeout"));
                
                // Bottom shape 3 ignores any given Diameter1 and takes the pipe diameter. Shape
                // codes are compared within a 1e-06 band here and in the other checks, while the
                // geometry branches further down compare them exactly.
                if (clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                    clevisHgr.ClevisBotShp <= 3 + 1e-06)
                    clevisHgr.Diameter1 = pipeOD;

                // A negative Diameter1 is only reported and kept as it is. A zero value (within
                // 1e-06) falls back to pipeOD, so a Diameter1 of 0 with a pipeOD of 114.3 gives
                // 114.3.
                if (clevisHgr.Diameter1 < 0)
                    sbError.Append(SmartPartLocalizer.GetString(26, "Enter Positive value for Diameter1"));
                else if (clevisHgr.Diameter1 >= -1e-06 &&
                    clevisHgr.Diameter1 <= 1e-06)
                    clevisHgr.Diameter1 = pipeOD;

                // Pin1Diameter must be settled first, because the Width2 default, the RodTakeOut
                // check, Height2, Height3 and Height4 all read it.
                if (clevisHgr.Pin1Diameter <= 0)
                    clevisHgr.Pin1Diameter = rodDiameter;

                // A Width1 no wider than the rod becomes twice the rod diameter; for example,
                // rodDiameter 20 with Width1 15 gives 40. Width1 is the extrusion depth of the top
                // plate.
                if (clevisHgr.Width1 <= rodDiameter)
                    clevisHgr.Width1 = 2 * rodDiameter;

                // The same rule applies to the bottom strap: Width2 must exceed Pin1Diameter or it
                // becomes twice Pin1Diameter. Width2 is the depth over which the bottom plate,
                // wrap and liner are extruded.
                if (clevisHgr.Width2 <= clevisHgr.Pin1Diameter)
                    clevisHgr.Width2 = 2 * clevisHgr.Pin1Diameter;

                // This check uses the possibly defaulted Diameter1 and Pin1Diameter. With
                // Diameter1 100 and Pin1Diameter 20 the limit is 70, so a RodTakeOut of 70 is
                // reported while 70.1 passes.
                if (clevisHgr.RodTakeOut <= 0.5 * clevisHgr.Diameter1 + clevisHgr.Pin1Diameter)
                    sbError.Append(SmartPartLocalizer.GetString(237, "Rod Take Out should greater than 0.5 * Diameter1 plus dPin1Diameter"));

                // Negative thicknesses are reported but still flow into the equalising step below,
                // where the larger value wins.
                if (clevisHgr.Thickness1 < 0)
                    sbError.Append(SmartPartLocalizer.GetString(108, "Enter Positive value for Thickness1"));

                if (clevisHgr.Thickness2 < 0)
                    sbError.Append(SmartPartLocalizer.GetString(141, "Enter Positive value for Thickness2"));

                //set the default thickness
                if (clevisHgr.Thickness1 >= -1e-06 &&
                    clevisHgr.Thickness1 <= 1e-06 &&
                    clevisHgr.Thickness2 >= -1e-06 &&
                    clevisHgr.Thickness2 <= 1e-06)
                {
                    // Both thicknesses count as unset only when both are zero. Each then becomes
                    // half the rod diameter, for example 10 for a 20 rod.
                    clevisHgr.Thickness1 = 0.5 * rodDiameter;
                    clevisHgr.Thickness2 = 0.5 * rodDiameter;
                }
                else
                {
                    // Otherwise both plates take the larger thickness: 8 and 12 give 12 and 12,
                    // and -5 with 10 reports Thickness1 yet still yields 10 and 10. The Pin1Length
                    // default that follows is 1.25 times the width across the strap and both
                    // plates, for example 1.25 × (100 + 20 + 20) = 175.
                    if (clevisHgr.Thickness1 > clevisHgr.Thickness2)
                        clevisHgr.Thickness2 = clevisHgr.Thickness1;
                    else
                        clevisHgr.Thickness1 = clevisHgr.Thickness2;
                }

                //set the default Pin1Length

                if (clevisHgr.Pin1Length <= 0)
                    clevisHgr.Pin1Length = 1.25 * (clevisHgr.Diameter1 + 2 * clevisHgr.Thickness1 + 2 * clevisHgr.Thickness2);

                //set the default Height2

                if (clevisHgr.Height2 <= 0)
                {
                    // For shapes other than 3, the pin sits 1.5 pin diameters below the rod
                    // take-out, for example 150 - 1.5 × 20 = 120. Shape 3 uses 0.75 × Diameter1
                    // instead, which is 75 for a Diameter1 of 100. The second condition is the
                    // exact complement of the first, so every unset Height2 gets a value. Height3
                    // is then raised when it is too small: for shapes other than 3 to Height1 -
                    // (Height2 - 1.5 × Pin1Diameter), and for shape 3 to Height1 + 2 × Height2
                    // whenever it is below Height1 + Height2.
                    if (!(clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                             clevisHgr.ClevisBotShp <= 3 + 1e-06))//since Height2 for shape 3 must bigger than shape one or two
                        clevisHgr.Height2 = clevisHgr.RodTakeOut - 1.5 * clevisHgr.Pin1Diameter;
                    else if (clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                        clevisHgr.ClevisBotShp <= 3 + 1e-06)
                        clevisHgr.Height2 = 0.75 * clevisHgr.Diameter1;
                }

                //------------------------------------------------------
                //validate or set default value for following inputs:
                //RodTakeOut, Height1, Height2, Height3, Height4
                //------------------------------------------------------
                if (!(clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                        clevisHgr.ClevisBotShp <= 3 + 1e-06))
                {
                    //at least one pin has clearance

                    // Height3 = height1 - (height2-1.5*dPin1Diameter) must bigger than RodTakeout - (height2-dPin1Diameter/2)
                    // since we got default Height2 has a correct value in previous step, we only need to worry about Height3:
                    if (clevisHgr.Height3 < clevisHgr.RodTakeOut - (clevisHgr.Height2 - clevisHgr.Pin1Diameter / 2))
                       clevisHgr.Height3 =  clevisHgr.Height1 - (clevisHgr.Height2 - 1.5 *clevisHgr.Pin1Diameter);
                }
                else
                {
                    //no hanger pin clearance
                    if (clevisHgr.Height3 < clevisHgr.Height1 + clevisHgr.Height2)
                        clevisHgr.Height3 = clevisHgr.Height1 + 2 * clevisHgr.Height2;
                }

                // Height4 is checked only for top shapes other than 3, the only top profiles that
                // read it. An out-of-range value becomes three pin diameters when the bottom is
                // not shape 3. When the bottom is shape 3, it becomes Height3 minus three pin
                // diameters.
                if (!(clevisHgr.ClevisTopShp >= 3 - 1e-06 &&
                      clevisHgr.ClevisTopShp <= 3 + 1e-06))
                {
                    //Supply default height4 if it's out of the range
                    if (!(clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                        clevisHgr.ClevisBotShp <= 3 + 1e-06))
                    {
                        // The accepted range runs from RodTakeOut - (Height2 - Pin1Diameter/2) up
                        // to Height3. For example, RodTakeOut 150, Height2 120 and pin 20 give a
                        // lower bound of 40, so a Height4 of 30 is replaced by 60.
                        if (clevisHgr.Height4 > clevisHgr.Height3 ||
                            clevisHgr.Height4 < clevisHgr.RodTakeOut - (clevisHgr.Height2 - clevisHgr.Pin1Diameter / 2 ))
                            clevisHgr.Height4 = 3 * clevisHgr.Pin1Diameter;
                    }
                    else
                    {
                        // For bottom shape 3 the lower bound is Height1 + Height2 instead, and the
                        // replacement is, for example, 400 - 3 × 20 = 340 for a Height3 of 400.
                        if (clevisHgr.Height4 > clevisHgr.Height3 ||
                            clevisHgr.Height4 < clevisHgr.Height1 + clevisHgr.Height2)
                            clevisHgr.Height4 = clevisHgr.Height3 - 3 * clevisHgr.Pin1Diameter;
                    }
                }

                //------------------------------------------------------
                //validate or set default value for following inputs: 
                //Length1, Length2, Length3
                //------------------------------------------------------
                if (clevisHgr.Length1 < rodDiameter + 1e-06)//keep it as what came from OP  
                    clevisHgr.Length1 = 3 * rodDiameter;

                // A Length1 below about the rod diameter has just been reset to 3 × rodDiameter
                // (60 for a 20 rod). For bottom shapes other than 3, Length2 is tied to Length1 or
                // derived from the strap, then limited by the pin length. For shape 3, Length2
                // only has to clear Diameter1.
                if (!(clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                      clevisHgr.ClevisBotShp <= 3 + 1e-06))
                {
                    if (clevisHgr.ClevisTopShp >= 3 - 1e-06 &&
                        clevisHgr.ClevisBotShp <= 3 + 1e-06)
                    {
                        // Any Length2 that differs from Length1 by more than 1e-06 is overwritten,
                        // so a user value is not kept in this branch.
                        if (!(clevisHgr.Length2 >= clevisHgr.Length1 - 1e-06 &&
                              clevisHgr.Length2 <= clevisHgr.Length1 + 1e-06))
                            clevisHgr.Length2 = clevisHgr.Length1;
                    }
                    else
                    {
                        // Otherwise only a Length2 shorter than Length1 is replaced, by the
                        // strap's outer width Diameter1 + 2 × Thickness2, for example 100 + 20 =
                        // 120. The check after it then needs Length2 ≤ Pin1Length - 2 ×
                        // Thickness1, which is 175 - 20 = 155 in that example.
                        if (clevisHgr.Length2 < clevisHgr.Length1)
                            clevisHgr.Length2 = clevisHgr.Diameter1 + 2 * clevisHgr.Thickness2;
                    }

                    //validate Length2
                    //report error if Length2 > pin1length - 2 * thickness1, because Length2 is the one causes this problem
                    if (clevisHgr.Length2 > clevisHgr.Pin1Length - 2 * clevisHgr.Thickness1)
                        sbError.Append(SmartPartLocalizer.GetString(238, "Length2 should less than or equal to Pin1Length - 2 * Thickness1"));
                }
                else
                {
                    // For bottom shape 3 a short Length2 is only reported, not replaced. The
                    // Length3 default after this applies only to top shape 2, the one profile that
                    // uses Length3, and sets it to an eighth of Length1, for example 7.5 for 60.
                    if (clevisHgr.Length2 < clevisHgr.Diameter1)
                        sbError.Append(SmartPartLocalizer.GetString(239, "Length2 should greater than or equal to Diameter1"));
                }

                //set the default length3
                if(clevisHgr.ClevisTopShp >= 2 - 1e-06 &&
                    clevisHgr.ClevisTopShp <= 2 + 1e-06
                    && clevisHgr.Length3 <= 0)//the entrance minimal value is 0
                     clevisHgr.Length3 = 0.125 * clevisHgr.Length1;

                //---------------------------------------------------------
                //validate or set default value for following inputs:
                //Height5, Height6, Height7, Height3, Pin2Diameter
                //Pin2Length, Diameter2
                //---------------------------------------------------------
                if (!(clevisHgr.ClevisBotShp >= 3 - 1e-06 
                    && clevisHgr.ClevisBotShp <= 3 + 1e-06))
                {
                    // Height5 is the straight height of the bottom strap's sides. It is raised to
                    // RodTakeOut minus half a pin diameter when it falls below the pipe radius
                    // plus one pin diameter. With RodTakeOut 150, Diameter1 100 and pin 20, the
                    // limit is 70 and the default is 140.
                    if (clevisHgr.Height5 < 0.5 * clevisHgr.Diameter1 + clevisHgr.Pin1Diameter)
                        clevisHgr.Height5 =  clevisHgr.RodTakeOut - 0.5 * clevisHgr.Pin1Diameter;

                    // Sin(pi/4) is about 0.7071, so Height7 becomes about 0.7071 * Diameter1. For
                    // example, Diameter1 100 gives about 70.7.
                    if (clevisHgr.ClevisBotShp >= 2 - 1e-06 && 
                        clevisHgr.ClevisBotShp <= 2 + 1e-06 &&
                        clevisHgr.Height7 <= 0)//0 is the entrance minimal for Height7
                        clevisHgr.Height7 = 0.5 *clevisHgr.Diameter1/System.Math.Sin(System.Math.Atan(1)*4/4);
  
                    //Height6 is out of default value/range
                    if (clevisHgr.ClevisBotShp >= 2 - 1e-06 &&
                        clevisHgr.ClevisBotShp <= 2 + 1e-06 && 
                        clevisHgr.Height6 <= 0)//0 is the entrance minimal for Height6
                        clevisHgr.Height6 = clevisHgr.Height7 - 0.5 * clevisHgr.Diameter1;

                    // The Height6 default above puts the V's side corners Height7 - 0.5 ×
                    // Diameter1 below the centre, for example 70.71 - 50 = 20.71. Height8 is the
                    // height of the wrap or liner and must not exceed Height5. For bottom shape 3,
                    // neither Height5 nor Height8 is checked. After this block, Pin2Diameter may
                    // default to half of Diameter1, and a zero Pin2Length becomes Diameter1.
                    if (clevisHgr.Height8 > clevisHgr.Height5)
                        sbError.Append(SmartPartLocalizer.GetString(240,"Height8 must be less than Height5"));
                }

                //--------------------------------
                //set default for Pin2Diameter                
                //--------------------------------
                if (clevisHgr.ClevisBotShp >= 3 - 1e-06 
                    && clevisHgr.ClevisTopShp <= 3 + 1e-06
                    && clevisHgr.Pin2Diameter <= clevisHgr.Pin1Diameter)
                    clevisHgr.Pin2Diameter = 0.5 * clevisHgr.Diameter1;

                //------------------------
                //set default of Pin2Length               
                //------------------------
                if (clevisHgr.Pin2Length >= -1e-06 && clevisHgr.Pin2Length <= 1e-06)
                    clevisHgr.Pin2Length = clevisHgr.Diameter1;

                //------------------------
                //validate Pin2Length
                //------------------------
                if (clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                       clevisHgr.ClevisBotShp <= 3 + 1e-06)
                {
                    // For bottom shape 3 the two half-roller cones are each Pin2Length/2 long, so
                    // the pair spans Pin2Length, and that span is held to Length2.
                    if (clevisHgr.Pin2Length > clevisHgr.Length2)
                        sbError.Append(SmartPartLocalizer.GetString(241, "Pin2 Length must be less than or equal to Length2"));
                }
                else
                {
                    // For the other bottom shapes, the spacer spans ±Pin2Length/2 along Y while
                    // the strap's inner faces sit at ±Diameter1/2, so both limits apply. With the
                    // default Pin2Length equal to Diameter1, only a Length2 below Diameter1
                    // triggers this message.
                    if (clevisHgr.Pin2Length > clevisHgr.Diameter1 || clevisHgr.Pin2Length > clevisHgr.Length2)
                        sbError.Append(SmartPartLocalizer.GetString(242, "Pin2 Length must be less than or equal to Length2 and Diameter1"));
                }

                //----------------------
                //set default Diameter2
                //----------------------
                if (clevisHgr.ClevisBotShp >= 3 - 1e-06 &&
                    clevisHgr.ClevisBotShp <= 3 + 1e-06
                    && clevisHgr.Diameter2 <= 0)//0 is the entrance value for Diameter2
                    clevisHgr.Diameter2 = 2 * clevisHgr.Pin2Diameter;

                // Geometry starts here and uses the adjusted values. Just before this, Diameter2
                // for bottom shape 3 has defaulted to twice Pin2Diameter. Top shape codes 1, 2 and
                // 3 are matched exactly, and any other code adds no TopShp. Each top profile lies
                // in the plane x = -Width1/2, ends on its first point so the line string is
                // closed, and is extruded along +X by Width1, the length of geomNormal.
                if (clevisHgr.ClevisTopShp == 1)
                {
                    // Tan_1 is an angle, not a tangent. It is the slope of each leg's outer edge:
                    // the rise Height3 - Height4 over the run from the top bar's end at Length1/2
                    // out to the leg's outer face at Length2/2 + Thickness1. For example, Height3
                    // 200, Height4 60, Length2 140, Thickness1 10 and Length1 60 give atan(140/50)
                    // ≈ 1.228 rad. A zero run with a positive rise gives π/2.
                    double Tan_1 = System.Math.Atan((clevisHgr.Height3 - clevisHgr.Height4)
                        / (clevisHgr.Length2 / 2 + clevisHgr.Thickness1 - clevisHgr.Length1 / 2));

                    // Tan_2 is how far the inner corner on the leg face sits below the outer
                    // corner's height. It equals Thickness1 × tan of half the gap between the
                    // slope and π/2: in the example, 10 × tan(0.171) ≈ 1.73, and 0 when Tan_1 is
                    // π/2.
                    double Tan_2 = clevisHgr.Thickness1 * System.Math.Tan((System.Math.Atan(1) * 4 / 2 - Tan_1) / 2);

                    // Tan_3 pulls the inner corners under the top bar inward from ±Length1/2. In
                    // the example it is 10 × tan(0.614) ≈ 7.05, and it equals Thickness1 when
                    // Tan_1 is π/2. Together with Tan_2 this keeps the inner sloped edge parallel
                    // to the outer one; in the example both edges have a slope ratio of 2.8.
                    double Tan_3 = clevisHgr.Thickness1 * System.Math.Tan(Tan_1 / 2);

                    // Thirteen points, the last repeating the first, run from the top-left corner
                    // down the left leg's outer face, under its foot, up its inner face, along the
                    // underside of the top bar, down and around the right leg, and back over the
                    // top.
                    Collection<Position> stravalues = new Collection<Position>();
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2, clevisHgr.Height1));
                    // Top of the left leg's outer face: the sloped edge from the bar ends here,
                    // Height4 above the foot.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    // The foot sits at Height1 - Height3, so Height3 is the total drop from the
                    // top of the plate.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    // The inner face stops Tan_2 below the outer corner, where the inner sloped
                    // edge begins.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - Tan_2));
                    // Inner corner under the top bar, Thickness1 below Height1 and moved inward by
                    // Tan_3. The next point is its mirror image.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2 + Tan_3, clevisHgr.Height1 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length1 / 2 - Tan_3, clevisHgr.Height1 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - Tan_2));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length1 / 2, clevisHgr.Height1));
                    // Closing point, equal to the first.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2, clevisHgr.Height1));
                    Collection<ICurve> curves = new Collection<ICurve>();
                    curves.Add(new LineString3d(stravalues));
                    // The vector's length is Width1, so starting from x = -Width1/2 the plate
                    // extends to x = +Width1/2.
                    Vector geomNormal = new Vector(clevisHgr.Width1, 0, 0);
                    Projection3d plate_TopShp = new Projection3d(new ComplexString3d(curves), geomNormal, geomNormal.Length, true);
                    plate_TopShp.Transform(matrix);
                    // All three top shapes use the key TopShp, and only one of them runs per call.
                    outputs.Add(outputName + "TopShp", plate_TopShp);
                }

                else if (clevisHgr.ClevisTopShp == 2)
                {
                    // Seventeen points, the last equal to the first. The top edge slopes from
                    // ±Length1/2 at Height1 down to a flat shoulder at each side, which runs out
                    // to the leg's outer face and then down the leg.
                    Collection<Position> stravalues = new Collection<Position>();
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2, clevisHgr.Height1));
                    // The sloped top edge ends at y = -(Length2 - Length3)/2, where the shoulder
                    // at the leg-top height Height1 - Height3 + Height4 begins.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 - clevisHgr.Length3) / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    // The shoulder's underside is Thickness1 below its top, continuing inward to
                    // the same y as the sloped edge.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 - clevisHgr.Length3) / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - clevisHgr.Thickness1));
                    // The bar's underside at ±Length1/2 is Thickness1/sin(π/4) ≈ 1.414 ×
                    // Thickness1 below Height1, for example 14.14 for a thickness of 10.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2, clevisHgr.Height1 - clevisHgr.Thickness1 / System.Math.Sin(System.Math.Atan(1) * 4 / 4)));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length1 / 2, clevisHgr.Height1 - clevisHgr.Thickness1 / System.Math.Sin(System.Math.Atan(1) * 4 / 4)));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, (clevisHgr.Length2 - clevisHgr.Length3) / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, (clevisHgr.Length2 - clevisHgr.Length3) / 2, clevisHgr.Height1 - clevisHgr.Height3 + clevisHgr.Height4));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length1 / 2, clevisHgr.Height1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length1 / 2, clevisHgr.Height1));
                    Collection<ICurve> curves = new Collection<ICurve>();
                    curves.Add(new LineString3d(stravalues));
                    Vector geomNormal = new Vector(clevisHgr.Width1, 0, 0);
                    Projection3d plate_TopShp = new Projection3d(new ComplexString3d(curves), geomNormal, geomNormal.Length, true);
                    plate_TopShp.Transform(matrix);
                    outputs.Add(outputName + "TopShp", plate_TopShp);
                }

                else if (clevisHgr.ClevisTopShp == 3)
                {
                    // Nine points, the last equal to the first, form a plain inverted U. A bar
                    // Thickness1 deep spans the full width Length2 + 2 × Thickness1, and two legs
                    // reach Height3 below Height1. Length1 and Height4 are not used.
                    Collection<Position> stravalues = new Collection<Position>();
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    // Underside of the bar, so the opening between the legs is exactly Length2
                    // wide.
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Thickness1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1 - clevisHgr.Height3));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, clevisHgr.Length2 / 2 + clevisHgr.Thickness1, clevisHgr.Height1));
                    stravalues.Add(new Position(-clevisHgr.Width1 / 2, -(clevisHgr.Length2 / 2 + clevisHgr.Thickness1), clevisHgr.Height1));
                    Collection<ICurve> curves = new Collection<ICurve>();
                    curves.Add(new LineString3d(stravalues));
                    Vector geomNormal = new Vector(clevisHgr.Width1, 0, 0);
                    Projection3d plate_TopShp = new Projection3d(new ComplexString3d(curves), geomNormal, geomNormal.Length, true);
                    plate_TopShp.Transform(matrix);
                    outputs.Add(outputName + "TopShp", plate_TopShp);
                }

                // The pin (BOLT) is a cylinder of radius Pin1Diameter/2 along Y, spanning
                // ±Pin1Length/2. For bottom shape 3 it sits at z = -Height2, otherwise at
                // +Height2.
                if (clevisHgr.ClevisBotShp == 3)
                {
                    // After the defaults, Height2 is zero only when its computed default is, for
                    // example RodTakeOut 30 with a 20 pin gives 30 - 1.5 × 20 = 0, and then no pin
                    // is drawn.
                    if (clevisHgr.Height2 != 0)
                    {
                        SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();

                        // The vector runs from one pin end to the other, so it points along +Y and
                        // its length is Pin1Length, for example 175.
                        Vector geomNormal = (new Position(0, clevisHgr.Pin1Length / 2, -clevisHgr.Height2)).
                            Subtract(new Position(0, -clevisHgr.Pin1Length / 2, -clevisHgr.Height2));

                        Vector horizontalNormal = geomNormal.GetOrthogonalVector();

                        // The cylinder starts at the -Y end and extends geomNormal.Length along
                        // the orientation set next.
                        geomHelper.ActivePosition = new Position(0, -clevisHgr.Pin1Length / 2, -clevisHgr.Height2);
                        geomHelper.SetOrientation(geomNormal, horizontalNormal);

                        Projection3d Cylinder_Shp = geomHelper.CreateCylinder(null, clevisHgr.Pin1Diameter / 2, geomNormal.Length);
                        Cylinder_Shp.Transform(matrix);

                        outputs.Add(outputName + "BOLT", Cylinder_Shp);
                    }
                }
                else
                {
                    if (clevisHgr.Height2 != 0)
                    {
                        SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();

                        // The same pin for the other bottom shapes, at z = +Height2, the height at
                        // which the SPACER is also centred.
                        Vector geomNormal = (new Position(0, clevisHgr.Pin1Length / 2, clevisHgr.Height2)).
                            Subtract(new Position(0, -clevisHgr.Pin1Length / 2, clevisHgr.Height2));

                        Vector horizontalNormal = geomNormal.GetOrthogonalVector();

                        geomHelper.ActivePosition = new Position(0, -clevisHgr.Pin1Length / 2, clevisHgr.Height2);
                        geomHelper.SetOrientation(geomNormal, horizontalNormal);

                        Projection3d Cylinder_Shp = geomHelper.CreateCylinder(null, clevisHgr.Pin1Diameter / 2, geomNormal.Length);
                        Cylinder_Shp.Transform(matrix);

                        outputs.Add(outputName + "BOLT", Cylinder_Shp);
                    }
                }

                // Bottom shape 1 is a round U strap. It is built head to tail from an outer side
                // line, an outer semicircle of radius Diameter1/2 + Thickness2, the opposite outer
                // side and its top edge, an inner side, an inner semicircle of radius Diameter1/2,
                // and the last inner side and top edge. The straight sides run from z = 0 up to
                // Height5, and the semicircles join them at z = 0.
                if (clevisHgr.ClevisBotShp == 1)
                {
                    Collection<ICurve> strColl12 = new Collection<ICurve>();

                    // The left outer side is drawn downward from Height5 to 0, so the arc that
                    // follows can start where it ends.
                    Line3d line1 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), clevisHgr.Height5),
                        new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), 0));
                    strColl12.Add(line1);

                    SymbolGeometryHelper geomHelper1 = new SymbolGeometryHelper();
                    geomHelper1.ActivePosition = new Position(0, 0, 0);
                    // The arc is created in the helper's local frame. The four transforms that
                    // follow turn it π about Z, turn it π/2 about X, shift it -Width2/2 along Y,
                    // then turn it 3π/2 (4.7123889803846897 rad) about Z. They are applied in that
                    // order because each Transform acts on the already moved arc.
                    geomHelper1.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    Matrix4X4 Rotationize = new Matrix4X4();
                    Rotationize.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                    // A sweep of π (Atan(1) × 4) gives a half circle whose radius matches the
                    // outer sides at ±(Diameter1/2 + Thickness2).
                    Arc3d arc1 = new Arc3d(geomHelper1.CreateArc(null, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2, System.Math.Atan(1) * 4));
                    arc1.Transform(Rotationize);

                    Rotationize = new Matrix4X4();
                    Rotationize.SetIdentity();
                    Rotationize.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                    arc1.Transform(Rotationize);

                    Rotationize = new Matrix4X4();
                    Rotationize.SetIdentity();
                    // Because the final turn about Z follows this shift, the -Width2/2 offset
                    // along Y ends up along X, in the plane x = -Width2/2 of the straight
                    // segments.
                    Rotationize.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                    arc1.Transform(Rotationize);

                    Rotationize = new Matrix4X4();
                    Rotationize.SetIdentity();
                    Rotationize.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                    arc1.Transform(Rotationize);
                    strColl12.Add(arc1);

                    // Right outer side going up; the next line is that side's top edge, stepping
                    // inward by Thickness2 at Height5.
                    Line3d line2 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2, 0), new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2, clevisHgr.Height5));

                    strColl12.Add(line2);

                    Line3d line3 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2, clevisHgr.Height5), new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, clevisHgr.Height5));

                    strColl12.Add(line3);

                    // The inner face goes back down to z = 0 to meet the inner semicircle.
                    Line3d line4 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, clevisHgr.Height5), new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, 0));
                    strColl12.Add(line4);

                    SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(0, 0, 0);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                    Matrix4X4 transform1 = new Matrix4X4();
                    transform1.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                    // The inner semicircle has radius Diameter1/2 and is moved by the same four
                    // transforms as the outer one.
                    Arc3d arc = new Arc3d(geomHelper.CreateArc(null, clevisHgr.Diameter1 / 2, System.Math.Atan(1) * 4));
                    arc.Transform(transform1);

                    Matrix4X4 transform = new Matrix4X4();
                    transform.SetIdentity();
                    transform.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                    arc.Transform(transform);

                    Matrix4X4 transform2 = new Matrix4X4();
                    transform2.SetIdentity();
                    transform2.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                    arc.Transform(transform2);

                    Matrix4X4 transform3 = new Matrix4X4();
                    transform3.SetIdentity();
                    transform3.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                    arc.Transform(transform3);

                    strColl12.Add(arc);

                    // The left inner side goes up to Height5. line6 then closes the profile at the
                    // start of line1.
                    Line3d line5 = new Line3d(new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, 0), new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, clevisHgr.Height5));
                    strColl12.Add(line5);

                    Line3d line6 = new Line3d(new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, clevisHgr.Height5), new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), clevisHgr.Height5));
                    strColl12.Add(line6);

                    ComplexString3d objComplexStr = new ComplexString3d(strColl12);
                    Vector geomNormal = new Vector(1, 0, 0);
                    // The depth is passed directly as Width2 with a unit direction, which gives
                    // the same depth as the Width2-long vectors used elsewhere.
                    Projection3d PlateShape = new Projection3d(objComplexStr, geomNormal, clevisHgr.Width2, true);
                    PlateShape.Transform(matrix);

                    outputs.Add(outputName + "BotShp", PlateShape);
                }
                else if (clevisHgr.ClevisBotShp == 2)
                {
                    // Bottom shape 2 replaces the semicircle with a V. The outer corners at z =
                    // -Height6 on each side meet at the apex (0, -Height7), and the inner outline
                    // repeats that shape offset inward. Eleven points, the last equal to the
                    // first.
                    Collection<Position> positions = new Collection<Position>();
                    positions.Add(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), clevisHgr.Height5));
                    positions.Add(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), -clevisHgr.Height6));
                    positions.Add(new Position(-clevisHgr.Width2 / 2, 0, -clevisHgr.Height7));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2,
                       -clevisHgr.Height6));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2,
                        clevisHgr.Height5));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, clevisHgr.Height5));

                    // The inner side corner sits Thickness2 × sin(π/4) ≈ 0.707 × Thickness2 above
                    // the outer one, 7.07 for a Thickness2 of 10.
                    positions.Add(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, -clevisHgr.Height6
                        + clevisHgr.Thickness2 * System.Math.Sin(System.Math.Atan(1) * 4 / 4)));

                    // The inner apex sits Thickness2/sin(π/4) ≈ 1.414 × Thickness2 above the outer
                    // apex, 14.14 for a Thickness2 of 10.
                    positions.Add(new Position(-clevisHgr.Width2 / 2, 0, -clevisHgr.Height7
                        + clevisHgr.Thickness2 / System.Math.Sin(System.Math.Atan(1) * 4 / 4)));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, -clevisHgr.Height6
                        + clevisHgr.Thickness2 * System.Math.Sin(System.Math.Atan(1) * 4 / 4)));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, clevisHgr.Height5));

                    positions.Add(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2), clevisHgr.Height5));

                    Collection<ICurve> strColl8 = new Collection<ICurve>();
                    strColl8.Add(new LineString3d(positions));
                    Vector geomNormal = new Vector(clevisHgr.Width2, 0, 0);
                    // Extruded along +X by Width2, the length of geomNormal.
                    Projection3d PlateShape = new Projection3d(new ComplexString3d(strColl8), geomNormal, geomNormal.Length, true);
                    PlateShape.Transform(matrix);

                    outputs.Add(outputName + "BotShp", PlateShape);
                }

                // The wrap and liner are built only for bottom shapes 1 and 2, and only when
                // Height8 is positive and at least one of Thickness3 and Thickness4 is positive.
                // Their sides run from z = 0 to Height8 and their arcs use the same four
                // transforms as the strap.
                if (clevisHgr.ClevisBotShp == 1 || clevisHgr.ClevisBotShp == 2)
                {
                    if ((clevisHgr.Thickness3 > 0 || clevisHgr.Thickness4 > 0) && clevisHgr.Height8 > 0)
                    {
                        // If Thickness4 is at least Thickness3 (within 1e-06), a WRAP is built: a
                        // band Thickness4 thick, centred on the strap's mid-thickness radius
                        // Diameter1/2 + Thickness2/2. Otherwise a LINER is built: a band
                        // Thickness3 thick just inside the pipe radius. For example, Diameter1
                        // 100, Thickness2 10 and Thickness4 4 give wrap radii 57 and 53, while
                        // Thickness3 6 with Thickness4 0 gives liner radii 50 and 44.
                        if (clevisHgr.Thickness4 > clevisHgr.Thickness3 - 1e-06)
                        {
                            Collection<ICurve> strColl9 = new Collection<ICurve>();

                            // Left outer face of the wrap, from Height8 down to z = 0.
                            Line3d line7 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) - clevisHgr.Thickness4 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) - clevisHgr.Thickness4 / 2, 0));
                            strColl9.Add(line7);

                            SymbolGeometryHelper geomHelper21 = new SymbolGeometryHelper();
                            geomHelper21.ActivePosition = new Position(0, 0, 0);
                            geomHelper21.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                            Matrix4X4 Rotationize2 = new Matrix4X4();
                            Rotationize2.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                            // The outer wrap arc's radius matches line7 and line8.
                            Arc3d arc21 = new Arc3d(geomHelper21.CreateArc(null,
                                clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 + clevisHgr.Thickness4 / 2, System.Math.Atan(1) * 4));

                            arc21.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                            arc21.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                            arc21.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                            arc21.Transform(Rotationize2);

                            strColl9.Add(arc21);

                            Line3d line8 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 + clevisHgr.Thickness4 / 2, 0),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 + clevisHgr.Thickness4 / 2, clevisHgr.Height8));
                            strColl9.Add(line8);

                            // Top edge of the right side at Height8, stepping inward by
                            // Thickness4.
                            Line3d line9 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 + clevisHgr.Thickness4 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 - clevisHgr.Thickness4 / 2, clevisHgr.Height8));
                            strColl9.Add(line9);

                            Line3d line10 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 - clevisHgr.Thickness4 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 - clevisHgr.Thickness4 / 2, 0));
                            strColl9.Add(line10);

                            SymbolGeometryHelper geomHelper2 = new SymbolGeometryHelper();
                            geomHelper2.ActivePosition = new Position(0, 0, 0);
                            geomHelper2.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                            Matrix4X4 Rotationize = new Matrix4X4();
                            Rotationize.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                            // The inner wrap arc's radius is Thickness4 smaller than the outer
                            // one.
                            Arc3d arc2 = new Arc3d(geomHelper2.CreateArc(null, clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2 - clevisHgr.Thickness4 / 2, System.Math.Atan(1) * 4));
                            arc2.Transform(Rotationize);

                            Rotationize = new Matrix4X4();
                            Rotationize.SetIdentity();
                            Rotationize.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                            arc2.Transform(Rotationize);

                            Rotationize = new Matrix4X4();
                            Rotationize.SetIdentity();
                            Rotationize.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                            arc2.Transform(Rotationize);

                            Rotationize = new Matrix4X4();
                            Rotationize.SetIdentity();
                            Rotationize.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                            arc2.Transform(Rotationize);

                            strColl9.Add(arc2);

                            Line3d line11 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) + clevisHgr.Thickness4 / 2, 0),
                                new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) + clevisHgr.Thickness4 / 2, clevisHgr.Height8));
                            strColl9.Add(line11);

                            // Closes the profile back at the start of line7.
                            Line3d line12 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) + clevisHgr.Thickness4 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 + clevisHgr.Thickness2 / 2) - clevisHgr.Thickness4 / 2, clevisHgr.Height8));
                            strColl9.Add(line12);

                            ComplexString3d objComplexStr = new ComplexString3d(strColl9);

                            Vector geomNormal4 = new Vector(clevisHgr.Width2, 0, 0);

                            Projection3d Plate_Wrap = new Projection3d(objComplexStr, geomNormal4, geomNormal4.Length, true);

                            Plate_Wrap.Transform(matrix);
                            // Stored under WRAP. The other branch uses LINER, so at most one of
                            // the two is added.
                            outputs.Add(outputName + "WRAP", Plate_Wrap);
                        }
                        else
                        {
                            // The liner band lies between Diameter1/2 - Thickness3 and
                            // Diameter1/2, inside the strap's inner face.
                            Collection<ICurve> strColl10 = new Collection<ICurve>();

                            Line3d line13 = new Line3d(new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, 0));
                            strColl10.Add(line13);

                            SymbolGeometryHelper geomHelper22 = new SymbolGeometryHelper();
                            geomHelper22.ActivePosition = new Position(0, 0, 0);
                            geomHelper22.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                            Matrix4X4 Rotationize2 = new Matrix4X4();
                            Rotationize2.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                            // The outer liner arc lies on the pipe radius Diameter1/2.
                            Arc3d arc22 = new Arc3d(geomHelper22.CreateArc(null, clevisHgr.Diameter1 / 2, System.Math.Atan(1) * 4));
                            arc22.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                            arc22.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                            arc22.Transform(Rotationize2);

                            Rotationize2 = new Matrix4X4();
                            Rotationize2.SetIdentity();
                            Rotationize2.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                            arc22.Transform(Rotationize2);

                            strColl10.Add(arc22);

                            Line3d line14 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, 0),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, clevisHgr.Height8));
                            strColl10.Add(line14);

                            // Top of the right side, stepping inward by Thickness3.
                            Line3d line15 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3, clevisHgr.Height8));
                            strColl10.Add(line15);

                            Line3d line16 = new Line3d(new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3, clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3, 0));
                            strColl10.Add(line16);

                            SymbolGeometryHelper geomHelper3 = new SymbolGeometryHelper();
                            geomHelper3.ActivePosition = new Position(0, 0, 0);
                            geomHelper3.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                            Matrix4X4 Rotationize3 = new Matrix4X4();
                            Rotationize3.Rotate(System.Math.Atan(1) * 4, new Vector(0, 0, 1));
                            // The inner liner arc's radius is Diameter1/2 - Thickness3, which is
                            // zero when Thickness3 equals Diameter1/2.
                            Arc3d arc3 = new Arc3d(geomHelper3.CreateArc(null, clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3, System.Math.Atan(1) * 4));
                            arc3.Transform(Rotationize3);

                            Rotationize3 = new Matrix4X4();
                            Rotationize3.SetIdentity();
                            Rotationize3.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(1, 0, 0));
                            arc3.Transform(Rotationize3);

                            Rotationize3 = new Matrix4X4();
                            Rotationize3.SetIdentity();
                            Rotationize3.Translate(new Vector(0, -clevisHgr.Width2 / 2, 0));
                            arc3.Transform(Rotationize3);

                            Rotationize3 = new Matrix4X4();
                            Rotationize3.SetIdentity();
                            Rotationize3.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                            arc3.Transform(Rotationize3);

                            strColl10.Add(arc3);

                            Line3d line17 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3), 0),
                                new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3), clevisHgr.Height8));
                            strColl10.Add(line17);

                            Line3d line18 = new Line3d(new Position(-clevisHgr.Width2 / 2, -(clevisHgr.Diameter1 / 2 - clevisHgr.Thickness3), clevisHgr.Height8),
                                new Position(-clevisHgr.Width2 / 2, -clevisHgr.Diameter1 / 2, clevisHgr.Height8));
                            strColl10.Add(line18);

                            ComplexString3d objComplexStr = new ComplexString3d(strColl10);
                            Vector geomNormal = new Vector(1, 0, 0);
                            Projection3d PlateShape = new Projection3d(objComplexStr, geomNormal, clevisHgr.Width2, true);

                            PlateShape.Transform(matrix);
                            outputs.Add(outputName + "LINER", PlateShape);
                        }
                    }
                }

                // The spacer is added only for bottom shapes 1 and 2, and only when Pin2Diameter
                // is at least Pin1Diameter (within 1e-06). A thinner Pin2Diameter adds nothing.
                if (clevisHgr.ClevisBotShp == 1 || clevisHgr.ClevisBotShp == 2)
                {
                    if (clevisHgr.Pin2Diameter > clevisHgr.Pin1Diameter - 1e-06)
                    {
                        SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();

                        // The axis lies along Y with length Pin2Length (default Diameter1) and is
                        // centred at z = Height2 like the pin. The radius is Pin2Diameter/2.
                        Vector geomNormal = new Position(0, clevisHgr.Pin2Length / 2, clevisHgr.Height2).Subtract(new Position(0, -clevisHgr.Pin2Length / 2, clevisHgr.Height2));

                        Vector horizontalNormal = geomNormal.GetOrthogonalVector();

                        geomHelper.ActivePosition = new Position(0, -clevisHgr.Pin2Length / 2, clevisHgr.Height2);
                        geomHelper.SetOrientation(geomNormal, horizontalNormal);

                        Projection3d Cylinder_Shp = geomHelper.CreateCylinder(null, clevisHgr.Pin2Diameter / 2, geomNormal.Length);
                        Cylinder_Shp.Transform(matrix);
                        outputs.Add(outputName + "SPACER", Cylinder_Shp);
                    }

                }

                else if (clevisHgr.ClevisBotShp == 3)
                {
                    // Bottom shape 3 builds two half-rollers instead: cones from radius
                    // Pin2Diameter/2 to Diameter2/2, each Pin2Length/2 long. A Diameter2 of
                    // exactly zero skips both, for example an unset Diameter2 with a Pin2Diameter
                    // of zero.
                    if (clevisHgr.Diameter2 != 0)
                    {
                        SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                        geomHelper.ActivePosition = new Position(0, 0, 0);

                        Vector xyNormal = new Vector(0, 0, 1);
                        Vector yzNormal = new Vector(0, 1, 0);

                        geomHelper.SetOrientation(xyNormal, yzNormal);

                        Cone3d cone3d = geomHelper.CreateCone(null, clevisHgr.Pin2Diameter / 2, clevisHgr.Diameter2 / 2, clevisHgr.Pin2Length / 2);

                        Matrix4X4 trans1 = new Matrix4X4();
                        trans1.SetIdentity();
                        // This cone turns +π/2 about Y and the second turns -π/2, so the two
                        // halves point opposite ways along the same line.
                        trans1.Rotate(System.Math.Atan(1) * 4 / 2, new Vector(0, 1, 0));
                        cone3d.Transform(trans1);

                        Matrix4X4 trans2 = new Matrix4X4();
                        trans2.SetIdentity();
                        // Lifts the cone to z = Height2 before the last two turns.
                        trans2.Translate(new Vector(0, 0, clevisHgr.Height2));
                        cone3d.Transform(trans2);

                        Matrix4X4 trans4 = new Matrix4X4();
                        trans4.SetIdentity();
                        // A turn of 3π/2 about Z leaves heights unchanged.
                        trans4.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                        cone3d.Transform(trans4);

                        Matrix4X4 trans3 = new Matrix4X4();
                        trans3.SetIdentity();
                        // A turn of π about X maps z to -z, so the cone ends at z = -Height2, the
                        // same height as the shape-3 BOLT.
                        trans3.Rotate(System.Math.Atan(1) * 4, new Vector(1, 0, 0));
                        cone3d.Transform(trans3);

                        cone3d.Transform(matrix);//this would lead the spanner get through the plate orz
                        // Right and left halves are stored under R_ROLL and L_ROLL.
                        outputs.Add(outputName + "R_ROLL", cone3d);

                        SymbolGeometryHelper geomHelper2 = new SymbolGeometryHelper();
                        geomHelper2.ActivePosition = new Position(0, 0, 0);
                        geomHelper2.SetOrientation(new Vector(0, 0, 1), new Vector(0, 1, 0));

                        // The second half-roller has the same radii and length as the first.
                        Cone3d cone2 = geomHelper2.CreateCone(null, clevisHgr.Pin2Diameter / 2, clevisHgr.Diameter2 / 2, clevisHgr.Pin2Length / 2);

                        Matrix4X4 trans12 = new Matrix4X4();
                        trans12.SetIdentity();
                        trans12.Rotate(-System.Math.Atan(1) * 4 / 2, new Vector(0, 1, 0));
                        cone2.Transform(trans12);

                        Matrix4X4 trans22 = new Matrix4X4();
                        trans22.SetIdentity();
                        trans22.Translate(new Vector(0, 0, clevisHgr.Height2));
                        cone2.Transform(trans22);

                        Matrix4X4 trans42 = new Matrix4X4();
                        trans42.SetIdentity();
                        trans42.Rotate(4.7123889803846897, new Vector(0, 0, 1));
                        cone2.Transform(trans42);

                        Matrix4X4 trans32 = new Matrix4X4();
                        trans32.SetIdentity();
                        trans32.Rotate(System.Math.Atan(1) * 4, new Vector(1, 0, 0));
                        cone2.Transform(trans32);

                        cone2.Transform(matrix);//this would lead the spanner get through the plate orz
                        outputs.Add(outputName + "L_ROLL", cone2);
                    }
                }

                // Warnings are reported only after all geometry is built, so inputs that trigger a
                // message still produce solids from the adjusted values. The messages are joined
                // with no separator.
                if (sbError.Length != 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, sbError.ToString());
                }
            }
            catch
            {
                // Any exception lands here. An existing message, such as one set before this call,
                // is kept, so this error appears only when none was set.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(243, "Error in AddClevisHanger"));
                    
                return;
            }
        }

       
    }

  

   
}
