using System;
using System.Text;

using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

using System.Collections.Generic;
using System.Linq;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using SLC = SmartPartLocalizer;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds the pipe clamp to a symbol
        /// </summary>
        /// <param name="pipeClamp">Structure pipe clamp containing input values</param>
        /// <param name="matrix">Matrix to position all outputs</param>
        /// <param name="outputs">Symbol outputs</param>
        /// <param name="outputName">Optional name to give outputs</param>
        public void AddPipeClamp(
            PipeClampInputs pipeClamp, Matrix4X4 matrix,
            OutputDictionary outputs, string outputName)
        {
            // Any exception from validation, geometry creation or the transform loop is caught
            // below and turned into a message, so the caller never sees it thrown. Outputs added
            // before the failure are not removed from the dictionary.
            try
            {
                // Rotation in radians handed to the clamp, bolt and gusset builders. It stays 0
                // for configuration 1 and is set from newAngle2 in configurations 2, 3 and 7;
                // configurations 4, 5 and 6 pass a fixed quarter turn instead.
                double rotAngle = 0.0;
                // Angle1 in degrees after the conversion below. The gusset branches test this
                // value for exactly 180, which is what a near-zero Angle1 produces.
                double newAngle1 = 0.0;
                // Angle3 in degrees. It is only read when building rotAngle, where it is turned
                // back into radians.
                double newAngle2 = 0.0;
                // Six bolt rows of four fields each: offset, quantity, locate-by and location, in
                // that order. Row n therefore occupies indices 4(n-1) through 4(n-1)+3.
                string[] rowStr = new string[6 * 4];

                // Collects every warning text from the checks below in order, with no separator
                // added between them. It is published as a single warning only after the geometry
                // has been built.
                StringBuilder angleMessage = new StringBuilder();
                // Used only to build the liner cylinder near the end of the method.
                SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();

                //Converts angles to degrees
                if (pipeClamp.Angle1 < -0.999999 || pipeClamp.Angle1 > 0.999999)
                    newAngle1 = pipeClamp.Angle1 * 180 / Math.PI;
                // 57.29577951308232 is 180/π, so this converts radians to degrees. Unlike the
                // other two angles, the result is written back into pipeClamp.Angle2 itself
                // instead of into a local.
                if (pipeClamp.Angle2 != 0)
                    pipeClamp.Angle2 = pipeClamp.Angle2 * 57.29577951308232;
                // A zero Angle3 leaves newAngle2 at 0. Configurations 2, 3 and 7 read that as the
                // case that selects their default rotation.
                if (pipeClamp.Angle3 != 0)
                    newAngle2 = pipeClamp.Angle3 * 57.29577951308232;
                // Together with the first test, this splits Angle1 into two bands. Magnitudes
                // above 0.999999 are taken as radians and converted (π gives 180, 2.0 gives about
                // 114.59), while values in (-0.999999, 0.999999] become 180. A value of exactly
                // -0.999999 falls in neither band and leaves newAngle1 at 0 until the negative
                // check below.
                if (pipeClamp.Angle1 > -0.999999 && pipeClamp.Angle1 <= 0.999999)
                    newAngle1 = 180;

                //message reporting
                //Checking invalid inputs
                if (pipeClamp.Diameter1 <= 0)
                    angleMessage.Append(SLC.GetString(
                        26, 
                        "Diameter1 must be greater than zero"));
                // Each check calls SLC.GetString with a message number and an English text and
                // appends the result. A check never stops the build. Only the Angle1 check here
                // and the per-configuration checks below also replace a value.
                if (pipeClamp.Thickness1 <= 0)
                    angleMessage.Append(SLC.GetString(
                        108, 
                        "Thickness1 must be greater than zero"));
                // Width1 counts as zero when it lies strictly within ±0.000001, so tiny rounding
                // noise is caught as well as an exact 0.
                if (pipeClamp.Width1 > -0.000001 && pipeClamp.Width1 < 0.000001)
                    angleMessage.Append(SLC.GetString(
                        104, 
                        "Width1 can not be equal to zero"));
                // Gaps may be exactly zero; only a negative gap is reported.
                if (pipeClamp.Gap1 < 0)
                    angleMessage.Append(SLC.GetString(
                        34, 
                        "Gap1 can not be a negative number"));
                if (pipeClamp.Gap2 < 0)
                    angleMessage.Append(SLC.GetString(
                        109, 
                        "Gap2 can not be a negative number"));
                // For a negative Angle1 this overrides the conversion above: newAngle1 becomes the
                // absolute value of Angle1 as given. So Angle1 = -3.14159 ends as 3.14159 rather
                // than -180, and Angle1 = -0.5 ends as 0.5 instead of 180, which then skips the
                // gussets.
                if (pipeClamp.Angle1 < 0)
                {
                    angleMessage.Append(SLC.GetString(
                        110, 
                        "Angle1 must be 0 or greater.  Using the absolute value of Angle1"));
                    newAngle1 = Math.Abs(pipeClamp.Angle1);
                }
                // A non-zero ShapeType asks for a side connector. Every configuration that builds
                // one also requires Width5 > 0, so this warning matches the case where the
                // connector is left out.
                if (pipeClamp.ShapeType != 0)
                {
                    if (pipeClamp.Width5 <= 0)
                        angleMessage.Append(SLC.GetString(
                            111, 
                            "Width5 must be greater then 0 to place side connector.  Ignoring side connector"));
                }
                // Warns only when both widths are negative; a single negative width passes this
                // check.
                if (pipeClamp.Width1 < 0 && pipeClamp.Width2 < 0)
                    angleMessage.Append(SLC.GetString(
                        112, 
                        "Width1 or Width2 must be a positive number"));

                // The rows are turned into text here, before the switch. Offsets corrected later
                // inside the switch change BoltRow1.Offset and BoltRow2.Offset and are written
                // back into these strings.
                rowStr[0] = pipeClamp.BoltRow1.Offset.ToString();
                rowStr[1] = pipeClamp.BoltRow1.MultiQty.ToString();
                rowStr[2] = pipeClamp.BoltRow1.MultiLocateBy.ToString();
                rowStr[3] = pipeClamp.BoltRow1.MultiLocation.ToString();
                // Row 2 starts at index 4. Configuration 5 rewrites rowStr[4] when it corrects
                // BoltRow2.Offset.
                rowStr[4] = pipeClamp.BoltRow2.Offset.ToString();
                rowStr[5] = pipeClamp.BoltRow2.MultiQty.ToString();
                rowStr[6] = pipeClamp.BoltRow2.MultiLocateBy.ToString();
                rowStr[7] = pipeClamp.BoltRow2.MultiLocation.ToString();
                rowStr[8] = pipeClamp.BoltRow3.Offset.ToString();
                rowStr[9] = pipeClamp.BoltRow3.MultiQty.ToString();
                rowStr[10] = pipeClamp.BoltRow3.MultiLocateBy.ToString();
                rowStr[11] = pipeClamp.BoltRow3.MultiLocation.ToString();
                rowStr[12] = pipeClamp.BoltRow4.Offset.ToString();
                rowStr[13] = pipeClamp.BoltRow4.MultiQty.ToString();
                rowStr[14] = pipeClamp.BoltRow4.MultiLocateBy.ToString();
                rowStr[15] = pipeClamp.BoltRow4.MultiLocation.ToString();
                rowStr[16] = pipeClamp.BoltRow5.Offset.ToString();
                rowStr[17] = pipeClamp.BoltRow5.MultiQty.ToString();
                rowStr[18] = pipeClamp.BoltRow5.MultiLocateBy.ToString();
                rowStr[19] = pipeClamp.BoltRow5.MultiLocation.ToString();
                rowStr[20] = pipeClamp.BoltRow6.Offset.ToString();
                rowStr[21] = pipeClamp.BoltRow6.MultiQty.ToString();
                rowStr[22] = pipeClamp.BoltRow6.MultiLocateBy.ToString();
                rowStr[23] = pipeClamp.BoltRow6.MultiLocation.ToString();

                // Configurations 1 to 7 each build the clamp body and their own extras. Any other
                // value builds nothing here, yet the liner, the warning and the matrix transform
                // below still run.
                switch ((int)pipeClamp.ClampCfg)
                {
                    // Configuration 1 builds every part unrotated, with rotation 0 and the last
                    // flag false.
                    case 1:
                        // A near-zero first-row offset is replaced by the clamp's outer radius,
                        // Diameter1/2 + Thickness1. With Diameter1 0.1 and Thickness1 0.005 that
                        // is 0.055. rowStr[0] must be refreshed because the strings were made
                        // before this repair.
                        if (pipeClamp.BoltRow1.Offset > -0.000001 && pipeClamp.BoltRow1.Offset <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                113, 
                                "Offset1 must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.BoltRow1.Offset = pipeClamp.Diameter1 / 2 + pipeClamp.Thickness1;
                            rowStr[0] = pipeClamp.BoltRow1.Offset.ToString();
                        }

                        // Length and Width3 are passed as 0.0 here; only configuration 7 hands
                        // real values to AddClamp.
                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, 
                            pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, newAngle1, 
                            0.0, 0.0, outputs, outputName, "Clamp", rotAngle, false);

                        // The bolt rows get the same angle and rotation as the clamp body so that
                        // they line up with it.
                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, outputs, 
                            outputName, rotAngle, false);

                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 
                                0.0, pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 0.0, 
                                outputs, outputName, false);

                        //Side clamps only
                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                            pipeClamp.Thickness1, pipeClamp.Thickness2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, 
                            pipeClamp.Width1, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Dim1, pipeClamp.Dim2, 
                            outputs, outputName, 0.0, false, true, true);

                        break;
                    // Configuration 2 repeats configuration 1 but turns the clamp by rotAngle, a
                    // quarter turn plus Angle3.
                    case 2:
                        // Same outer-radius repair of the first-row offset as in configuration 1.
                        if (pipeClamp.BoltRow1.Offset > -0.000001 && pipeClamp.BoltRow1.Offset <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                113, 
                                "Offset1 must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.BoltRow1.Offset = pipeClamp.Diameter1 / 2 + pipeClamp.Thickness1;
                            rowStr[0] = pipeClamp.BoltRow1.Offset.ToString();
                        }

                        // newAngle2 is turned back into radians here, so rotAngle equals π/2 +
                        // Angle3. For example, Angle3 = 0.5236 gives newAngle2 = 30 and rotAngle ≈
                        // 2.0944.
                        if (newAngle2 == 0.0)
                            rotAngle = Math.PI / 2;
                        else
                            rotAngle = Math.PI / 2 + (newAngle2 * Math.PI / 180);

                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, 
                            pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, 
                            newAngle1, 
                            0.0, 0.0, outputs, outputName, "clamp", rotAngle, false);

                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, outputs, 
                            outputName, rotAngle, false);

                        // The side connector is placed at a fixed quarter turn whatever Angle3 is,
                        // while the clamp and bolts follow rotAngle.
                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 0.0, 
                                pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 
                                Math.PI / 2, 
                                outputs, outputName, false);

                        // The gussets follow rotAngle and appear only for a 180-degree clamp with
                        // a non-zero Thickness2.
                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                            pipeClamp.Thickness1, pipeClamp.Thickness2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, 
                            pipeClamp.Width1, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Dim1, pipeClamp.Dim2, 
                            outputs, outputName, rotAngle, 
                            false, true, true);
                        break;
                    // Configuration 3 does not repair the first-row offset; it checks Width3 only.
                    case 3:
                        // The bound is the outside diameter, Diameter1 + 2·Thickness1; 0.1 and
                        // 0.005 give 0.11. Only a warning is added and Width3 keeps its value.
                        if (pipeClamp.Width3 > pipeClamp.Diameter1 + pipeClamp.Thickness1 * 2)
                            angleMessage.Append(SLC.GetString(
                                114, 
                                "Width3 can not be greater than the outside diameter of the pipe"));

                        // Same rotation rule as configuration 2.
                        if (newAngle2 == 0.0)
                            rotAngle = Math.PI / 2;
                        else
                            rotAngle = Math.PI / 2 + (newAngle2 * Math.PI / 180);

                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, 
                            pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, newAngle1, 
                            0.0, 0.0, outputs, outputName, "Clamp", rotAngle, false);

                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, outputs, 
                            outputName, rotAngle, false);

                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 0.0, 
                                pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 
                                Math.PI / 2.0, 
                                outputs, outputName, false);

                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                            pipeClamp.Thickness1, pipeClamp.Thickness2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, pipeClamp.Width1, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Dim1, pipeClamp.Dim2, 
                            outputs, outputName, 
                            rotAngle, false, true, true);
                        break;
                    // Configuration 4 draws no bolt rows. The clamp, gussets and side connector
                    // are all fixed at a quarter turn.
                    case 4:
                        // Width3 is first capped at Height1 + Height2 and only then tested for
                        // zero. So with both heights 0 and Width3 0.05, the cap drops it to 0 and
                        // the next check replaces it with the outside diameter.
                        if (pipeClamp.Width3 > pipeClamp.Height1 + pipeClamp.Height2)
                        {
                            angleMessage.Append(SLC.GetString(
                                115, 
                                "Width3 is greater than the heights of the pipe clamp"));
                            pipeClamp.Width3 = pipeClamp.Height1 + pipeClamp.Height2;
                        }
                        if (pipeClamp.Width3 > -0.000001 && pipeClamp.Width3 <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                138, 
                                "Width3 must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.Width3 = pipeClamp.Diameter1 + (2 * pipeClamp.Thickness1);
                        }

                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, 
                            pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, newAngle1, 
                            0.0, 0.0, outputs, outputName, 
                            "Clamp", Math.PI / 2, false);

                        // Unlike the other configurations, the gussets here need only a non-zero
                        // Thickness2; newAngle1 is not tested.
                        if (pipeClamp.Thickness2 != 0)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                            pipeClamp.Thickness1, pipeClamp.Thickness2, 
                            pipeClamp.Gap1, 
                            pipeClamp.Gap2, pipeClamp.Width1, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Dim1, pipeClamp.Dim2, 
                            outputs, outputName, 
                            Math.PI / 2, 
                            false, true, true);

                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 0.0, 
                                pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 
                                Math.PI / 2, outputs, outputName, false);

                        break;
                    // Configuration 5 builds at a fixed quarter turn, ignores Angle3, and passes
                    // true as the last flag to every builder.
                    case 5:
                        // Here the near-zero offset is replaced by Diameter1/2 plus the offset
                        // itself, which gives roughly the pipe radius. Diameter1 0.1 gives about
                        // 0.05, without the clamp thickness added in configurations 1 and 2.
                        if (pipeClamp.BoltRow1.Offset > -0.000001 && pipeClamp.BoltRow1.Offset <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                113, 
                                "Offset1 must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.BoltRow1.Offset = pipeClamp.Diameter1 / 2 + pipeClamp.BoltRow1.Offset;
                            rowStr[0] = pipeClamp.BoltRow1.Offset.ToString();
                        }
                        // The second bolt row gets the same repair, and its text lands in
                        // rowStr[4], the row-2 offset slot.
                        if (pipeClamp.BoltRow2.Offset > -0.000001 && pipeClamp.BoltRow2.Offset <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                116, 
                                "Offset2S must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.BoltRow2.Offset = pipeClamp.Diameter1 / 2 + pipeClamp.BoltRow2.Offset;
                            rowStr[4] = pipeClamp.BoltRow2.Offset.ToString();
                        }

                        // The last argument is true here and in the bolt, gusset and
                        // side-connector calls of this configuration.
                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, 
                            pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, 
                            newAngle1, 0.0, 0.0, 
                            outputs, outputName, "Clamp", Math.PI / 2, true);

                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, outputs, outputName, 
                            Math.PI / 2, true);

                        // Side clamps only
                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                                pipeClamp.Thickness1, pipeClamp.Thickness2, 
                                pipeClamp.Gap1, pipeClamp.Gap2, 
                                pipeClamp.Width1, 
                                pipeClamp.Height1, pipeClamp.Height2, 
                                pipeClamp.Dim1, pipeClamp.Dim2, 
                                outputs, outputName, 
                                Math.PI / 2, true, true, true);

                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 
                                0.0, pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 
                                Math.PI / 2, outputs, outputName, true);
                        break;
                    // Configuration 6 matches configuration 5 except that it repairs Width3
                    // instead of the bolt offsets.
                    case 6:
                        if (pipeClamp.Width3 > -0.000001 && pipeClamp.Width3 <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                138, 
                                "Width3 must be greater then 0.  Using the outside diameter of the pipe clamp"));
                            pipeClamp.Width3 = pipeClamp.Diameter1 + 2 * pipeClamp.Thickness1;
                        }

                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, 
                            pipeClamp.Gap1, pipeClamp.Gap2, newAngle1, 0.0, 0.0, 
                            outputs, outputName, "Clamp", Math.PI / 2, true);

                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, 
                            outputs, outputName, Math.PI / 2, true);

                        // Side clamps only
                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                                pipeClamp.Thickness1, pipeClamp.Thickness2, 
                                pipeClamp.Gap1, pipeClamp.Gap2, 
                                pipeClamp.Width1, 
                                pipeClamp.Height1, pipeClamp.Height2, 
                                pipeClamp.Dim1, pipeClamp.Dim2, 
                                outputs, outputName, 
                                Math.PI / 2, true, true, true);

                        if (pipeClamp.ShapeType != 0 && pipeClamp.Width5 > 0)
                            CreateSideConnection(
                                pipeClamp.Diameter1, pipeClamp.Thickness1, 
                                pipeClamp.Thickness3, pipeClamp.Width5, 
                                pipeClamp.Width6, 0.0, 
                                pipeClamp.Diameter1 / 2, pipeClamp.Thickness1, 
                                Convert.ToInt64(pipeClamp.ShapeType), 
                                Math.PI / 2, outputs, outputName, true);
                        break;
                    case 7:
                        // This check is one-sided, so any Height2 at or below 0.000001, negative
                        // values included, is replaced by Height1.
                        if (pipeClamp.Height2 <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                117, 
                                "Height2 must be greater than 0.  Using the value for height1"));
                            pipeClamp.Height2 = pipeClamp.Height1;
                        }
                        // A near-zero Length becomes the outer radius, Diameter1/2 + Thickness1.
                        if (pipeClamp.Length > -0.000001 && pipeClamp.Length <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                357, 
                                "Length must be greater then zero"));
                            pipeClamp.Length = pipeClamp.Diameter1 / 2 + pipeClamp.Thickness1;
                        }
                        // newAngle1 close to 360 (Angle1 about 2π) sets Length to 0 after the
                        // repair just above, so that repair does not survive for a full ring.
                        if (newAngle1 > 359.999999 && newAngle1 < 360.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                358, 
                                "Offset PipeClamp Configuration is not applicable for a SplitPipe Ring"));
                            pipeClamp.Length = 0;
                        }
                        // Height2 has already been repaired by this point. With Height1 0.03 and
                        // Height2 0, Height2 becomes 0.03 and a missing Width3 becomes 0.06.
                        if (pipeClamp.Width3 <= 0.000001)
                        {
                            angleMessage.Append(SLC.GetString(
                                359, 
                                "Width3 is needed, Setting it to Height1 + Height2"));
                            pipeClamp.Width3 = pipeClamp.Height1 + pipeClamp.Height2;
                        }

                        // Configuration 7 rotates the opposite way: a zero Angle3 gives -π/2,
                        // otherwise rotAngle is -Angle3 in radians with no quarter-turn offset. So
                        // 0.5236 gives -0.5236.
                        if (newAngle2 == 0.0)
                            rotAngle = -Math.PI / 2;
                        else
                            rotAngle = -(newAngle2 * Math.PI / 180);

                        // The only configuration that passes Length and Width3 to AddClamp.
                        AddClamp(
                            pipeClamp.Diameter1, pipeClamp.Thickness1, pipeClamp.Width1, pipeClamp.Width2, 
                            pipeClamp.Height1, pipeClamp.Height2, pipeClamp.Gap1, pipeClamp.Gap2, newAngle1, 
                            pipeClamp.Length, pipeClamp.Width3, outputs, outputName, 
                            "Clamp", rotAngle, false);

                        AddBoltRows(pipeClamp.Width1, rowStr, pipeClamp.Pin1Diameter, 
                            pipeClamp.Pin1Length, newAngle1, outputs, outputName, rotAngle, false);

                        // The gussets here use a fixed quarter turn rather than rotAngle and false
                        // for the last flag. Configuration 7 builds no side connector.
                        if (pipeClamp.Thickness2 != 0 && newAngle1 == 180)
                            AddGussets(pipeClamp.Diameter1, pipeClamp.Width2, 
                                pipeClamp.Thickness1, pipeClamp.Thickness2, 
                                pipeClamp.Gap1, pipeClamp.Gap2, 
                                pipeClamp.Width1, 
                                pipeClamp.Height1, pipeClamp.Height2, 
                                pipeClamp.Dim1, pipeClamp.Dim2, 
                                outputs, outputName, 
                                Math.PI / 2, false, true, false);
                        break;
                }

                //Adds the liner
                if (pipeClamp.Diameter4 > 0 && pipeClamp.Width4 > 0)
                {
                    // The liner is built only when both Diameter4 and Width4 are positive.
                    // Configurations 4 and 5 start it half of Width4 back along Z, and all others
                    // start it half of Width4 back along X. Both branches set the same
                    // orientation, so only the start point differs.
                    if (pipeClamp.ClampCfg == 5 || pipeClamp.ClampCfg == 4)
                    {
                        geomHelper.ActivePosition = new Position(
                            0.0, 0.0, -pipeClamp.Width4 / 2);
                        geomHelper.SetOrientation(
                            new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));

                        // Radius is half of Diameter4 and length is Width4.
                        Projection3d liner = geomHelper.CreateCylinder(
                            null, pipeClamp.Diameter4 / 2, 
                            pipeClamp.Width4);

                        // The key outputName + "Liner" is also in the transform list below, so the
                        // liner is moved by the matrix like the other parts.
                        outputs.Add(outputName + "Liner", liner);
                    }
                    else
                    {
                        geomHelper.ActivePosition = new Position(
                            -pipeClamp.Width4 / 2, 0.0, 0.0);
                        geomHelper.SetOrientation(
                            new Vector(1.0, 0.0, 0.0), new Vector(0.0, 1.0, 0.0));

                        Projection3d liner = geomHelper.CreateCylinder(
                            null, pipeClamp.Diameter4 / 2, 
                            pipeClamp.Width4);

                        outputs.Add(outputName + "Liner", liner);
                    }
                }

                //Check for invalid inputs
                if (angleMessage.Length != 0)
                    this.ToDoListMessage = new 
                        ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, 
                        angleMessage.ToString());

                //Transforms all existing outputs by the matrix
                int i = 0, j = 0;
                // outputNames starts empty and grows by one slot per name. The order is side1,
                // side2, the bolts row by row, Gusset, Gusset1 to Gusset3, Nut and Liner, so with
                // every quantity at zero there are 8 names.
                string[] outputNames = new string[j];
                Geometry3d symbObject;

                // Every name gets the outputName prefix that the builders above were given.
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "side1";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "side2";

                //Setup list of bolt outputs
                if (pipeClamp.BoltRow1.MultiQty > 0)
                {
                    // Each name is the row number followed by the zero-based bolt index as text,
                    // so row 2 with MultiQty 3 yields bolt20, bolt21 and bolt22. Quantities are
                    // read from the BoltRow fields, which the switch does not change.
                    for (i = 1; i <= pipeClamp.BoltRow1.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 1 + (i - 1);
                    }
                }
                if (pipeClamp.BoltRow2.MultiQty > 0)
                {
                    for (i = 1; i <= pipeClamp.BoltRow2.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 2 + (i - 1);
                    }
                }
                if (pipeClamp.BoltRow3.MultiQty > 0)
                {
                    for (i = 1; i <= pipeClamp.BoltRow3.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 3 + (i - 1);
                    }
                }
                if (pipeClamp.BoltRow4.MultiQty > 0)
                {
                    for (i = 1; i <= pipeClamp.BoltRow4.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 4 + (i - 1);
                    }
                }
                if (pipeClamp.BoltRow5.MultiQty > 0)
                {
                    for (i = 1; i <= pipeClamp.BoltRow5.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 5 + (i - 1);
                    }
                }
                if (pipeClamp.BoltRow6.MultiQty > 0)
                {
                    for (i = 1; i <= pipeClamp.BoltRow6.MultiQty; i++)
                    {
                        Array.Resize(ref outputNames, ++j);
                        outputNames[j - 1] = outputName + "bolt" + 6 + (i - 1);
                    }
                }

                // Four gusset names plus Nut and Liner are always listed, whether or not this
                // configuration built them.
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Gusset";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Gusset1";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Gusset2";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Gusset3";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Nut";
                Array.Resize(ref outputNames, ++j);
                outputNames[j - 1] = outputName + "Liner";

                // Only names in this list are transformed; outputs under any other name keep the
                // position they were built with.
                for (i = 0; i <= j - 1; i++)
                {
                    // The explicit cast throws for an entry that is present but not a Geometry3d,
                    // which would end in the catch below.
                    symbObject = (Geometry3d)outputs[outputNames[i]];
                    //Skips outputs that were not created
                    if (symbObject != null) 
                        symbObject.Transform(matrix);
                }
            }
            catch
            {
                // Any message already set, such as the warning from this call when the failure
                // comes during the transform loop, is kept. Only an empty slot receives the
                // generic error.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SLC.GetString(118, "Error in AddPipeClamp"));
            }
        }

        /// <summary>
        /// Adds the Rod Inputs to a symbol
        /// </summary>
        /// <param name="startIndex">Starting index of the input</param>
        /// <param name="endIndex">Ending index of the input</param>
        /// <param name="additionalInputs">List to add the input to</param>
        public void AddRodInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            // RodDiameter goes at startIndex and RodTakeOut at the next index, both with a default
            // of 0.0.
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "RodDiameter", "RodDiameter", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "RodTakeOut", "RodTakeOut", 0.0, false));

            }
            catch
            {
                // Unlike AddPipeClamp, this replaces any message already set.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SLC.GetString(165, "Error in adding Rod inputs"));
            }
            // endIndex is the last index used, not the next free one: startIndex 5 yields indices
            // 5 and 6 and endIndex 6. It is assigned after the try so the out parameter is set
            // even when an add throws.
            endIndex = startIndex;
        }

        /// <summary>
        /// Adds the Clevis inputs to a symbol
        /// </summary>
        /// <param name="startIndex">Starting index of the input</param>
        /// <param name="endIndex">Ending index of the input</param>
        /// <param name="additionalInputs">List to add the input to</param>
        public void AddClevisInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            // Eleven inputs, Opening1 through Pin1Length, take consecutive indices from startIndex
            // to startIndex + 10, each with a default of 0.0.
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Opening1", "Opening1", 0.0, false));

                //Inputs for brackets 2
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter2", "Diameter2", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap2", "Gap2", 0.0, false));

                //Inputs for brackets 3
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap3", "Gap3", 0.0, false));

                //Inputs to stretch the ends of the symbol
                additionalInputs.Add(new InputDouble(++startIndex, "OverLength1", "OverLength1", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "OverLength2", "OverLength2", 0.0, false));

                //Inputs to determine the pin size
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Diameter", "Pin1Diameter", 0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length", 0.0, false));

                // The nut inputs start at startIndex + 11. The endIndex that AddNutInputs reports
                // is overwritten at the end of this method.
                AddNutInputs(++startIndex, out endIndex, additionalInputs);
                // This step plus the assignment below makes endIndex startIndex + 12. For
                // startIndex 3, Pin1Length gets 13, the nut inputs begin at 14 and endIndex is 15.
                startIndex += 1;
            }
            catch
            {
                // Replaces any message already set.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SLC.GetString(78, "Error in adding Clevis Inputs"));
            }
            // Set outside the try so the out parameter is assigned on every path. After a failure
            // it holds whatever index had been reached before the throw.
            endIndex = startIndex;
        }

        /// <summary>
        /// Adds the Clevis outputs to a symbol
        /// </summary>
        /// <param name="aspectName">Name of the aspect</param>
        /// <param name="additionalOutputs">List to add the output to</param>
        public void AddClevisOutputs(string aspectName, List<OutputDefinition> additionalOutputs)
        {
            // Six definitions are appended, each passing the same text for both constructor
            // arguments.
            try
            {
                //Outputs of the round ends for the brackets
                additionalOutputs.Add(new OutputDefinition("ClevisRoundEnds1", "ClevisRoundEnds1"));
                // Suffixes 1 and 2 give one round-end output for each of the two brackets.
                additionalOutputs.Add(new OutputDefinition("ClevisRoundEnds2", "ClevisRoundEnds2"));

                //Outputs of the side blocks for the brackets
                additionalOutputs.Add(new OutputDefinition("ClevisSideBlocks1", "ClevisSideBlocks1"));
                // The side blocks are paired the same way, one per bracket.
                additionalOutputs.Add(new OutputDefinition("ClevisSideBlocks2", "ClevisSideBlocks2"));

                //Output for the bolt
                additionalOutputs.Add(new OutputDefinition("ClevisBolt", "ClevisBolt"));

                //Output for the nut
                additionalOutputs.Add(new OutputDefinition("ClevisNut", "ClevisNut"));
            }
            catch
            {
                // Replaces any message already set.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SLC.GetString(79, "Error in adding Clevis outputs"));
            }
        }
    }
}
