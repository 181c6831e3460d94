using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.Structure.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region "SupportFunctions"

        // Moved guide code into a common function
        public void AddGuide(GuideInputs guideData, Valnovex.SP3D.Common.Middle.Matrix4X4 matrix, Valnovex.SP3D.Common.Middle.OutputDictionary outputs, string outputName)
        {       
            // Catch any errors and add them to the message string
            try
            { 

                // Every validation warning is appended here back to back. They are raised together
                // as a single information message once all checks have run, so one bad input does
                // not hide the others.
                System.Text.StringBuilder sb = new System.Text.StringBuilder();   

                // Calculate Z offset of Crossmember line
                double offsetZ = 0;
                // Y shift applied to both upright plates. It stays 0 unless the uprights are
                // reshaped to carry the horizontal part (SolidVerHorPl = 1), when it becomes
                // Offset1. offsetZ above becomes the base plate thickness only when a base plate
                // is actually built, so uprights and sections otherwise start at Z = 0.
                double dC_Xoffset = 0;


                // Create lines for CrossMember Work Points
                Line3d xline = null;
                // Paths for the two horizontal catalog sections. They are filled only in the last
                // block, when all three horizontal section keys hold real values.
                Line3d xline2 = null;

                // Instantiate the CatalogStructHelper class
                CatalogStructHelper catalogStructHelper = new CatalogStructHelper();
                // Instantiate the CrossSectionServices class
                CrossSectionServices crossSectionServices = new CrossSectionServices();

                // These are the plates that are used for the guide symbol
                PlateInputs Hplate1 = new PlateInputs();
                // The uprights and horizontal plates come in pairs. Both plates of a pair get the
                // same sizes and differ only in the Y position (and, for the uprights, the corner
                // sizes) given when they are placed.
                PlateInputs Hplate2 = new PlateInputs();
                PlateInputs Vplate1 = new PlateInputs();
                PlateInputs Vplate2 = new PlateInputs();
                PlateInputs Bplate = new PlateInputs();

                // Matrix for editing the outputs location
                Matrix4X4 bMatrix = new Matrix4X4();

                // These are the plate "heights" for the Base plate
                Bplate.thickness1 = guideData.Thickness1;
                // The base plate is not rotated, so width1 runs along X and length1 along Y.
                // Length1 therefore sets its extent along the guide and Width1 its extent across
                // it; the plate is later shifted back by half of each to centre it on the origin.
                Bplate.width1 = guideData.Length1;
                Bplate.length1 = guideData.Width1;

                // For horizontal plates with width3 > 0, guide height must be between 2 horizontal plates
                if (guideData.Width3 != 0 && guideData.GuideHeight != 0)
                {
                    // Derives Thickness3 so the top of the horizontal part lands GuideHeight above
                    // the top of the base plate. With GuideHeight 0.1 and Thickness2 0.03,
                    // Thickness3 becomes 0.07. The value is written back into guideData and must
                    // be set before the horizontal plates copy Thickness3 below. When GuideHeight
                    // does not exceed Thickness2, the given Thickness3 is kept.
                    if (guideData.GuideHeight > guideData.Thickness2)
                    {
                        guideData.Thickness3 = guideData.GuideHeight - guideData.Thickness2;
                    }
                }

                // These are the plate "heights" for the vertical plates
                Vplate1.thickness1 = guideData.Length2;
                Vplate1.width1 = guideData.Width2;
                Vplate1.length1 = guideData.Thickness2;

                // Vplate2 starts identical to Vplate1. Only its placement and, in the merged case,
                // its corner sizes differ.
                Vplate2.thickness1 = guideData.Length2;
                Vplate2.width1 = guideData.Width2;
                Vplate2.length1 = guideData.Thickness2;

                // These are the plate "heights" for the horizontal plates
                Hplate1.thickness1 = guideData.Length3;
                // Horizontal plates use the same axis mapping as the uprights: Length3 along the
                // guide, Width3 across it and Thickness3 upward, with Thickness3 possibly derived
                // from GuideHeight above.
                Hplate1.width1 = guideData.Width3;
                Hplate1.length1 = guideData.Thickness3;

                Hplate2.thickness1 = guideData.Length3;
                Hplate2.width1 = guideData.Width3;
                Hplate2.length1 = guideData.Thickness3;

                // Selects the mode for the whole method: true means the uprights are built from
                // plates or an extruded outline, false means they are swept from a catalog
                // cross-section.
                bool bInvalidSecData = false;

                // Set up variables for easier use
                double dOffset1 = guideData.Offset1;
                // The uprights' inner faces sit at ±Gap1/2, so the clear space between them is
                // centred on Y = 0.
                double dGap = guideData.Gap1;
                // dHGap and dHGap2 are the inner and outer Y edges of each horizontal part. The
                // part starts Offset1 inside the upright's inner face and extends Width3 outward.
                // With Gap1 0.1, Offset1 0.01 and Width3 0.05, dHGap is 0.04 and dHGap2 is 0.09.
                double dHGap = guideData.Gap1 / 2 - guideData.Offset1;
                double dHGap2 = guideData.Gap1 / 2 - guideData.Offset1 + guideData.Width3;
                // Outline segments for the extruded shape are drawn in the plane X = -Length1/2
                // and then extruded by Length1, which centres the result on X = 0.
                double dL2 = guideData.Length1 / 2;

                // Spare base width left over after the gap and both uprights. It is zero when the
                // base edges are flush with the uprights' outer faces and negative when the base
                // is narrower; with Width1 0.12, Gap1 0.1 and Width2 0.01 it is 0.
                double dCheck = guideData.Width1 - (guideData.Gap1 + guideData.Width2 + guideData.Width2);
                // How far the horizontal part overhangs past the upright's outer face. With Width3
                // 0.05, Offset1 0.01 and Width2 0.01 it is 0.03. That places the outer edge at
                // Gap1/2 + Width2 + 0.03, which is the same Y as dHGap2.
                double dHCheck = guideData.Width3 - (guideData.Offset1 + guideData.Width2);

                // Check VerPlSec values, verify value is not "No Value"
                if (guideData.VerPlSecStand == "" || guideData.VerPlSecSize == "" || guideData.VerPlSecType == "" ||
                    guideData.VerPlSecStand == "No Value" || guideData.VerPlSecSize == "No Value" || guideData.VerPlSecType == "No Value")
                {
                    // Any blank or "No Value" key switches to plate mode. A catalog lookup is
                    // attempted only when all three keys are real values.
                    bInvalidSecData = true;                    
                }

                // These flags can become true only in plate mode. They record which plate
                // thicknesses are large enough to draw, and the 1e-8 threshold screens out zero
                // and rounding noise.
                bool bBase = false;
                bool bVert2Hor = false;
                bool bHor2Hor = false;

                // Set up variables to avoid setting symbols as empty color
                if (bInvalidSecData && guideData.Thickness1 > 1e-8)
                {
                    // Set only when there is no catalog section for the uprights and the base
                    // plate has thickness.
                    bBase = true;
                }
                if (bInvalidSecData && guideData.Thickness2 > 1e-8)
                {
                    bVert2Hor = true;
                }
                if (bInvalidSecData && guideData.Thickness3 > 1e-8)
                {
                    bHor2Hor = true;
                }

                // Checked in both modes. In section mode with SecConfig 1, a second, separate
                // Thickness2 message can be appended further down.
                if (guideData.Thickness2 <= 0)
                {
                    sb.Append(SmartPartLocalizer.GetString(30, "Thickness2 is required"));                    
                }

                // Show error message if user has invalid settings
                // Width1 value check
                if ((dCheck < 1E-07 && dCheck > -1E-07) || dCheck > 1E-07)
                { }
                else
                {
                    // The empty branch above passes any dCheck greater than -1e-7. So this warning
                    // fires only when the base plate has thickness and Width1 is at least 1e-7
                    // narrower than Gap1 plus two Width2, for example Width1 0.1 with Gap1 0.1 and
                    // Width2 0.01 (dCheck -0.02).
                    if (guideData.Thickness1 > 1E-07)
                    {                    
                        sb.Append(SmartPartLocalizer.GetString(157, "The Specified Width1 is too small. The symbol may not place correctly"));
                    }
                }               
  
                // The horizontal-part checks apply only when Thickness3 is positive, which
                // includes a Thickness3 derived from GuideHeight above.
                if (guideData.Thickness3 > 0)
                {
                    // Width3 must be larger than or equal to width2
                    if (guideData.Width3 <= guideData.Width2)
                    {
                        // This check and the one below append the same text, so the warning can
                        // appear twice in the message.
                        sb.Append(SmartPartLocalizer.GetString(158, "The Specified Width3 is too small. The symbol may not place properly"));   
                    }

                    // Width3 must be greater than width2 when SolidBaseVerPl and SolidVerHorPl = 1
                    if ((dHCheck < 1E-07 && dHCheck > -1E-07) || dHCheck > 1E-07 || guideData.SolidBaseVerPl != 1 || guideData.SolidVerHorPl != 1)
                    { }
                    else
                    {
                        // Reached only when dHCheck is at most -1e-7 and both SolidBaseVerPl and
                        // SolidVerHorPl are 1; any other flag value skips this check.
                        sb.Append(SmartPartLocalizer.GetString(158, "The Specified Width3 is too small. The symbol may not place properly"));   
                    }
                }

                // Offset1 must be less than or equal to width3 when SolidVerHorPl = 2
                if (guideData.SolidVerHorPl == 2 && guideData.Offset1 > guideData.Width3)
                {
                    // The Horizontal plated specified is too small for the offset given
                    sb.Append(SmartPartLocalizer.GetString(159, "The top most horizontal plate has an invalid offset relative to the plate below"));
                }

                // Show error message if user has not set the correct configuration inputs
                if (bVert2Hor && !bBase && guideData.SolidBaseVerPl == 1)
                {
                    // This configuration setting is required
                    sb.Append(SmartPartLocalizer.GetString(160, "SolidBaseVerPl must be set to 2. The guide may not place properly"));
                    
                }

                // bHor2Hor is true only in plate mode with Thickness3 above 1e-8, so with catalog
                // upright sections any SolidVerHorPl of 1 adds this message. The check above fires
                // in plate mode when the uprights have thickness but the base has none and
                // SolidBaseVerPl is 1.
                if (!bHor2Hor && guideData.SolidVerHorPl == 1)
                {
                    // This configuration setting is required
                    sb.Append(SmartPartLocalizer.GetString(161, "SolidVerHorPl must be set to 2. The guide may not place properly"));                    
                }

                // Only in section mode. SecConfig 1 sweeps each upright section upward over
                // Thickness2, so a zero Thickness2 gives a zero-length path.
                if (guideData.SecConfig == 1 && !bInvalidSecData)
                {
                    if (guideData.Thickness2 < 1E-07)
                    {                       
                        // Thickness2 must be specified
                        sb.Append(SmartPartLocalizer.GetString(162, " Thickness2 must be specified. The guide may not place properly"));
                    }
                }

                // SecConfig 2 sweeps the upright sections along X over Length2 instead, so Length2
                // must be non-zero for that configuration.
                if (guideData.SecConfig == 2 && !bInvalidSecData)
                {
                    if (guideData.Length2 < 1E-07)
                    {
                        // Length2 must be entered when using this configuration
                        sb.Append(SmartPartLocalizer.GetString(163, "Length2 must be specified. The guide may not place properly"));
                    }
                }
                // output the message string
                if (sb.Length != 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_INFORMATION, sb.ToString());

                // ============== Section 2 (Vertical) Plate: ALWAYS USES BASE PLATE =======
                // Create the base plate
                if (bInvalidSecData)
                {
                    // Plate mode. Every plate is first built in a local frame with bMatrix and
                    // then moved by the caller's matrix, so local offsets are measured from the
                    // guide's own origin.
                    if (Bplate.thickness1 > 0)
                    {
                        // SolidBaseVerPl 1 means the base and uprights are built as one extruded
                        // outline further down. The separate base plate is then skipped and
                        // offsetZ stays 0.
                        if (guideData.SolidBaseVerPl != 1)
                        {
                            bMatrix = new Matrix4X4();
                            bMatrix.SetIdentity();
                            // Move plate so it is placed in the middle, and so the upper left corner is the origin
                            bMatrix.Translate(new Vector(-Bplate.width1 / 2, -Bplate.length1 / 2, 0));
                            // AddPlate stores its result under the given key. It is read back and
                            // cast to Projection3d so the caller's matrix can be applied after the
                            // local placement.
                            AddPlate(Bplate, bMatrix, outputs, outputName + "Bplate");
                            Projection3d projection1;
                            projection1 = (Projection3d)outputs[outputName + "Bplate"];
                            // Applied after AddPlate so the local placement happens first and the
                            // caller's matrix then moves the finished plate.
                            projection1.Transform(matrix);
                            // Raises the uprights built below onto the top face of this base
                            // plate.
                            offsetZ = Bplate.thickness1;                      
                        }
                    }
                    // ============== Horizontal Plate =========================
                    // Create the Horizontal Plates
                    if(Hplate1.thickness1 > 0)
                    {
                        // Separate horizontal plates are built only when they are not merged into
                        // the uprights. With SolidVerHorPl 1, the upright block below reshapes the
                        // uprights to include them instead.
                        if (guideData.SolidVerHorPl != 1)
                        {
                            // Need to translate the plates after rotating them.
                            // If translated before rotated then the width value becomes the height, without apparent rotation

                            // Create matrix
                            // Instantiate the matrix
                            bMatrix = new Matrix4X4();
                            bMatrix.SetIdentity();
                            // Rotate so plate width is horizontal and the width is horizontal
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));

                            bMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));

                            // Translate plates to corner
                            // Length is width, because of matrix next two lines are length not height -used to translate height in Z (now - X)
                            // Address width issue - move plate so it is centered on corner
                            bMatrix.Translate(new Vector(-Hplate1.thickness1 / 2, -dGap / 2 + dOffset1 - guideData.Width3, guideData.Thickness1 + Vplate1.length1));

                            // Hplate1 covers Y from -Gap1/2 + Offset1 - Width3 to -Gap1/2 +
                            // Offset1 (-0.09 to -0.04 in the dHGap example) and sits at Z =
                            // Thickness1 + Thickness2. Its Z uses Thickness1 directly, not
                            // offsetZ. Vplate1.length1 is still Thickness2 here because the
                            // upright reshape runs only when SolidVerHorPl is 1.
                            AddPlate(Hplate1, bMatrix, outputs, outputName + "Hplate1");
                            Projection3d projection2;
                            projection2 = (Projection3d)outputs[outputName + "Hplate1"];                            
                            projection2.Transform(matrix);
                                                      
                            // Instantiate the matrix
                            bMatrix = new Matrix4X4();
                            bMatrix.SetIdentity();
                            // Rotate so plate width is horizontal and the width is horizontal
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            // Translate plates to opposite corner
                            bMatrix.Translate(new Vector(-Hplate2.thickness1 / 2, dGap / 2 - dOffset1, guideData.Thickness1 + Vplate2.length1));
                            // Hplate2 mirrors Hplate1 across Y = 0, covering Gap1/2 - Offset1 to
                            // Gap1/2 - Offset1 + Width3 (0.04 to 0.09 in the same example).
                            AddPlate(Hplate2, bMatrix, outputs, outputName + "Hplate2");

                            Projection3d projection3;
                            projection3 = (Projection3d)outputs[outputName + "Hplate2"];
                            projection3.Transform(matrix);
                        }
                    }
                    // ============== Vertical Plate ===========================
                    // Create the Vertical plates
                    if (Vplate1.thickness1 > 0)
                    {
                        // Separate uprights are skipped when SolidBaseVerPl is 1 because the
                        // extruded outline below already contains them.
                        if (guideData.SolidBaseVerPl != 1)
                        {
                            // Rotate the vertical plates if SolidVerHorPl = 1 and move the plates so they can cradle the cross member correctly
                            // Reset values so that plates are now flipped
                            if (guideData.SolidVerHorPl == 1)
                            {
                                // Merged case: each upright is widened to Width3 and heightened to
                                // Thickness2 + Thickness3. Its two bottom corners get corner type
                                // 1 with height Thickness2, leaving Width3 - Offset1 - (Width3 -
                                // Width2 - Offset1) = Width2 between them. With Width3 0.05,
                                // Width2 0.01 and Offset1 0.01, the corner widths are 0.01 and
                                // 0.03.
                                Vplate1.width1 = guideData.Width3;
                                Vplate1.length1 = guideData.Thickness2 + guideData.Thickness3;

                                Vplate1.blCornerType = 1;
                                Vplate1.blCornerX = guideData.Offset1;
                                Vplate1.blCornerY = guideData.Thickness2;

                                Vplate1.brCornerType = 1;
                                Vplate1.brCornerX = guideData.Width3 - guideData.Width2 - guideData.Offset1;
                                Vplate1.brCornerY = guideData.Thickness2;

                                Vplate2.width1 = guideData.Width3;
                                Vplate2.length1 = guideData.Thickness2 + guideData.Thickness3;

                                Vplate2.blCornerType = 1;
                                // Vplate2 swaps the two corner widths of Vplate1 so it is
                                // Vplate1's mirror image across Y = 0.
                                Vplate2.blCornerX = guideData.Width3 - guideData.Width2 - guideData.Offset1;
                                Vplate2.blCornerY = guideData.Thickness2;

                                Vplate2.brCornerType = 1;
                                Vplate2.brCornerX = guideData.Offset1;
                                Vplate2.brCornerY = guideData.Thickness2;

                                // Shifting both uprights inward by Offset1 keeps the lower Width2
                                // strip starting at the inner face ±Gap1/2, while the upper part
                                // reaches Offset1 into the gap, matching dHGap.
                                dC_Xoffset = guideData.Offset1;

                            }

                            // Instantiate the matrix
                            bMatrix = new Matrix4X4();
                            bMatrix.SetIdentity();
                            // Rotate so plate width is vertical and the length is up
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            // Translate plates to the corner where they have a hole cut out
                            // Address width issue to center bMatrix plates on cornerX,cornerY
                            bMatrix.Translate(new Vector(-Vplate1.thickness1 / 2, dGap / 2 - dC_Xoffset, offsetZ));
                            // Vplate1 sits on the +Y side, running outward from Gap1/2 -
                            // dC_Xoffset. It starts at offsetZ, which is the base plate top when
                            // one was built and 0 otherwise.
                            AddPlate(Vplate1, bMatrix, outputs, outputName + "Vplate1");

                            Projection3d projection2;
                            projection2 = (Projection3d)outputs[outputName + "Vplate1"];
                            projection2.Transform(matrix);
                            // Instantiate the matrix
                            bMatrix = new Matrix4X4();
                            bMatrix.SetIdentity();
                            // Rotate so plate width is vertical and the length is up
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                            bMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            // Translate plates to the corner where they have a hole cut out
                            // Distance from center of plate - Must be distance from corner
                            bMatrix.Translate(new Vector(-Vplate2.thickness1 / 2, -dGap / 2 + dC_Xoffset - Vplate2.width1, offsetZ));
                            // Vplate2 is placed by its far edge: subtracting width1 puts its inner
                            // face at -Gap1/2 + dC_Xoffset, mirroring Vplate1.
                            AddPlate(Vplate2, bMatrix, outputs, outputName + "Vplate2");

                            Projection3d projection3;
                            projection3 = (Projection3d)outputs[outputName + "Vplate2"];
                            projection3.Transform(matrix);
                        }

                    }

                    // ============== Base Plate and Horizontal Plates Used =======
                    Collection<ICurve> boundaryPoints = new Collection<ICurve>();
                    
                    // Draw guide line on top of the horizontal plate it connects with
                    if (guideData.SolidBaseVerPl == 1 && guideData.SolidVerHorPl == 1 && guideData.Thickness3 > 0)
                    {
                        // Merged outline: the base, both uprights and both horizontal parts form
                        // one section. A positive dHCheck means the horizontal part overhangs the
                        // upright's outer face, so the outer side steps out at Z = Thickness1 +
                        // Thickness2.
                        if (dHCheck > 1e-9)
                        {
                            // Same formula and inputs as the earlier dCheck, so the value is
                            // unchanged. It chooses between a base flush with the uprights' outer
                            // faces and one with exposed top ledges.
                            dCheck = guideData.Width1 - (guideData.Gap1 + guideData.Width2 + guideData.Width2);

                            // Flush base: the base sides run straight up into the uprights' outer
                            // faces, so no ledge segments on top of the base are needed. With
                            // Width1 0.12, Gap1 0.1 and Width2 0.01 this branch is taken.
                            if (dCheck < 1E-07 && dCheck > -1E-07)
                            {
                                // Back
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                // Outer edges of the horizontal parts, spanning Thickness3 at
                                // ±(Gap1/2 + Width2 + dHCheck), which equals ±dHGap2.
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                // Underside of each horizontal part inside the gap, running from
                                // the upright's inner face to dHGap, where it projects Offset1
                                // beyond that face.
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));


                                // Extend out to length1
                                Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                                // The segments lie in the plane X = -Length1/2. Projecting them
                                // along +X by Length1 with capping gives a solid from -Length1/2
                                // to +Length1/2, which is then moved by the caller's matrix.
                                Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                                projection5.Transform(matrix);
                                outputs.Add(outputName + "guide", projection5);
                            }
                            else
                            {
                                // Back
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                                // Non-flush base: these two segments add the top of the base
                                // between its edge at ±Width1/2 and each upright's outer face at
                                // ±(Gap1/2 + Width2).
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));

                                // Extend out to length1
                                Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                                Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                                projection5.Transform(matrix);
                                outputs.Add(outputName + "guide", projection5);

                            }
                        }
                        else
                        {
                            // No overhang: dHCheck is at most 1e-9, so the horizontal parts do not
                            // reach past the uprights' outer faces.
                            dCheck = guideData.Width1 - (guideData.Gap1 + guideData.Width2 + guideData.Width2);
                            
                            if (dCheck < 1E-07 && dCheck > -1E-07)
                            {
                                // Back
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                // Here the outer side rises on a slope from the upright's outer
                                // top corner to the horizontal part's outer top edge at ±(Gap1/2 -
                                // Offset1 + Width3).
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 + guideData.Offset1 - guideData.Width3, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 - guideData.Offset1 + guideData.Width3, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - guideData.Offset1, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - guideData.Offset1, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + guideData.Offset1, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + guideData.Offset1, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));


                                // Extend out to length1
                                Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                                Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                                projection5.Transform(matrix);
                                outputs.Add(outputName + "guide", projection5);
                            }
                            else
                            {
                                // Back
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                                // Same base ledges as in the non-flush overhang case above,
                                // joining the base edges to the uprights' outer faces.
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2 - dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2 + dHCheck, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));

                                boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap2, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));
                                boundaryPoints.Add(new Line3d(new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, dHGap, guideData.Thickness1 + guideData.Thickness2 + guideData.Thickness3)));

                                // Extend out to length1
                                Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                                Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                                projection5.Transform(matrix);
                                outputs.Add(outputName + "guide", projection5);
                            }


                        }
                    }
                        // Draw just one guide line

                    else if (guideData.SolidBaseVerPl == 1)
                    {

                        // Base and uprights only. This branch is used when SolidBaseVerPl is 1 but
                        // the horizontal parts are not merged or Thickness3 is 0; any separate
                        // horizontal plates come from the plate block above.
                        dCheck = guideData.Width1 - (guideData.Gap1 + guideData.Width2 + guideData.Width2);

                        if (dCheck < 1E-07 && dCheck > -1E-07)
                        {
                            // Back
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                            // Closes the top of each upright between its inner and outer faces at
                            // Z = Thickness1 + Thickness2.
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));


                            // Extend out to length1
                            Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                            Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                            projection5.Transform(matrix);
                            outputs.Add(outputName + "guide", projection5);
                        }
                        else
                        {
                            // Back
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, 0)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, 0), new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, 0), new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1)));
                            // Non-flush base: top ledges from ±Width1/2 to each upright's outer
                            // face, as in the merged outline.
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Width1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2 - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1), new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, -guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, -(guideData.Gap1 / 2) - guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                            boundaryPoints.Add(new Line3d(new Position(-dL2, guideData.Gap1 / 2, guideData.Thickness1 + guideData.Thickness2), new Position(-dL2, guideData.Gap1 / 2 + guideData.Width2, guideData.Thickness1 + guideData.Thickness2)));
                       
                            // Extend out to length1
                            Vector dirPoint1 = new Vector(guideData.Length1, 0, 0);
                            Projection3d projection5 = new Projection3d(new ComplexString3d(boundaryPoints), dirPoint1, dirPoint1.Length, true);
                            projection5.Transform(matrix);
                            outputs.Add(outputName + "guide", projection5);
                        }

                    }
                }

                // Both the upright and the horizontal catalog sweeps use these options, so every
                // swept section is capped at both ends.
                SweepOptions sweepOptions = SweepOptions.StartEndCapped;

                // ============== Vertical and Horizontal Plate ===========================
                // Create the vertical section for the Vertical Plate. Section is connected to base plate 
                if (bInvalidSecData == false)
                {
                    // Section mode: each upright is a catalog cross-section swept along a short
                    // path on its side of the gap.
                    Valnovex.SP3D.ReferenceData.Middle.CrossSection crossSection;

                    Line3d xLine = null;
                    Line3d xLine2 = null;

                    Collection<Valnovex.SP3D.Common.Middle.ISurface> Collection;
                    Collection<Valnovex.SP3D.Common.Middle.ISurface> Collection2;
                    bool mirror;
                    bool mirror2;

                    Geometry3d projection1;                    
                    Geometry3d projection2;

                    // This bool is used because radio buttons values are 1 = yes, and 2 = no
                    if (guideData.Mirrored1 == 1)
                    {
                        // Mirrored1 and Mirrored2 use 1 for yes; any other value, including 0,
                        // means the section is not mirrored.
                        mirror = true;
                    }
                    else
                    {
                        mirror = false;
                    }

                    if (guideData.Mirrored2 == 1)
                    {
                        mirror2 = true;
                    }
                    else
                    {
                        mirror2 = false;
                    }

                    // Unlike plate mode, the base plate here is built whenever Thickness1 exceeds
                    // 1e-9, regardless of SolidBaseVerPl. This block and the plate-mode base block
                    // are exclusive, so the Bplate key is written at most once per call.
                    if (Bplate.thickness1 > 1e-9)
                    {
                        // Create the base plate to allow placing clip alignment sections
                        // Instantiate the matrix
                        bMatrix = new Matrix4X4();
                        bMatrix.SetIdentity();
                        // Move plate so it is placed in the middle, and so the upper left corner is the origin
                        bMatrix.Translate(new Vector(-Bplate.width1 / 2, -Bplate.length1 / 2, 0));
                        AddPlate(Bplate, bMatrix, outputs, outputName + "Bplate");
                        Projection3d projection;
                        projection = (Projection3d)outputs[outputName + "Bplate"];
                        projection.Transform(matrix);
                        // Lifts both upright paths and the horizontal section paths onto the top
                        // face of the base plate.
                        offsetZ = Bplate.thickness1;
                    }
                                      
                    // Create the Section for the vertical plate 1
                    // Try to get the cross-section from the catalog
                    try
                    {
                        // One catalog lookup serves both uprights. On failure the error replaces
                        // any information message and the method returns, while outputs already
                        // added, such as the base plate, remain.
                        crossSection = catalogStructHelper.GetCrossSection(guideData.VerPlSecStand, guideData.VerPlSecType, guideData.VerPlSecSize);
                    }
                    catch
                    {
                        this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_ERROR, guideData.VerPlSecSize + " " + SmartPartLocalizer.GetString(2, "section not found in catalog"));
                        return;
                    }
                    
                   
                    // SecConfig 1 runs the path straight up for Thickness2 from offsetZ +
                    // CPYoffset, at Y = -Gap1/2 - CPXoffset. Any other value runs it along X over
                    // Length2, centred on X = 0.
                    if (guideData.SecConfig == 1)
                    {
                        // Section goes horizontally
                        xLine2 = new Line3d(new Position(0, -guideData.Gap1 / 2 - guideData.CPXoffset, offsetZ + guideData.CPYoffset), new Position(0, -guideData.Gap1 / 2 - guideData.CPXoffset, offsetZ + guideData.Thickness2 + guideData.CPYoffset));

                    }
                    else
                    {
                        // Section goes vertically
                        xLine2 = new Line3d(new Position(-guideData.Length2 / 2, -guideData.Gap1 / 2 - guideData.CPXoffset, offsetZ + guideData.CPYoffset), new Position(guideData.Length2 / 2, -guideData.Gap1 / 2 - guideData.CPXoffset, offsetZ + guideData.CPYoffset));
                    }

                    // Only the first surface returned is kept. It is moved by the caller's matrix
                    // and stored as Section1 on the -Y side.
                    Collection = crossSectionServices.GetProjectionSurfacesFromCrossSection(crossSection, xLine2, guideData.Connection1, mirror, guideData.Angle1, sweepOptions);
                    projection1 = (Geometry3d)Collection[0];
                    projection1.Transform(matrix);
                    outputs.Add(outputName + "Section1", projection1);
                    
                    
                    
                    // Create the Section for the vertical plate 2
                    if (guideData.SecConfig == 1)
                    {
                        // Section goes horizontally
                        xLine = new Line3d(new Position(0, guideData.Gap1 / 2 + guideData.CPXoffset, offsetZ + guideData.CPYoffset), new Position(0, guideData.Gap1 / 2 + guideData.CPXoffset, offsetZ + guideData.Thickness2 + guideData.CPYoffset));
                    }
                    else 
                    {
                        // Section goes vertically
                        xLine = new Line3d(new Position(-guideData.Length2 / 2, guideData.Gap1 / 2 + guideData.CPXoffset, offsetZ + guideData.CPYoffset), new Position(guideData.Length2 / 2, guideData.Gap1 / 2 + guideData.CPXoffset, offsetZ + guideData.CPYoffset));
                    }

                    // Section2 is the +Y counterpart, using Connection2, Mirrored2 and Angle2 on a
                    // path that mirrors the Section1 path across Y = 0.
                    Collection2 = crossSectionServices.GetProjectionSurfacesFromCrossSection(crossSection, xLine, guideData.Connection2, mirror2, guideData.Angle2, sweepOptions);
                    projection2 = (Geometry3d)Collection2[0];                    
                    projection2.Transform(matrix);
                    outputs.Add(outputName + "Section2", projection2);
                }

                // ============== Section 3 : Horizontal Plate on Vert Section ==========

                Collection<Valnovex.SP3D.Common.Middle.ISurface> Collection3 = null;
                // The horizontal catalog sections do not depend on bInvalidSecData and can be
                // added on top of either mode.
                Collection<Valnovex.SP3D.Common.Middle.ISurface> Collection4 = null;

                // All three horizontal keys must be non-empty and not "No Value"; otherwise no
                // horizontal sections are made.
                if (!(guideData.HorPlSecSize == "") && !(guideData.HorPlSecStand == "") && !(guideData.HorPlSecType == "")
                     && !(guideData.HorPlSecSize == "No Value") && !(guideData.HorPlSecStand == "No Value") && !(guideData.HorPlSecType == "No Value"))
                {
                    Valnovex.SP3D.ReferenceData.Middle.CrossSection crossSectionHor;

                    // Try to get the cross-section from the catalog
                    try
                    {
                        // Failure handling matches the upright lookup: an error message is set and
                        // the method returns, keeping outputs already added.
                        crossSectionHor = catalogStructHelper.GetCrossSection(guideData.HorPlSecStand, guideData.HorPlSecType, guideData.HorPlSecSize);
                    }
                    catch
                    {
                        this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_ERROR, guideData.HorPlSecSize + " " + SmartPartLocalizer.GetString(2, "section not found in catalog"));
                        return;
                    }

                    // Create line for section 
                    xline = new Line3d(new Position(guideData.Offset2, -guideData.Gap1 / 2 + guideData.Offset1, offsetZ + guideData.Thickness2), new Position(guideData.Offset2, -guideData.Gap1 / 2 + guideData.Offset1 - guideData.Width3, offsetZ + guideData.Thickness2)); 

                    // Create section
                    Collection3 = crossSectionServices.GetProjectionSurfacesFromCrossSection(crossSectionHor, xline, guideData.Connection3, true, guideData.Angle3, sweepOptions);
                    // The first path runs at X = Offset2 and height offsetZ + Thickness2, from
                    // -Gap1/2 + Offset1 outward by Width3 in -Y, matching Hplate1's span.
                    // Mirroring is requested for both horizontal sweeps regardless of the Mirrored
                    // inputs.
                    Geometry3d projection3 = (Geometry3d)Collection3[0];
                    projection3.Transform(matrix);
                    outputs.Add(outputName + "Section1Hor", projection3);

                    // Create line for section 2
                    xline2 = new Line3d(new Position(guideData.Offset2, guideData.Gap1 / 2 - guideData.Offset1 + guideData.Width3, offsetZ + guideData.Thickness2), new Position(guideData.Offset2, guideData.Gap1 / 2 - guideData.Offset1, offsetZ + guideData.Thickness2));

                    // Create section
                    Collection4 = crossSectionServices.GetProjectionSurfacesFromCrossSection(crossSectionHor, xline2, guideData.Connection4, true, guideData.Angle4, sweepOptions);
                    // The second path runs from Gap1/2 - Offset1 + Width3 back to Gap1/2 -
                    // Offset1, so both horizontal paths point in -Y.
                    Geometry3d projection4 = (Geometry3d)Collection4[0];
                    projection4.Transform(matrix);
                    outputs.Add(outputName + "Section2Hor", projection4);
                }
            }
            catch
            {
                // Any exception from the geometry calls lands here. An error is set only when no
                // message exists yet, so an earlier information or error message is kept and the
                // exception is not reported separately.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.TDL_ERROR, SmartPartLocalizer.GetString(164, "Error in AddGuide"));
                    return;
                }
            }
        }

        #endregion
    }
}
