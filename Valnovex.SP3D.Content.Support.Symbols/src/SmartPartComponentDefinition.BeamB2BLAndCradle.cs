using System;
using System.Runtime.InteropServices;
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using System.Resources;
using Valnovex.SP3D.Structure.Middle.Services;
namespace Valnovex.SP3D.Content.Support.Symbols
{
	public partial class SmartPartComponentDefinition: HangerComponentSymbolDefinition
	{
		/// <summary>
		/// Draws the angle pair symmetric about x = 0, with the vertical legs facing each other
		/// across B2BSpacing and the horizontal legs running out to ±width/2. Local X runs across
		/// the pair, Y along the member, and Z upward from the flange underside at z = 0.
		/// </summary>
		public void DrawBeam_B2BL(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, double B2BSpacing, bool drawAsPlates, OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape", string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0.0, double extensionPlateLength = 0.0, double extensionPlateHeight = 0.0, double extensionPlateThickness = 0.0, double extensionPlateAxialPosition = 0.0, double extensionGap = 0.0, double extensionPlateAngle = 0.0, double extensionOffset = 0.0, double flangePlateLength = 0.0, double webPlateLength = 0.0)
		{
			try
			{
				double[] segPoints = new double[3];
				double width = 0.0;
				double height = 0.0;
				double length = 0.0;
				double sect1Thickness = 0.0;
				double sect2Thickness = 0.0;
				double extensionOffset2 = 0.0;
				double axialPosition = 0.0;
				
				// One helper serves the first plate; each later box gets a new helper, so no
				// earlier active position or orientation carries over.
				SymbolGeometryHelper BeamGeomHelper = new SymbolGeometryHelper();
				Projection3d projectionGeometry;
				Collection<ICurve> curves = new Collection<ICurve>();
				
				// The catalog is consulted only when all three section strings are non-null,
				// non-empty and not "No Value"; otherwise the else branch takes the four dimension
				// arguments as given, zero included.
				if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "" && sectionStandard != null && sectionType != null && sectionName != null)
				{
					SteelMember steel = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
					sect1Thickness = steel.flangeThickness;
					sect2Thickness = steel.webThickness;
					width = steel.width;
					height = steel.depth;
					//Optional override of nominal section dimensions
					if (steelWidth > 0)
					{
						width = steelWidth;
					}
					if (steelHeight > 0)
					{
						height = steelHeight;
					}
					// A zero or negative argument keeps the catalog value; for example,
					// flangeThickness 0 with a catalog flange of 12 leaves sect1Thickness at 12.
					if (flangeThickness > 0)
					{
						sect1Thickness = flangeThickness;
					}
					if (webThickness > 0)
					{
						sect2Thickness = webThickness;
					}
				}
				else
				{
					width = steelWidth;
					height = steelHeight;
					sect1Thickness = flangeThickness;
					sect2Thickness = webThickness;
				}
				// Subtracting the gap before any drawing shortens both the solid and plate
				// variants and also lowers the base of the extension plates; for example, depth
				// 150 with gap 20 draws the legs to z = 130.
				if (hasExtension)
				{
					height -= extensionGap;
				}
				length = steelLength;
				// Non-positive plate lengths fall back to steelLength, and positive ones are kept
				// by the empty branches. These lengths only affect the drawAsPlates boxes, while
				// the outlines always use steelLength.
				if (flangePlateLength > 0)
				{
					
				}
				else
				{
					flangePlateLength = steelLength;
				}
				if (webPlateLength > 0)
				{
					
				}
				else
				{
					webPlateLength = steelLength;
				}
				
				if (width <= 0)
				{
					ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(322, "Width is required"));
				}
				if (drawAsPlates)	
				{
					//Flange Plate 1
					BeamGeomHelper.ActivePosition = new Position(-(width / 2), 0, sect1Thickness / 2);
					// Flange plate 1 starts at x = -width/2 with width width/2 - B2BSpacing/2, so
					// measured along +X it ends at -B2BSpacing/2, the span of the left horizontal
					// leg in the solid outline. Flange plate 2 starts at +B2BSpacing/2 and reaches
					// +width/2.
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate1 = BeamGeomHelper.CreateBox(null, (width / 2) - (B2BSpacing / 2), flangePlateLength, sect1Thickness);
					plate1.Transform(matrix);
					// Each key is outputName plus a fixed suffix, so the suffixes keep the plates
					// of one call apart.
					outputs.Add(outputName + "FlangePlate1", plate1);
					//Flange Plate 2
					BeamGeomHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
					BeamGeomHelper.ActivePosition = new Position((B2BSpacing / 2), 0, sect1Thickness / 2);
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate2 = BeamGeomHelper.CreateBox(null, (width / 2) - (B2BSpacing / 2), flangePlateLength, sect1Thickness);
					plate2.Transform(matrix);
					outputs.Add(outputName + "FlangePlate2", plate2);
					//Web Plate 1
					BeamGeomHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
					// The Z centre (height + sect1Thickness)/2 and box height height -
					// sect1Thickness span sect1Thickness to height, so the webs sit on the
					// flanges; for example, height 100 and flange 10 give centre 55 and box height
					// 90. Web plate 1 starts at -(B2BSpacing/2 + sect2Thickness) and web plate 2
					// at +B2BSpacing/2.
					BeamGeomHelper.ActivePosition = new Position(-((B2BSpacing / 2) + sect2Thickness), 0, (height / 2) + (sect1Thickness / 2));
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate3 = BeamGeomHelper.CreateBox(null,  sect2Thickness, webPlateLength, height - sect1Thickness);
					plate3.Transform(matrix);
					outputs.Add(outputName + "WebPlate1", plate3);
					//Web Plate 2
					BeamGeomHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
					BeamGeomHelper.ActivePosition = new Position((B2BSpacing / 2), 0, (height / 2) + (sect1Thickness / 2));
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate4 = BeamGeomHelper.CreateBox(null,  sect2Thickness, webPlateLength, height - sect1Thickness);
					plate4.Transform(matrix);
					outputs.Add(outputName + "WebPlate2", plate4);
				}
				else
				{
					// As with width, a non-positive length is only reported, and the outlines are
					// still extruded.
					if (steelLength <= 0)
					{
						ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(319, "Length is required"));
					}
					// Starting the profile at y = -steelLength/2 and projecting it by steelLength
					// along +Y centres the extrusion on y = 0.
					axialPosition = -steelLength / 2;
					// The six segments close one L-shaped outline in the XZ plane. The horizontal
					// leg spans x from B2BSpacing/2 to width/2 up to sect1Thickness, and the
					// vertical leg spans B2BSpacing/2 to B2BSpacing/2 + sect2Thickness up to
					// height. With width 200, spacing 10 and both thicknesses 10, the vertical leg
					// covers x 5 to 15 and the flange x 5 to 100.
					curves.Add(new Line3d(new Position(width / 2, axialPosition, 0), new Position(B2BSpacing / 2, axialPosition, 0))); //E
					curves.Add(new Line3d(new Position(width / 2, axialPosition, 0), new Position(width / 2, axialPosition, sect1Thickness))); //A
					curves.Add(new Line3d(new Position((B2BSpacing / 2) + sect2Thickness, axialPosition, sect1Thickness), new Position(width / 2, axialPosition, sect1Thickness))); //B
					curves.Add(new Line3d(new Position((B2BSpacing / 2) + sect2Thickness, axialPosition, sect1Thickness), new Position((B2BSpacing / 2) + sect2Thickness, axialPosition, height))); //C
					curves.Add(new Line3d(new Position((B2BSpacing / 2) + sect2Thickness, axialPosition, height), new Position(B2BSpacing / 2, axialPosition, height))); //D
					curves.Add(new Line3d(new Position(B2BSpacing / 2, axialPosition, height), new Position(B2BSpacing / 2, axialPosition, 0))); //F
					projectionGeometry = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
					projectionGeometry.Transform(matrix);
					outputs.Add(outputName + "sec1", projectionGeometry);
				
					// A new collection keeps the first outline's segments out of the second, which
					// repeats the first with every x negated to give the mirrored angle.
					curves = new Collection<ICurve>();
					curves.Add(new Line3d(new Position(-width / 2, axialPosition, 0), new Position(-B2BSpacing / 2, axialPosition, 0))); //E
					curves.Add(new Line3d(new Position(-width / 2, axialPosition, 0), new Position(-width / 2, axialPosition, sect1Thickness))); //A
					curves.Add(new Line3d(new Position(-((B2BSpacing / 2) + sect2Thickness), axialPosition, sect1Thickness), new Position(-width / 2, axialPosition, sect1Thickness))); //B
					curves.Add(new Line3d(new Position(-((B2BSpacing / 2) + sect2Thickness), axialPosition, sect1Thickness), new Position(-((B2BSpacing / 2) + sect2Thickness), axialPosition, height))); //C
					curves.Add(new Line3d(new Position(-((B2BSpacing / 2) + sect2Thickness), axialPosition, height), new Position(-(B2BSpacing / 2), axialPosition, height))); //D
					curves.Add(new Line3d(new Position(-(B2BSpacing / 2), axialPosition, height), new Position(-(B2BSpacing / 2), axialPosition, 0))); //F
					projectionGeometry = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
					projectionGeometry.Transform(matrix);
					outputs.Add(outputName + "sec2", projectionGeometry);
				}
				// The two extension plates stand on the legs at z = height and sit
				// extensionPlateAxialPosition along the member.
				if (hasExtension)
				{
					// Take B2BSpacing 10, plate thickness 6 and web 10. Type 0 gives
					// extensionOffset2 = -2, so the plates start at x = -1 and x = -5. Any other
					// type gives -18, so they start at x = 15 and x = -21; measured along +X with
					// width 6, that puts them against the outer faces of the webs spanning 5 to 15
					// on each side.
					if (extensiontype == 0)
					{
						extensionOffset2 = -(B2BSpacing / 2) + (extensionPlateThickness / 2);
					}
					else
					{
						extensionOffset2 = -(B2BSpacing / 2) - (extensionPlateThickness / 2) - sect2Thickness;
					}
					// Only an exact zero height is derived, from offset plus gap through the angle
					// taken in degrees; for example, offset 50, gap 20 and angle 60 give 70 × cos
					// 60° = 35.
					if (extensionPlateHeight == 0)
					{
						extensionPlateHeight = (extensionOffset + extensionGap) * Math.Cos(extensionPlateAngle * Math.PI / 180);
					}
					//Plate left
					BeamGeomHelper = new SymbolGeometryHelper();
					// The tilt about local X is applied to each plate before the caller's matrix,
					// so it acts in the member's own frame. Swapping the two Transform calls would
					// apply it in the global frame instead.
					Matrix4X4 matrix2 = new Matrix4X4();
					matrix2.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
					BeamGeomHelper.ActivePosition = new Position(-extensionOffset2 - (extensionPlateThickness / 2), extensionPlateAxialPosition, height);
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d extPlate2 = BeamGeomHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
					extPlate2.Transform(matrix2);
					extPlate2.Transform(matrix);
					outputs.Add(outputName + "ExtPlate 1", extPlate2);
					//Plate right
					BeamGeomHelper = new SymbolGeometryHelper();
					matrix2 = new Matrix4X4();
					matrix2.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
					BeamGeomHelper.ActivePosition = new Position(extensionOffset2 - (extensionPlateThickness / 2), extensionPlateAxialPosition, height);
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d extPlate1 = BeamGeomHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
					extPlate1.Transform(matrix2);
					extPlate1.Transform(matrix);
					outputs.Add(outputName + "ExtPlate 2", extPlate1);
				}
			}
			catch
			{
				// Any exception ends in this message and is not rethrown; outputs added before the
				// failure stay in the dictionary.
				ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(308, "Error in DrawBeam_B2BL"));
			}
		}

		/// <summary>
		/// Draws a cradle symmetric about x = 0: a base flange across the full width and two
		/// upright legs whose inner faces are legSpacing apart. It uses the same frame and the same
		/// section, length and extension rules as DrawBeam_B2BL, but it posts no error for a
		/// non-positive width.
		/// </summary>
		public void DrawBeam_Cradle(double steelWidth, double steelHeight, double steelLength, double flangeThickness, double webThickness, double legSpacing, bool drawAsPlates, OutputDictionary outputs, Matrix4X4 matrix, string outputName = "BeamShape", string name = "None", string sectionStandard = "No Value", string sectionType = "No Value", string sectionName = "No Value", bool hasExtension = false, double extensiontype = 0.0, double extensionPlateLength = 0.0, double extensionPlateHeight = 0.0, double extensionPlateThickness = 0.0, double extensionPlateAxialPosition = 0.0, double extensionGap = 0.0, double extensionPlateAngle = 0.0, double extensionOffset = 0.0, double flangePlateLength = 0.0, double webPlateLength = 0.0)
		{
			try
			{
				double[] segPoints = new double[3];
				double width = 0.0;
				double height = 0.0;
				double length = 0.0;
				double sect1Thickness = 0.0;
				double sect2Thickness = 0.0;
				double extensionOffset2 = 0.0;
				double axialPosition = 0.0;
				
				SymbolGeometryHelper BeamGeomHelper = new SymbolGeometryHelper();
				Projection3d projectionGeometry;
				Collection<ICurve> curves = new Collection<ICurve>();
				
				if (sectionStandard != "No Value" && sectionType != "No Value" && sectionName != "No Value" && sectionStandard != "" && sectionType != "" && sectionName != "" && sectionStandard != null && sectionType != null && sectionName != null)
				{
					// The lookup fills all four dimensions before positive arguments override
					// them, and a lookup that throws lands in the catch below.
					SteelMember steel = GetSectionDataFromSection(sectionStandard, sectionType, sectionName);
					sect1Thickness = steel.flangeThickness;
					sect2Thickness = steel.webThickness;
					width = steel.width;
					height = steel.depth;
					//Optional override of nominal section dimensions
					if (steelWidth > 0)
					{
						width = steelWidth;
					}
					if (steelHeight > 0)
					{
						height = steelHeight;
					}
					if (flangeThickness > 0)
					{
						sect1Thickness = flangeThickness;
					}
					if (webThickness > 0)
					{
						sect2Thickness = webThickness;
					}
				}
				else
				{
					width = steelWidth;
					height = steelHeight;
					sect1Thickness = flangeThickness;
					sect2Thickness = webThickness;
				}
				if (hasExtension)
				{
					height -= extensionGap;
				}
				length = steelLength;
				if (flangePlateLength > 0)
				{
					
				}
				else
				{
					flangePlateLength = steelLength;
				}
				if (webPlateLength > 0)
				{
					
				}
				else
				{
					webPlateLength = steelLength;
				}
				//Drawing
				if (drawAsPlates)
				{
					//Plate 1
					BeamGeomHelper.ActivePosition = new Position((width / 2), 0, sect1Thickness / 2);
					// The flange plate starts at x = width/2 and points -X with full width, so one
					// box covers the whole base instead of the two halves used for the
					// back-to-back shape.
					BeamGeomHelper.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate1 = BeamGeomHelper.CreateBox(null, (width), flangePlateLength, sect1Thickness);
					plate1.Transform(matrix);
					outputs.Add(outputName + "FlangePlate", plate1);
	
					//Plate 2
					BeamGeomHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
					// Web plate 1 starts at the outer face -(legSpacing/2 + sect2Thickness)
					// pointing +X, and web plate 2 at the mirrored face pointing -X, so both run
					// inward to ±legSpacing/2. Their Z centre and height span sect1Thickness to
					// height, as in the back-to-back webs.
					BeamGeomHelper.ActivePosition = new Position(-((legSpacing / 2) + sect2Thickness), 0, (height / 2) + (sect1Thickness / 2));
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate3 = BeamGeomHelper.CreateBox(null,  sect2Thickness, webPlateLength, height - sect1Thickness);
					plate3.Transform(matrix);
					outputs.Add(outputName + "WebPlate 1", plate3);
					//Plate 3
					BeamGeomHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
					BeamGeomHelper.ActivePosition = new Position((legSpacing / 2) + sect2Thickness, 0, (height / 2) + (sect1Thickness / 2));
					BeamGeomHelper.SetOrientation(new Vector(-1, 0, 0), new Vector(0, 1, 0));
					Projection3d plate2 = BeamGeomHelper.CreateBox(null,  sect2Thickness, webPlateLength, height - sect1Thickness);
					plate2.Transform(matrix);
					outputs.Add(outputName + "WebPlate 2", plate2);
				}
				else
				{
					if (steelLength <= 0)
					{
						ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(320, "Length is required"));
					}
					// The extrusion is again centred on y = 0, but here one closed outline holds
					// the base and both legs.
					axialPosition = -steelLength / 2;
					// The twelve segments run along the bottom, up the left edge, along the flange
					// top to the left leg, around that leg, and across the gap at z =
					// sect1Thickness. They then go around the right leg and back down the right
					// edge. With width 300, legSpacing 100, flange 10, legs 8 and height 120, the
					// legs cover x 50 to 58 and -58 to -50, from z 10 to 120.
					curves.Add(new Line3d(new Position(width / 2, axialPosition, 0), new Position(-width / 2, axialPosition, 0))); //H
					curves.Add(new Line3d(new Position(-width / 2, axialPosition, 0), new Position(-width / 2, axialPosition, sect1Thickness))); //A
					curves.Add(new Line3d(new Position(-width / 2, axialPosition, sect1Thickness), new Position(-(legSpacing / 2) - sect2Thickness, axialPosition, sect1Thickness))); //B
					curves.Add(new Line3d(new Position(-(legSpacing / 2) - sect2Thickness, axialPosition, sect1Thickness), new Position(-(legSpacing / 2) - sect2Thickness, axialPosition, height))); //C
					curves.Add(new Line3d(new Position(-(legSpacing / 2) - sect2Thickness, axialPosition, height), new Position(-(legSpacing / 2), axialPosition, height))); //D
					curves.Add(new Line3d(new Position(-(legSpacing / 2), axialPosition, height), new Position(-(legSpacing / 2), axialPosition, sect1Thickness))); //E
					curves.Add(new Line3d(new Position(-(legSpacing / 2), axialPosition, sect1Thickness), new Position((legSpacing / 2), axialPosition, sect1Thickness))); //F
					curves.Add(new Line3d(new Position((legSpacing / 2), axialPosition, sect1Thickness), new Position((legSpacing / 2), axialPosition, height))); //G
					curves.Add(new Line3d(new Position((legSpacing / 2), axialPosition, height), new Position((legSpacing / 2) + sect2Thickness, axialPosition, height))); //H
					curves.Add(new Line3d(new Position((legSpacing / 2) + sect2Thickness, axialPosition, height), new Position((legSpacing / 2) + sect2Thickness, axialPosition, sect1Thickness))); //I
					curves.Add(new Line3d(new Position((legSpacing / 2) + sect2Thickness, axialPosition, sect1Thickness), new Position(width / 2, axialPosition, sect1Thickness))); //J
					curves.Add(new Line3d(new Position(width / 2, axialPosition, sect1Thickness), new Position(width / 2, axialPosition, 0))); //K
					projectionGeometry = new Projection3d(new ComplexString3d(curves), new Vector(0, 1, 0), length, true);
					projectionGeometry.Transform(matrix);
					// The solid cradle is stored under outputName alone, while the plate variant
					// adds suffixes.
					outputs.Add(outputName, projectionGeometry);
				}
				if (hasExtension)
				{
					// The formulas match the back-to-back method with legSpacing in place of
					// B2BSpacing, so the same worked numbers apply.
					if (extensiontype == 0)
					{
						extensionOffset2 = -(legSpacing / 2) + (extensionPlateThickness / 2);
					}
					else
					{
						extensionOffset2 = -(legSpacing / 2) - (extensionPlateThickness / 2) - sect2Thickness;
					}
					if (extensionPlateHeight == 0)
					{
						extensionPlateHeight = (extensionOffset + extensionGap) * Math.Cos(extensionPlateAngle * Math.PI / 180);
					}
					//Plate left
					BeamGeomHelper = new SymbolGeometryHelper();
					// The plate base is set at height, where height has already had the gap
					// deducted once when hasExtension is true.
					BeamGeomHelper.ActivePosition = new Position(-extensionOffset2 - (extensionPlateThickness / 2), extensionPlateAxialPosition, height);
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d extPlate2 = BeamGeomHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
					// Here the tilt matrix is built after the box but still applied before the
					// caller's matrix, and that order is what matters.
					Matrix4X4 matrix2 = new Matrix4X4();
					matrix2.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
					extPlate2.Transform(matrix2);
					extPlate2.Transform(matrix);
					outputs.Add(outputName + "ExtPlate 1", extPlate2);
					//Plate right
					BeamGeomHelper = new SymbolGeometryHelper();
					BeamGeomHelper.ActivePosition = new Position(extensionOffset2 - (extensionPlateThickness / 2), extensionPlateAxialPosition, height);
					BeamGeomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
					Projection3d extPlate1 = BeamGeomHelper.CreateBox(null, extensionPlateThickness, extensionPlateLength, extensionPlateHeight);
					matrix2 = new Matrix4X4();
					matrix2.Rotate(extensionPlateAngle, new Vector(1, 0, 0));
					extPlate1.Transform(matrix2);
					extPlate1.Transform(matrix);
					outputs.Add(outputName + "ExtPlate 2", extPlate1);
				}
			}
			catch
			{
				// As in the back-to-back method, a failure surfaces only through this message,
				// with its own localized string.
				ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(309, "Error in DrawBeam_Cradle"));
			}
		}
	}
	
}
