using System;
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
      /// <summary>
      /// Draws the channel-like shape: a flange of full width lying at z 0 to flangeTh, and two
      /// legs of thickness webTh whose inner faces sit at x = ±legSpacing/2 and which rise from
      /// flangeTh to height. Any exception in the body is caught below and turned into an error
      /// message. Outputs already added before the failure stay in the dictionary.
      /// </summary>
      public void DrawBeam_C(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, double legSpacing, bool drawAsPlates,
                               OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape",
                               string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value"
                               , bool hasExtension = false, double extensiontype = 0, double extensionPlateLength = 0,
                               double extensionPlateHeight = 0, double extensionPlateThickness = 0, double extensionPlateAxialPosition = 0, double extensionGap = 0
                               , double extensionPlateAngle = 0, double extensionOffset = 0, double flangePlateLength = 0, double webPlateLength = 0)
        {
            try
            {
                double[] xCoord = new double[3];
                double width = 0, height = 0, length = 0;
                double flangeTh = 0, webTh = 0, xCent = 0;
                SymbolGeometryHelper sg = new SymbolGeometryHelper();
                Collection<ICurve> curves = new Collection<ICurve>();

                // Section lookup is used only when all three section strings are non-null,
                // non-empty and not the "No Value" placeholder. If any one of them is missing, the
                // raw dimension arguments are used as given, including zeros.
                if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "" && sectionStandard != null && sectionType != null && sectionName != null)
                {
                    // Values from the section table are only defaults. Each dimension argument
                    // that is greater than zero replaces the matching section value one by one, so
                    // a caller can override just the height and keep the catalogue thicknesses.
                    SteelMember member = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
                    flangeTh = member.flangeThickness;
                    webTh = member.webThickness;
                    width = member.width;
                    height = member.depth;

                    //Added a check to use user defined width and height over the selected section data
                    if (steelWidth > 0)
                        width = steelWidth;
                    if (steelHeight > 0)
                        height = steelHeight;
                    if (flangeThickness > 0)
                        flangeTh = flangeThickness;
                    if (webThickness > 0)
                        webTh = webThickness;
                }
                else
                {
                    width = steelWidth;
                    height = steelHeight;
                    flangeTh = flangeThickness;
                    webTh = webThickness;
                }


                // With an extension, the beam body is shortened by the gap. The extension plates
                // are later placed from this reduced height, so changing the order here moves the
                // plates.
                if (hasExtension == true)
                    height = height - extensionGap;

                length = steelLength;

                // A plate length of zero or less means "same as the beam". For example,
                // flangePlateLength 0 with steelLength 500 gives a 500-long flange plate.
                if (flangePlateLength <= 0)
                    flangePlateLength = steelLength;
                if (webPlateLength <= 0)
                    webPlateLength = steelLength;

                // Plate mode emits three separate boxes named outputName + "FlangePlate",
                // "WebPlate 1" and "WebPlate 2". Each one uses a fresh helper so its position and
                // orientation start from scratch.
                if (drawAsPlates == true)
                {
                    sg = new SymbolGeometryHelper();
                    sg.ActivePosition = new Position(-width / 2 , 0, flangeTh / 2);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d wPlate = sg.CreateBox(null, width , flangePlateLength , flangeTh );
                    wPlate.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate", wPlate);

                    sg = new SymbolGeometryHelper();
                    // The two web boxes mirror each other in x: the right one uses the mirrored
                    // position and the reversed x direction. Each is webTh thick and height -
                    // flangeTh tall, so together with the flange plate they fill the full height.
                    sg.ActivePosition = new Position(-(legSpacing / 2) - webTh, 0, height / 2 + flangeTh / 2);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d fPlateLeft = sg.CreateBox(null, webTh, webPlateLength, height - flangeTh);
                    fPlateLeft.Transform(matrix);
                    outputs.Add(outputName + "WebPlate 1", fPlateLeft);

                                        sg = new SymbolGeometryHelper();
                    sg.ActivePosition = new Position(legSpacing / 2 + webTh, 0, height / 2 + flangeTh / 2);
                    sg.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
                    Projection3d fPlateRight = sg.CreateBox(null, webTh, webPlateLength, height - flangeTh);
                    fPlateRight.Transform(matrix);
                    outputs.Add(outputName + "WebPlate 2", fPlateRight);
                }
                else
                {
                    // A missing length only records an error message. Drawing still continues with
                    // a zero or negative extrusion, and a later message can replace this one.
                    if (steelLength <= 0)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(321, "Length is required"));
                    }

                    // The profile is drawn in the XZ plane at y = -length/2 and extruded along +Y
                    // by length, so the solid is centred on the origin along its length.
                    double originX = -length / 2;
                    // The twelve segments trace one closed outline: the bottom edge, up the left
                    // end of the flange, along the top of the flange, then up, across and down
                    // each leg, and back to the start. For example, with width 100, legSpacing 40
                    // and webTh 5, the legs span x -25..-20 and 20..25.
                    curves.Add(new Line3d(new Position(width / 2, originX, 0), new Position(-width / 2, originX, 0)));
                    curves.Add(new Line3d(new Position(-width / 2, originX, 0), new Position(-width / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(-width / 2, originX, flangeTh), new Position(-legSpacing / 2 - webTh, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(-legSpacing / 2 - webTh, originX, flangeTh), new Position(-legSpacing / 2 - webTh, originX, height)));
                    curves.Add(new Line3d(new Position(-legSpacing / 2 - webTh, originX, height), new Position(-legSpacing / 2, originX, height)));
                    curves.Add(new Line3d(new Position(-legSpacing / 2, originX, height), new Position(-legSpacing / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(-legSpacing / 2, originX, flangeTh), new Position(legSpacing / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(legSpacing / 2, originX, flangeTh), new Position(legSpacing / 2, originX, height)));
                    curves.Add(new Line3d(new Position(legSpacing / 2, originX, height), new Position(legSpacing / 2 + webTh, originX, height)));
                    curves.Add(new Line3d(new Position(legSpacing / 2 + webTh, originX, height), new Position(legSpacing / 2 + webTh, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(legSpacing / 2 + webTh, originX, flangeTh), new Position(width / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(width / 2, originX, flangeTh), new Position(width / 2, originX, 0)));

                    // The final argument marks the projected profile as capped, and the result is
                    // added under outputName alone.
                    Projection3d basePlate = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
                    basePlate.Transform(matrix);
                    outputs.Add(outputName, basePlate);
                }


                if (hasExtension == true)
                {
                    // Type 0 puts xCent half a plate thickness inside the left leg's inner face;
                    // any other value puts it outside the leg's outer face. For example, with
                    // legSpacing 40, thickness 6 and webTh 5: type 0 gives xCent -17 and the
                    // plates at x 14 and -14, while other types give xCent -28 and the plates at
                    // 25 and -25.
                    if (extensiontype == 0)
                        xCent = -(legSpacing / 2) + (extensionPlateThickness / 2);
                    else
                        xCent = -(legSpacing / 2) - (extensionPlateThickness / 2) - webTh;

                    // Only an exact zero height is derived, as (extensionOffset + extensionGap)
                    // times the cosine of the angle in degrees. For example, offset 50, gap 10 and
                    // angle 60 give 60 × 0.5 = 30.
                    if (extensionPlateHeight == 0)
                        extensionPlateHeight = ((extensionOffset + extensionGap) * System.Math.Cos(extensionPlateAngle * System.Math.PI / 180));


                    sg = new SymbolGeometryHelper();
                    Matrix4X4 transform = new Matrix4X4();
                    // The tilt about the X axis is applied before the placement matrix, so it
                    // turns the plate about the local origin and not about the plate itself. The
                    // angle is passed to Rotate unconverted.
                    transform.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    // The plate's base sits at height/2 + extensionGap. Because height was already
                    // reduced by the gap, this depends on that earlier subtraction.
                    sg.ActivePosition = new Position(-xCent - extensionPlateThickness / 2, extensionPlateAxialPosition, height / 2 + extensionGap);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d extPlate1 = sg.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
                    extPlate1.Transform(transform);
                    extPlate1.Transform(matrix);
                    outputs.Add(outputName + "ExtPlate 1", extPlate1);
                    

                    sg = new SymbolGeometryHelper();
                    transform = new Matrix4X4();
                    transform.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    sg.ActivePosition = new Position(xCent + extensionPlateThickness / 2, extensionPlateAxialPosition, height / 2 + extensionGap);
                    sg.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
                    Projection3d extPlate2 = sg.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
                    extPlate2.Transform(transform);
                    extPlate2.Transform(matrix);
                    outputs.Add(outputName + "ExtPlate 2", extPlate2);
                }
            }
            catch
            {
                // Any exception thrown while resolving or drawing ends here and becomes a
                // localized error message instead of being passed on to the caller.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(310, "Error in DrawBeam_C"));
            }            
        }

      //Function for drawing Back to Back Beam.
      public void DrawBeam_2L(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, double spacing, bool drawAsPlates,
                               OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape",
                               string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0, double extensionPlateLength = 0,
                               double extensionPlateHeight = 0, double extensionPlateThickness = 0, double extensionPlateAxialPosition = 0, double extensionGap = 0
                               , double extensionPlateAngle = 0, double extensionOffset = 0, double diameter = 0, double flangePlateLength = 0, double webPlateLength = 0)
        {
            // The setup matches DrawBeam_C: the same section lookup, override, gap and
            // plate-length rules apply.
            try
            {
                double[] xCoord = new double[3];
                double width = 0, height = 0, length = 0;
                double flangeTh = 0, webTh = 0, xCent = 0;
                SymbolGeometryHelper sg = new SymbolGeometryHelper();
                Collection<ICurve> curves = new Collection<ICurve>();

                // This uses the same three-way check as DrawBeam_C: any null, empty or "No Value"
                // section string makes the raw arguments the only source of dimensions.
                if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "" && sectionStandard != null && sectionType != null && sectionName != null)
                {
                    SteelMember member = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
                    flangeTh = member.flangeThickness;
                    webTh = member.webThickness;
                    width = member.width;
                    height = member.depth;

                    //Added a check to use user defined width and height over the selected section data
                    if (steelWidth > 0)
                        width = steelWidth;
                    if (steelHeight > 0)
                        height = steelHeight;
                    if (flangeThickness > 0)
                        flangeTh = flangeThickness;
                    if (webThickness > 0)
                        webTh = webThickness;
                }
                else
                {
                    width = steelWidth;
                    height = steelHeight;
                    flangeTh = flangeThickness;
                    webTh = webThickness;
                }

                if (hasExtension == true)
                    height = height - extensionGap;

                length = steelLength;

                if (flangePlateLength <= 0)
                    flangePlateLength = steelLength;
                if (webPlateLength <= 0)
                    webPlateLength = steelLength;

                // Plate mode here reuses the helper created above for the first box and then
                // creates a new one for each later box. The horizontal boxes are named WebPlate
                // and the vertical boxes FlangePlate.
                if (drawAsPlates == true)
                {

                    // Each horizontal plate spans from the outer edge to the gap, so it is width/2
                    // - spacing/2 wide and placed at that span's midpoint. For example, width 100
                    // and spacing 20 give 40-wide plates at x -30 and 30.
                    sg.ActivePosition = new Position((-width / 2 + ((width / 2) - (spacing / 2)) / 2), 0, 0);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d wPlate = sg.CreateBox(null, width / 2 - spacing / 2, webPlateLength, flangeTh);
                    wPlate.Transform(matrix);
                    outputs.Add(outputName + "WebPlate1", wPlate);

                    sg = new SymbolGeometryHelper();
                    sg.ActivePosition = new Position((width / 2 - ((width / 2) - (spacing / 2)) / 2), 0, 0);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d wPlate1 = sg.CreateBox(null, width / 2 - spacing / 2, webPlateLength, flangeTh);
                    wPlate1.Transform(matrix);
                    outputs.Add(outputName + "WebPlate2", wPlate1);


                    sg = new SymbolGeometryHelper();
                    // The vertical plates are webTh thick and start at z flangeTh, so they sit on
                    // top of the horizontal plates at each outer edge and fill up to height.
                    sg.ActivePosition = new Position(-width / 2 + webTh / 2, 0, flangeTh);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d fPlate = sg.CreateBox(null, webTh, flangePlateLength, height - flangeTh);
                    fPlate.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate1", fPlate);

                    sg = new SymbolGeometryHelper();
                    sg.ActivePosition = new Position(width / 2 - webTh / 2, 0, flangeTh);
                    sg.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d fPlate1 = sg.CreateBox(null, webTh, flangePlateLength, height - flangeTh);
                    fPlate1.Transform(matrix);
                    outputs.Add(outputName + "FlangePlate2", fPlate1);

                }
                else
                {
                    // Unlike DrawBeam_C, a missing length here is recorded as a warning, and
                    // drawing still continues.
                    if (steelLength <= 0)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(314, "Length is required"));
                    }

                    double originX = -length / 2;

                    // The left angle's outline runs from the gap edge out to -width/2, up the
                    // outer leg to height, in by webTh, down to flangeTh, and back along the leg
                    // top to the gap edge. This forms a closed L whose horizontal leg points
                    // toward the centre.
                    curves.Add(new Line3d(new Position(-spacing / 2, originX, 0), new Position(-width / 2, originX, 0)));
                    curves.Add(new Line3d(new Position(-width / 2, originX, 0), new Position(-width / 2, originX, height)));
                    curves.Add(new Line3d(new Position(-width / 2, originX, height), new Position(-width / 2 + webTh, originX, height)));
                    curves.Add(new Line3d(new Position(-width / 2 + webTh, originX, height), new Position(-width / 2 + webTh, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(-width / 2 + webTh, originX, flangeTh), new Position(-spacing / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(-spacing / 2, originX, flangeTh), new Position(-spacing / 2, originX, 0)));

                    Projection3d baseFlange = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
                    baseFlange.Transform(matrix);
                    outputs.Add(outputName + "1", baseFlange);


                    // A new collection is required here so the right angle's profile does not
                    // include the left angle's six segments.
                    curves = new Collection<ICurve>();
                    // The right angle mirrors the left across x = 0 and is output as outputName +
                    // "2", while the left one is outputName + "1".
                    curves.Add(new Line3d(new Position(spacing / 2, originX, 0), new Position(width / 2, originX, 0)));
                    curves.Add(new Line3d(new Position(width / 2, originX, 0), new Position(width / 2, originX, height)));
                    curves.Add(new Line3d(new Position(width / 2, originX, height), new Position(width / 2 - webTh, originX, height)));
                    curves.Add(new Line3d(new Position(width / 2 - webTh, originX, height), new Position(width / 2 - webTh, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(width / 2 - webTh, originX, flangeTh), new Position(spacing / 2, originX, flangeTh)));
                    curves.Add(new Line3d(new Position(spacing / 2, originX, flangeTh), new Position(spacing / 2, originX, 0)));

                    Projection3d basePlate = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
                    basePlate.Transform(matrix);
                    outputs.Add(outputName + "2", basePlate);
                }


                if (hasExtension == true)
                {
                    // Type 0 puts xCent just inside the left outer leg; other types put it just
                    // outside the outer edge. For example, with width 100, thickness 6 and webTh
                    // 5: type 0 gives xCent -42 and other types give -53. The plates go at -xCent
                    // and xCent.
                    if (extensiontype == 0)
                        xCent = (-width / 2) + extensionPlateThickness / 2 + webTh;
                    else
                        xCent = -width / 2 - (extensionPlateThickness / 2);

                    // The default height uses the same formula as in DrawBeam_C, applied only when
                    // the argument is exactly zero.
                    if (extensionPlateHeight == 0)
                        extensionPlateHeight = ((extensionOffset + extensionGap) * System.Math.Cos(extensionPlateAngle * System.Math.PI / 180));


                    sg = new SymbolGeometryHelper();
                    // The two extension plates are placed symmetrically at -xCent and xCent, at
                    // the reduced height.
                    sg.ActivePosition = new Position(-xCent, extensionPlateAxialPosition, height);
                    // No orientation is set on these helpers, unlike DrawBeam_C. The boxes are
                    // created first and then tilted about X before the placement matrix is
                    // applied.
                    Projection3d extPlate1 = sg.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
                    Matrix4X4 transform = new Matrix4X4();
                    transform.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    extPlate1.Transform(transform);
                    extPlate1.Transform(matrix);
                    outputs.Add(outputName + "ExtPlate 1", extPlate1);

                    sg = new SymbolGeometryHelper();
                    sg.ActivePosition = new Position(xCent, extensionPlateAxialPosition, height);
                    Projection3d extPlate2 = sg.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
                    transform = new Matrix4X4();
                    transform.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
                    extPlate2.Transform(transform);
                    extPlate2.Transform(matrix);
                    outputs.Add(outputName + "ExtPlate 2", extPlate2);
                }
            }
            catch
            {
                // As in DrawBeam_C, an exception stops further drawing but keeps outputs already
                // added, and it replaces any earlier length warning with this error.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(311, "Error in DrawBeam_2L"));
            }            
        }
    }
}
