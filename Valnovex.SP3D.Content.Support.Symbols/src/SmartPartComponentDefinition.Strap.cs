using System;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
  //---------------------------------------------------------------------
  public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
  {
      /// <summary>
      /// Reads every dimension from myStrapShape. pipeOD only shifts the profile in Z and can raise
      /// an information note. Matrix places the finished solids. Outputs receives the solid under
      /// outputName and, for a split top, a second solid under outputName + "Left". The method
      /// returns with no output and no message when any of the four main dimensions is zero or
      /// negative. It returns with an error message and no output when the flat spot or the wing
      /// width fails its check.
      /// </summary>
      public void AddStrap(StrapInputs myStrapShape, double pipeOD, Matrix4X4 Matrix, OutputDictionary Outputs, string outputName)
      {
          // Any exception from the geometry calls ends up in the catch at the bottom and becomes a
          // to-do message. Anything already added to Outputs before the failure, such as the left
          // half of a split top, stays there.
          try
          {
              // square means the flat spot spans the whole inside width, giving a top with square
              // corners and no arcs. oneSided leaves the inner right wall out and ends the right
              // side early. axial splits the top into two halves, each with an upward extension.
              bool addWings = false, hasFlatSpot = false, oneSided = false, axial = false, square = false;
              // All four dimensions must be positive. Otherwise the whole body is skipped, so
              // nothing is output and no message is set.
              if(myStrapShape.StrapHeightInside > 0 && myStrapShape.StrapStockWidth > 0 && myStrapShape.StrapThickness > 0 && myStrapShape.StrapWidthInside > 0)
              {
                  // StrapWidthInside is positive at this point, so a square strap always has a
                  // nonzero flat spot. That means hasFlatSpot is also set below for every square
                  // strap.
                  if (myStrapShape.StrapFlatSpot == myStrapShape.StrapWidthInside)
                      square = true;
              
                  // Any nonzero wing width turns wings on. A positive width that is still narrower
                  // than the outside width (StrapWidthInside + 2 * StrapThickness) is rejected a
                  // few steps further down.
                  if (myStrapShape.StrapWidthWings != 0 || myStrapShape.StrapWidthWings > (myStrapShape.StrapWidthInside + (2 * myStrapShape.StrapThickness)))
                      addWings = true;
                
                  if (myStrapShape.StrapFlatSpot != 0)
                  {
                      // A flat spot wider than the inside width would make the corner radius W_Dim
                      // - Flat_Spot / 2 negative. The method stops here, before any geometry or
                      // output is made.
                      if (myStrapShape.StrapFlatSpot > myStrapShape.StrapWidthInside)
                      {
                          ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.SmartPartError, SmartPartLocalizer.GetString(272, "Width of Flat Spot exceeds entire width of strap"));
                          return;
                      }
                      hasFlatSpot = true;
                  }

                  // Only the exact value 1 selects the one-sided form; any other value gives a
                  // two-sided strap.
                  if (myStrapShape.StrapOneSided == 1)
                      oneSided = true;

                  // The split top needs both a nonzero extension and no flat spot. When a flat
                  // spot is present, StrapSplitExtension is ignored.
                  if (hasFlatSpot == false && myStrapShape.StrapSplitExtension != 0)
                      axial = true;

                  // Example: an inside width of 100 and a thickness of 6 give an outside width of
                  // 112. A wing width of 110 is then rejected here, while 120 passes.
                  if (myStrapShape.StrapWidthWings < (myStrapShape.StrapWidthInside + (2 * myStrapShape.StrapThickness)) && myStrapShape.StrapWidthWings > 0)
                  {
                      ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.SmartPartError, SmartPartLocalizer.GetString(273, "Width of wings is less than the straps width"));
                      return;
                  }

                  // This only sets an information message, and building continues. The catch only
                  // writes its error when no message exists, so this note stays in place if a
                  // later step throws.
                  if(pipeOD > myStrapShape.StrapWidthInside)
                  {
                      ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.SmartPartInformation, SmartPartLocalizer.GetString(274, "PipeOD should not be greater than StrapWidthInside"));
                  }
                  
                  double zTranslation, yTranslation;
                  double topGap = myStrapShape.StrapTopGap;
                  // Half sizes are used because the profile is symmetric about y = 0. Before
                  // shifting, Y runs from -W_Dim - Strap_Thickness to W_Dim + Strap_Thickness and
                  // Z runs from -H_Dim to H_Dim.
                  double W_Dim = myStrapShape.StrapWidthInside / 2;
                  double H_Dim = myStrapShape.StrapHeightInside / 2;
                  // Strap_Width is the sweep length of the final projection. Half_Strap_Width is
                  // the X offset, so the profile sits at the back face of the solid.
                  double Strap_Width = myStrapShape.StrapStockWidth;
                  double Half_Strap_Width = myStrapShape.StrapStockWidth / 2;
                  double Strap_Thickness = myStrapShape.StrapThickness;
                  double Width_Wings = myStrapShape.StrapWidthWings;
                  // Flat_Spot is zero whenever hasFlatSpot is false. The split-top arc
                  // translations depend on this, because their shared centre height then reduces
                  // to zTranslation + yTranslation.
                  double Flat_Spot = myStrapShape.StrapFlatSpot;
                  double Gap_Width = myStrapShape.StrapSplitGap;
                  double Extension = myStrapShape.StrapSplitExtension;
                  double degree;

                  // Only the angle and radius fields of these records are filled. Each arc is
                  // later built at the origin and moved into place. Arc1 and Arc2 are full
                  // semicircles, while Arc3 to Arc6 are corner or split-top pieces.
                  ArcInputs Arc1 = new ArcInputs();
                  ArcInputs Arc2 = new ArcInputs();
                  ArcInputs Arc3 = new ArcInputs();
                  ArcInputs Arc4 = new ArcInputs();
                  ArcInputs Arc5 = new ArcInputs();
                  ArcInputs Arc6 = new ArcInputs();
                  // The lines by role: Line4, Line7 and Line8 form the bottom left; Line6 and
                  // Line5 are the outer and inner left walls. Line3, Line9 and Line10 form the
                  // bottom right; Line1 and Line2 are the outer and inner right walls. Line13 and
                  // Line14 are the top plate, and Line11, Line12 and Line15 to Line18 are the
                  // split extensions. A line that the branches below leave unset is also not added
                  // to the profile.
                  LineInputs Line1 = new LineInputs();
                  LineInputs Line2 = new LineInputs();
                  LineInputs Line3 = new LineInputs();
                  LineInputs Line4 = new LineInputs();
                  LineInputs Line5 = new LineInputs();
                  LineInputs Line6 = new LineInputs();
                  LineInputs Line7 = new LineInputs();
                  LineInputs Line8 = new LineInputs();
                  LineInputs Line9 = new LineInputs();
                  LineInputs Line10 = new LineInputs();
                  LineInputs Line11 = new LineInputs();
                  LineInputs Line12 = new LineInputs();
                  LineInputs Line13 = new LineInputs();
                  LineInputs Line14 = new LineInputs();
                  LineInputs Line15 = new LineInputs();
                  LineInputs Line16 = new LineInputs();
                  LineInputs Line17 = new LineInputs();
                  LineInputs Line18 = new LineInputs();

                  // This equals H_Dim - W_Dim, the height of the semicircle centre, so the inner
                  // arc's apex (centre plus radius W_Dim) reaches H_Dim. Example: an inside width
                  // of 120 and height of 200 give 40, and 40 + 60 = 100 = H_Dim.
                  zTranslation = -((myStrapShape.StrapWidthInside - myStrapShape.StrapHeightInside) / 2);
                  // Shifts every Z value so the inside top, H_Dim + yTranslation, equals pipeOD /
                  // 2 + topGap. Example: a height of 200, a pipe OD of 100 and a gap of 5 give
                  // -45. The inside top is then at 55 and the inside bottom at -145.
                  yTranslation = -(myStrapShape.StrapHeightInside - pipeOD) / 2 + topGap;
                
                  // Left side with wings: Line4 runs along the bottom from the wing tip at
                  // -Width_Wings / 2 to the inner wall, and Line7 rises one thickness at the tip.
                  // Line8 then returns to the outer wall one thickness up, so the outer wall Line6
                  // starts at -H_Dim + Strap_Thickness.
                  if(addWings == true)
                  {
                      //rear wings
                      Line4.StartX = -Half_Strap_Width;
                      Line4.StartY = -Width_Wings / 2;
                      Line4.StartZ = -H_Dim + yTranslation;

                      Line4.EndX = -Half_Strap_Width;
                      Line4.EndY = -W_Dim;
                      Line4.EndZ = -H_Dim + yTranslation;

                      Line7.StartX = -Half_Strap_Width;
                      Line7.StartY = -Width_Wings / 2;
                      Line7.StartZ = -H_Dim + yTranslation;

                      Line7.EndX = -Half_Strap_Width;
                      Line7.EndY = -Width_Wings / 2;
                      Line7.EndZ = -H_Dim + Strap_Thickness + yTranslation;

                      Line8.StartX = -Half_Strap_Width;
                      Line8.StartY = -Width_Wings / 2;
                      Line8.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                      Line8.EndX = -Half_Strap_Width;
                      Line8.EndY = -W_Dim - Strap_Thickness;
                      Line8.EndZ = -H_Dim + Strap_Thickness + yTranslation;

                      // With a flat spot, the outer wall stops at the height of the corner arc
                      // centres. For a square strap, W_Dim - Flat_Spot / 2 is zero, so the wall
                      // ends at H_Dim + yTranslation + Strap_Thickness, the height of the top
                      // plate's outer face Line13.
                      if(hasFlatSpot == true)
                      {
                          Line6.StartX = -Half_Strap_Width;
                          Line6.StartY = -W_Dim - Strap_Thickness;
                          Line6.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                          Line6.EndX = -Half_Strap_Width; ;
                          Line6.EndY = -W_Dim - Strap_Thickness;
                          if(square == true)
                              Line6.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation + Strap_Thickness;
                          else
                              Line6.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                      }
                      else
                      {
                          // Without a flat spot, the wall ends at the semicircle centre height
                          // zTranslation + yTranslation, or at the cut arc's end for a split top.
                          Line6.StartX = -Half_Strap_Width;
                          Line6.StartY = -W_Dim - Strap_Thickness;
                          Line6.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                          Line6.EndX = -Half_Strap_Width; ;
                          Line6.EndY = -W_Dim - Strap_Thickness;
                          Line6.EndZ = zTranslation + yTranslation;
                      }
                  }
                  else
                  {
                      //rear main plate
                      Line4.StartX = -Half_Strap_Width;
                      // Without wings, Line4 spans only the wall thickness at the bottom, and the
                      // outer wall Line6 starts at the bottom itself rather than one thickness up.
                      Line4.StartY = -W_Dim - Strap_Thickness;
                      Line4.StartZ = -H_Dim + yTranslation;

                      Line4.EndX = -Half_Strap_Width;
                      Line4.EndY = -W_Dim;
                      Line4.EndZ = -H_Dim + yTranslation;
                      
                       if(hasFlatSpot == true)
                      {
                          Line6.StartX = -Half_Strap_Width;
                          Line6.StartY = -W_Dim - Strap_Thickness;
                          Line6.StartZ = -H_Dim + yTranslation;

                          Line6.EndX = -Half_Strap_Width; ;
                          Line6.EndY = -W_Dim - Strap_Thickness;
                          if(square == true)
                              Line6.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation + Strap_Thickness;
                          else
                              Line6.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                      }
                      else
                      {
                            Line6.StartX = -Half_Strap_Width;
                            Line6.StartY = -W_Dim - Strap_Thickness;
                            Line6.StartZ = -H_Dim + yTranslation;

                            Line6.EndX = -Half_Strap_Width; ;
                            Line6.EndY = -W_Dim - Strap_Thickness;
                            Line6.EndZ = zTranslation + yTranslation;
                      }
                  }

                  // Line5 is the inner left wall at y = -W_Dim, running from the bottom to the
                  // same end height as the outer wall. It never gets the extra Strap_Thickness of
                  // the square case, so a square strap's inner wall meets the inner top face
                  // Line14 at H_Dim + yTranslation.
                  if(hasFlatSpot == true)
                  {
                      Line5.StartX = -Half_Strap_Width;
                      Line5.StartY = -W_Dim;
                      Line5.StartZ = -H_Dim + yTranslation;

                      Line5.EndX = -Half_Strap_Width;
                      Line5.EndY = -W_Dim;
                      Line5.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                  }
                  else
                  {
                      Line5.StartX = -Half_Strap_Width;
                      Line5.StartY = -W_Dim;
                      Line5.StartZ = -H_Dim + yTranslation;

                      Line5.EndX = -Half_Strap_Width;
                      Line5.EndY = -W_Dim;
                      Line5.EndZ = zTranslation + yTranslation;
                  }

                  // Flat-spot top: four quarter arcs centred at y = ±Flat_Spot / 2 and z = H_Dim -
                  // (W_Dim - Flat_Spot / 2) + yTranslation. Example: W_Dim 60, Flat_Spot 40 and
                  // thickness 5 give an inner radius of 40 and an outer radius of 45 about centres
                  // at y = ±20. The inner arcs then reach y = ±60 at the walls and z = H_Dim +
                  // yTranslation at the top, which matches Line14.
                  if(hasFlatSpot == true)
                  {
                      Arc5.StartAngle = Math.PI / 2;
                      Arc5.EndAngle = Math.PI;
                      Arc5.Radius = W_Dim + Strap_Thickness - Flat_Spot / 2;

                      Arc6.StartAngle = Math.PI / 2;
                      Arc6.EndAngle = Math.PI;
                      Arc6.Radius = W_Dim - Flat_Spot / 2;

                      Line13.StartX = -Half_Strap_Width;
                      Line13.StartZ = H_Dim + Strap_Thickness + yTranslation;

                      Line13.EndX = -Half_Strap_Width;
                      Line13.EndZ = H_Dim + Strap_Thickness + yTranslation;
                      
                      // A square top has no arcs, so the outer top line extends one thickness past
                      // each inner edge to meet the outer walls. A one-sided square top stops at y
                      // = Flat_Spot / 2 on the right, where Line1 closes the thickness.
                      if (square == true)
                      {
                          Line13.StartY = -Flat_Spot / 2 - Strap_Thickness;
                          if (oneSided == true)
                              Line13.EndY = Flat_Spot / 2;
                          else
                              Line13.EndY = Flat_Spot / 2 + Strap_Thickness;
                      }
                      else
                      {
                          // For a non-square top, both top lines end at the arc centres, and the
                          // arcs close the span out to the walls.
                          Line13.StartY = -Flat_Spot / 2;
                          Line13.EndY = Flat_Spot / 2;
                      }

                      Line14.StartX = -Half_Strap_Width;
                      Line14.StartY = -Flat_Spot / 2;
                      Line14.StartZ = H_Dim + yTranslation;

                      Line14.EndX = -Half_Strap_Width;
                      Line14.EndY = Flat_Spot / 2;
                      Line14.EndZ = H_Dim + yTranslation;

                      // The right corner arcs sweep from 0 to π/2, mirroring the left pair, which
                      // sweeps from π/2 to π.
                      Arc3.StartAngle = 0;
                      Arc3.EndAngle = Math.PI / 2;
                      Arc3.Radius = W_Dim + Strap_Thickness - Flat_Spot / 2;

                      Arc4.StartAngle = 0;
                      Arc4.EndAngle = Math.PI / 2;
                      Arc4.Radius = W_Dim - Flat_Spot / 2;
                      
                  }
                  else if (axial == true)
                  {
                      // Split top: the semicircle is cut at the gap edges. The cut angle past π/2
                      // is the arcsine of the gap edge's offset over the radius. The outer arc
                      // therefore stops at y = Gap_Width / 2 + Strap_Thickness and the inner arc
                      // at y = Gap_Width / 2. Example: W_Dim 60, thickness 5 and gap 10 give
                      // ratios of 10 / 65 ≈ 0.154 and 5 / 60 ≈ 0.083. If Gap_Width / 2 exceeds
                      // W_Dim, the ratios exceed 1 and Math.Asin returns NaN.
                      degree = (Strap_Thickness + Gap_Width / 2) / (W_Dim + Strap_Thickness);
                      Arc5.StartAngle = Math.PI / 2 + Math.Asin(degree);
                      Arc5.EndAngle = Math.PI;
                      Arc5.Radius = W_Dim + Strap_Thickness;

                      degree = (Gap_Width / 2) / W_Dim;
                      Arc6.StartAngle = Math.PI / 2 + Math.Asin(degree);
                      Arc6.EndAngle = Math.PI;
                      Arc6.Radius = W_Dim;
                      
                      Line16.StartX = -Half_Strap_Width;
                      Line16.StartY = -Gap_Width / 2;
                      // The start height is where the inner circle crosses y = -Gap_Width / 2,
                      // from z² = W_Dim² - (Gap_Width / 2)² above the arc centre. Example: W_Dim
                      // 60 and a half gap of 5 give about 59.79.
                      Line16.StartZ = Math.Sqrt(0f- (Gap_Width / 2 * (Gap_Width / 2)) + W_Dim * W_Dim) + zTranslation + yTranslation;

                      Line16.EndX = -Half_Strap_Width;
                      Line16.EndY = -Gap_Width / 2;
                      // Every extension line ends at H_Dim + Extension + zTranslation +
                      // yTranslation, the same height on both sides. Line15 and Line18 can then
                      // close each extension with a level line across the thickness.
                      Line16.EndZ = H_Dim + Extension + zTranslation + yTranslation;

                      Line17.StartX = -Half_Strap_Width;
                      Line17.StartY = -Gap_Width / 2 - Strap_Thickness;
                      // This is the same crossing on the outer circle: radius W_Dim +
                      // Strap_Thickness, at offset Gap_Width / 2 + Strap_Thickness.
                      Line17.StartZ = Math.Sqrt(-((Gap_Width / 2 + Strap_Thickness) * (Gap_Width / 2 + Strap_Thickness)) + (W_Dim + Strap_Thickness) * (W_Dim + Strap_Thickness)) + zTranslation + yTranslation;

                      Line17.EndX = -Half_Strap_Width;
                      Line17.EndY = -Gap_Width / 2 - Strap_Thickness;
                      Line17.EndZ = H_Dim + Extension + zTranslation + yTranslation;

                      // Caps the top of the left extension, from its outer edge to its inner edge.
                      Line15.StartX = -Half_Strap_Width;
                      Line15.StartY = -Gap_Width / 2 - Strap_Thickness;
                      Line15.StartZ = H_Dim + Extension + zTranslation + yTranslation;
         
                      Line15.EndX = -Half_Strap_Width;
                      Line15.EndY = -Gap_Width / 2;
                      Line15.EndZ = H_Dim + Extension + zTranslation + yTranslation;

                      // The right-side arcs mirror the left: they start at 0 and stop the same
                      // arcsine angle short of π/2.
                      Arc3.StartAngle = 0;
                      degree = (Strap_Thickness + Gap_Width / 2) / (W_Dim + Strap_Thickness);
                      Arc3.EndAngle = Math.PI / 2 - Math.Asin(degree);
                      Arc3.Radius = W_Dim + Strap_Thickness;

                      Arc4.StartAngle = 0;
                      degree = Gap_Width / 2 / W_Dim;
                      Arc4.EndAngle = Math.PI / 2 - Math.Asin(degree);
                      Arc4.Radius = W_Dim;

                      // Inner edge of the right extension at y = Gap_Width / 2. It starts on the
                      // inner circle, just as Line16 does on the left.
                      Line11.StartX = -Half_Strap_Width;
                      Line11.StartY = Gap_Width / 2;
                      Line11.StartZ = Math.Sqrt(0f - (Gap_Width / 2 * (Gap_Width / 2)) + W_Dim * W_Dim) + zTranslation + yTranslation;

                      Line11.EndX = -Half_Strap_Width;
                      Line11.EndY = Gap_Width / 2;
                      Line11.EndZ = H_Dim + Extension + zTranslation + yTranslation;

                      Line12.StartX = -Half_Strap_Width;
                      Line12.StartY = Gap_Width / 2 + Strap_Thickness;
                      Line12.StartZ = Math.Sqrt(-((Gap_Width / 2 + Strap_Thickness) * (Gap_Width / 2 + Strap_Thickness)) + (W_Dim + Strap_Thickness) * (W_Dim + Strap_Thickness)) + zTranslation + yTranslation;

                      Line12.EndX = -Half_Strap_Width;
                      Line12.EndY = Gap_Width / 2 + Strap_Thickness;
                      Line12.EndZ = H_Dim + Extension + zTranslation + yTranslation;

                      // Caps the top of the right extension, from its outer edge back to its inner
                      // edge.
                      Line18.StartX = -Half_Strap_Width;
                      Line18.StartY = Gap_Width / 2 + Strap_Thickness;
                      Line18.StartZ = H_Dim + Extension + zTranslation + yTranslation;

                      Line18.EndX = -Half_Strap_Width;
                      Line18.EndY = Gap_Width / 2;
                      Line18.EndZ = H_Dim + Extension + zTranslation + yTranslation;
                  }
                  else
                  {
                      // Plain top: full semicircles of radius W_Dim + Strap_Thickness and W_Dim.
                      // They are centred at the height zTranslation + yTranslation, where the
                      // plain walls end.
                      Arc1.StartAngle = 0;
                      Arc1.EndAngle = Math.PI;
                      Arc1.Radius = W_Dim + Strap_Thickness;

                      Arc2.StartAngle = 0;
                      Arc2.EndAngle = Math.PI;
                      Arc2.Radius = W_Dim;

                  }
                  // One-sided, non-square: Line3 caps the right wall thickness at the height where
                  // the right arcs end. The right side therefore stops there instead of running
                  // down to the bottom.
                  if (oneSided == true && square == false)
                  {
                      Line3.StartX = -Half_Strap_Width;
                      Line3.StartY = W_Dim + Strap_Thickness;
                      Line3.StartZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;

                      Line3.EndX = -Half_Strap_Width;
                      Line3.EndY = W_Dim;
                      Line3.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                      
                      Line1.StartX = -Half_Strap_Width;
                      Line1.StartY = W_Dim + Strap_Thickness;
                      Line1.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                      Line1.EndX = -Half_Strap_Width;
                      Line1.EndY = W_Dim + Strap_Thickness;
                      Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                  }
                  else
                  {
                      // With wings, the right bottom mirrors the left: Line3 runs from the wing
                      // tip to the inner wall, Line9 rises one thickness and Line10 returns to the
                      // outer wall, so Line1 starts one thickness up. A one-sided strap skips
                      // Line3 here, and Line9 and Line10 are not added later.
                      if (addWings == true)
                      {
                          if (oneSided == false)
                          {
                              Line3.StartX = -Half_Strap_Width;
                              Line3.StartY = Width_Wings / 2;
                              Line3.StartZ = -H_Dim + yTranslation;

                              Line3.EndX = -Half_Strap_Width;
                              Line3.EndY = W_Dim;
                              Line3.EndZ = -H_Dim + yTranslation;
                          }
                          Line9.StartX = -Half_Strap_Width;
                          Line9.StartY = Width_Wings / 2;
                          Line9.StartZ = -H_Dim + yTranslation;

                          Line9.EndX = -Half_Strap_Width;
                          Line9.EndY = Width_Wings / 2;
                          Line9.EndZ = -H_Dim + Strap_Thickness + yTranslation;
                          
                          Line10.StartX = -Half_Strap_Width;
                          Line10.StartY = Width_Wings / 2;
                          Line10.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                          Line10.EndX = -Half_Strap_Width;
                          Line10.EndY = W_Dim + Strap_Thickness;
                          Line10.EndZ = -H_Dim + Strap_Thickness + yTranslation;
                          
                          if (hasFlatSpot == true)
                          {
                              Line1.StartX = -Half_Strap_Width;
                              Line1.EndX = -Half_Strap_Width;

                              // Square and two-sided: the outer right wall runs up to the top
                              // plate's outer face, just as Line6 does on the left.
                              if (square == true && oneSided == false)
                              {
                                  Line1.StartY = W_Dim + Strap_Thickness;
                                  Line1.EndY = W_Dim + Strap_Thickness;
                                  Line1.StartZ = -H_Dim + Strap_Thickness + yTranslation;
                                  Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation + Strap_Thickness;
                              }
                              else if (square == true && oneSided == true)
                              {
                                  // Square and one-sided: since W_Dim - Flat_Spot / 2 is zero,
                                  // this is a short vertical at y = W_Dim. It joins the end of
                                  // Line13 at H_Dim + Strap_Thickness to the end of Line14 at
                                  // H_Dim.
                                  Line1.StartY = W_Dim;
                                  Line1.EndY = W_Dim;
                                  Line1.StartZ = H_Dim + Strap_Thickness + yTranslation;
                                  Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                              }
                              else
                              {
                                  Line1.StartY = W_Dim + Strap_Thickness;
                                  Line1.EndY = W_Dim + Strap_Thickness;
                                  Line1.StartZ = -H_Dim + Strap_Thickness + yTranslation;
                                  Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                              }
                          }
                          else
                          {
                              // Without a flat spot, the right outer wall ends at the arc centre
                              // height, matching Line6 on the left.
                              Line1.StartX = -Half_Strap_Width;
                              Line1.StartY = W_Dim + Strap_Thickness;
                              Line1.StartZ = -H_Dim + Strap_Thickness + yTranslation;

                              Line1.EndX = -Half_Strap_Width;
                              Line1.EndY = W_Dim + Strap_Thickness;
                              Line1.EndZ = zTranslation + yTranslation;
                          }
                      }
                      else if (square == false)
                      {
                          Line3.StartX = -Half_Strap_Width;
                          Line3.StartY = W_Dim + Strap_Thickness;
                          Line3.StartZ = -H_Dim + yTranslation;

                          Line3.EndX = -Half_Strap_Width;
                          Line3.EndY = W_Dim;
                          Line3.EndZ = -H_Dim + yTranslation;

                          if (hasFlatSpot == true)
                          {
                              Line1.StartX = -Half_Strap_Width;
                              Line1.StartY = W_Dim + Strap_Thickness;
                              Line1.StartZ = -H_Dim + yTranslation;

                              Line1.EndX = -Half_Strap_Width;
                              Line1.EndY = W_Dim + Strap_Thickness;
                              Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                          }
                          else
                          {
                              Line1.StartX = -Half_Strap_Width;
                              Line1.StartY = W_Dim + Strap_Thickness;
                              Line1.StartZ = -H_Dim + yTranslation;

                              Line1.EndX = -Half_Strap_Width;
                              Line1.EndY = W_Dim + Strap_Thickness;
                              Line1.EndZ = zTranslation + yTranslation;
                          }
                      }
                  }

                  // Fills Line1 and Line3 for square straps without wings, which the branches
                  // above leave unset. The one-sided line is the same vertical cap at y = W_Dim as
                  // in the winged case, but it is drawn from H_Dim up to H_Dim + Strap_Thickness.
                  if (square == true && addWings == false)
                  {
                      Line1.StartX = -Half_Strap_Width;
                      Line1.EndX = -Half_Strap_Width;

                      if (oneSided == true)
                      {
                          Line1.StartY = W_Dim;
                          Line1.EndY = W_Dim;
                          Line1.StartZ = H_Dim + yTranslation;
                          Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation + Strap_Thickness;
                      }
                      else
                      {
                          Line1.StartY = W_Dim + Strap_Thickness;
                          Line1.EndY = W_Dim + Strap_Thickness;
                          Line1.StartZ = -H_Dim + yTranslation;
                          Line1.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation + Strap_Thickness;
                      }

                      if (oneSided == false)
                      {
                          // Here Line3 runs from the inner wall out to the outer wall, the
                          // opposite direction to the non-square bottom line.
                          Line3.StartX = -Half_Strap_Width;
                          Line3.StartY = W_Dim;
                          Line3.StartZ = -H_Dim + yTranslation;

                          Line3.EndX = -Half_Strap_Width;
                          Line3.EndY = W_Dim + Strap_Thickness;
                          Line3.EndZ = -H_Dim + yTranslation;
                      }
                  }
                  // Line2 is the inner right wall and mirrors Line5, including its end height. It
                  // is only added to the profile for two-sided straps.
                  if (hasFlatSpot == true)
                  {
                      Line2.StartX = -Half_Strap_Width;
                      Line2.StartY = W_Dim;
                      Line2.StartZ = -H_Dim + yTranslation;

                      Line2.EndX = -Half_Strap_Width;
                      Line2.EndY = W_Dim;
                      Line2.EndZ = H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation;
                  }
                  else
                  {
                      Line2.StartX = -Half_Strap_Width;
                      Line2.StartY = W_Dim;
                      Line2.StartZ = -H_Dim + yTranslation;

                      Line2.EndX = -Half_Strap_Width;
                      Line2.EndY = W_Dim;
                      Line2.EndZ = zTranslation + yTranslation;
                  }
                  // oHelper and rotMatrix are shared by every arc build below. Each build resets
                  // to identity, so no earlier rotation or translation carries over into the next
                  // arc.
                  SymbolGeometryHelper oHelper = new SymbolGeometryHelper();
                  Matrix4X4 rotMatrix = new Matrix4X4();
                  // Pieces are added in this order: bottom left and wings, left walls, the top
                  // (corner arcs and plate, split extensions or semicircles), then the right
                  // bottom pieces and right walls.
                  System.Collections.ObjectModel.Collection<ICurve> curveElements = new System.Collections.ObjectModel.Collection<ICurve>();
                  Line3d rearWalls = new Line3d(new Position(Line4.StartX, Line4.StartY, Line4.StartZ), new Position(Line4.EndX, Line4.EndY, Line4.EndZ));
                  curveElements.Add(rearWalls);
                 
                  // The extra wing pieces on the left are added only when wings are on. They
                  // connect Line4's tip to the start of the outer wall.
                  if(addWings == true)
                  {
                      Line3d rearLeftSecondWing;

                      rearLeftSecondWing = new Line3d(new Position(Line7.StartX, Line7.StartY, Line7.StartZ), new Position(Line7.EndX, Line7.EndY, Line7.EndZ));
                      curveElements.Add(rearLeftSecondWing);

                      Line3d addRearVericalWall;
                      
                      addRearVericalWall = new Line3d(new Position(Line8.StartX, Line8.StartY, Line8.StartZ), new Position(Line8.EndX, Line8.EndY, Line8.EndZ));
                      curveElements.Add(addRearVericalWall);
                  }

                  Line3d rearWallPlate = new Line3d(new Position(Line6.StartX, Line6.StartY, Line6.StartZ), new Position(Line6.EndX, Line6.EndY, Line6.EndZ));
                  curveElements.Add(rearWallPlate);

                  Line3d rearWallStrap = new Line3d(new Position(Line5.StartX, Line5.StartY, Line5.StartZ), new Position(Line5.EndX, Line5.EndY, Line5.EndZ));
                  curveElements.Add(rearWallStrap);


                  if(hasFlatSpot == true)
                  {
                      Line3d flangePlate, innerFlangePlate;
                     
                      flangePlate = new Line3d(new Position(Line13.StartX, Line13.StartY, Line13.StartZ), new Position(Line13.EndX, Line13.EndY, Line13.EndZ));
                      curveElements.Add(flangePlate);

                      innerFlangePlate = new Line3d(new Position(Line14.StartX, Line14.StartY, Line14.StartZ), new Position(Line14.EndX, Line14.EndY, Line14.EndZ));
                      curveElements.Add(innerFlangePlate);

                      // Arcs are skipped for a square top because their inner radius, W_Dim -
                      // Flat_Spot / 2, is zero. The top plate and walls then meet directly.
                      if (hasFlatSpot == true && square == false)
                      {
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                          // Each arc is made at the origin with sweep EndAngle - StartAngle and
                          // turned about Z by its start angle. It is then given a quarter turn
                          // about X to stand upright, moved by the translation, and finally given
                          // a quarter turn about Z. That last turn carries the translation's first
                          // component onto Y and its second onto -X. This is why the first slot
                          // holds the centre's Y and Half_Strap_Width puts the arc in the plane x
                          // = -Half_Strap_Width with the lines.
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc5.StartAngle, new Vector(0, 0, 1));
                          Arc3d Leftarc = (Arc3d)oHelper.CreateArc(null, Arc5.Radius, (Arc5.EndAngle - Arc5.StartAngle));
                          Leftarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          Leftarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(-Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                          Leftarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          Leftarc.Transform(rotMatrix);
                          curveElements.Add((ICurve)Leftarc);


                          // Inner left corner arc, built with the same steps from Arc6, about the
                          // same centre at y = -Flat_Spot / 2.
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc6.StartAngle, new Vector(0, 0, 1));
                          Arc3d LeftSecondInnerArc = (Arc3d)oHelper.CreateArc(null, Arc6.Radius, (Arc6.EndAngle - Arc6.StartAngle));
                          LeftSecondInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          LeftSecondInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(-Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                          LeftSecondInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          LeftSecondInnerArc.Transform(rotMatrix);
                          curveElements.Add((ICurve)LeftSecondInnerArc);
                         

                          // Outer right corner arc from Arc3, centred at y = +Flat_Spot / 2.
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc3.StartAngle, new Vector(0, 0, 1));
                          Arc3d Rightarc = (Arc3d)oHelper.CreateArc(null, Arc3.Radius, (Arc3.EndAngle - Arc3.StartAngle));
                          Rightarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          Rightarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                          Rightarc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          Rightarc.Transform(rotMatrix);
                          curveElements.Add((ICurve)Rightarc);


                          // Inner right corner arc from Arc4, using the same centre as the outer
                          // right arc.
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc4.StartAngle, new Vector(0, 0, 1));
                          Arc3d FirstInnerArc = (Arc3d)oHelper.CreateArc(null, Arc4.Radius, (Arc4.EndAngle - Arc4.StartAngle));
                          FirstInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          FirstInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                          FirstInnerArc.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          FirstInnerArc.Transform(rotMatrix);
                          curveElements.Add((ICurve)FirstInnerArc);
                      }
                  }
                  else if(axial == true)
                  {
                      Line3d LeftVerticalPlateLeftBack, LeftVerticalPlateRightBack, LeftPlateRightFront;
                      Line3d leftInnerExtension, leftOuterExtension, leftExtensionEnd;

                      // The split-top left arcs are built with the same steps as the flat-spot
                      // corner arcs.
                      oHelper = new SymbolGeometryHelper();
                      oHelper.ActivePosition = new Position(0, 0, 0);
                      oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Arc5.StartAngle, new Vector(0, 0, 1));
                      Arc3d Leftarc = (Arc3d)oHelper.CreateArc(null, Arc5.Radius, (Arc5.EndAngle - Arc5.StartAngle));
                      Leftarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                      Leftarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      // Flat_Spot is zero here, so the centre is at y = 0 and z = H_Dim - W_Dim +
                      // yTranslation, which equals zTranslation + yTranslation.
                      rotMatrix.Translate(new Vector(-Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                      Leftarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                      Leftarc.Transform(rotMatrix);
                      curveElements.Add((ICurve)Leftarc);


                      oHelper = new SymbolGeometryHelper();
                      oHelper.ActivePosition = new Position(0, 0, 0);
                      oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Arc6.StartAngle, new Vector(0, 0, 1));
                      Arc3d LeftSecondInnerArc = (Arc3d)oHelper.CreateArc(null, Arc6.Radius, (Arc6.EndAngle - Arc6.StartAngle));
                      LeftSecondInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                      LeftSecondInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Translate(new Vector(-Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                      LeftSecondInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                      LeftSecondInnerArc.Transform(rotMatrix);
                      curveElements.Add((ICurve)LeftSecondInnerArc);


                      // The left extension is drawn in order: inner edge, outer edge, then the top
                      // cap.
                      leftInnerExtension = new Line3d(new Position(Line16.StartX, Line16.StartY, Line16.StartZ), new Position(Line16.EndX, Line16.EndY, Line16.EndZ));
                      curveElements.Add(leftInnerExtension);

                      leftOuterExtension = new Line3d(new Position(Line17.StartX, Line17.StartY, Line17.StartZ), new Position(Line17.EndX, Line17.EndY, Line17.EndZ));
                      curveElements.Add(leftOuterExtension);

                      leftExtensionEnd = new Line3d(new Position(Line15.StartX, Line15.StartY, Line15.StartZ), new Position(Line15.EndX, Line15.EndY, Line15.EndZ));
                      curveElements.Add(leftExtensionEnd);

                      // The left half of the split top is projected here from the curves collected
                      // so far. A new collection is then started, so the main output holds only the
                      // right half's curves.
                      ComplexString3d leftStrap = new ComplexString3d(curveElements);
                      // The left half is swept on its own, using the same direction and length as
                      // the main solid. It is stored before any placement and only gets Matrix at
                      // the very end of the method.
                      Vector leftProjectVector = new Vector(1, 0, 0);
                      Projection3d leftProjection = new Projection3d(leftStrap, leftProjectVector, Strap_Width, true);
                      Outputs.Add(outputName + "Left", leftProjection);
                      // A fresh collection makes the main output hold only the right half, the
                      // right bottom and the right walls.
                      curveElements = new System.Collections.ObjectModel.Collection<ICurve>();


                      oHelper = new SymbolGeometryHelper();
                      oHelper.ActivePosition = new Position(0, 0, 0);
                      oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Arc3.StartAngle, new Vector(0, 0, 1));
                      Arc3d Rightarc = (Arc3d)oHelper.CreateArc(null, Arc3.Radius, (Arc3.EndAngle - Arc3.StartAngle));
                      Rightarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                      Rightarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Translate(new Vector(Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                      Rightarc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                      Rightarc.Transform(rotMatrix);
                      curveElements.Add((ICurve)Rightarc);


                      oHelper = new SymbolGeometryHelper();
                      oHelper.ActivePosition = new Position(0, 0, 0);
                      oHelper.SetOrientation(new Vector(0, 1, 0), new Vector(1, 0, 0));
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Arc4.StartAngle, new Vector(0, 0, 1));
                      Arc3d FirstInnerArc = (Arc3d)oHelper.CreateArc(null, Arc4.Radius, (Arc4.EndAngle - Arc4.StartAngle));
                      FirstInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                      FirstInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Translate(new Vector(Flat_Spot / 2, Half_Strap_Width, H_Dim - (W_Dim - Flat_Spot / 2) + yTranslation));
                      FirstInnerArc.Transform(rotMatrix);
                      rotMatrix = new Matrix4X4();
                      rotMatrix.SetIdentity();
                      rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                      FirstInnerArc.Transform(rotMatrix);
                      curveElements.Add((ICurve)FirstInnerArc);


                      // The right extension mirrors the left: inner edge, outer edge, then the top
                      // cap.
                      LeftVerticalPlateLeftBack = new Line3d(new Position(Line11.StartX, Line11.StartY, Line11.StartZ), new Position(Line11.EndX, Line11.EndY, Line11.EndZ));
                      curveElements.Add(LeftVerticalPlateLeftBack);

                      LeftVerticalPlateRightBack = new Line3d(new Position(Line12.StartX, Line12.StartY, Line12.StartZ), new Position(Line12.EndX, Line12.EndY, Line12.EndZ));
                      curveElements.Add(LeftVerticalPlateRightBack);

                      LeftPlateRightFront = new Line3d(new Position(Line18.StartX, Line18.StartY, Line18.StartZ), new Position(Line18.EndX, Line18.EndY, Line18.EndZ));
                      curveElements.Add(LeftPlateRightFront);
                  }
                  else
                  {
                      // Plain semicircle top. These arcs set the helper orientation with its two
                      // vectors swapped compared with the flat-spot and split arcs. They are
                      // centred at y = 0 and z = zTranslation + yTranslation.
                      if (hasFlatSpot == false && axial == false)
                      {
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc1.StartAngle, new Vector(0, 0, 1));
                          Arc3d arc1 = (Arc3d)oHelper.CreateArc(null, Arc1.Radius, (Arc1.EndAngle - Arc1.StartAngle));
                          arc1.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          arc1.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(0, Half_Strap_Width, zTranslation + yTranslation));
                          arc1.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          arc1.Transform(rotMatrix);
                          curveElements.Add((ICurve)arc1);


                          // Inner semicircle, built with the same steps as arc1 but with radius
                          // W_Dim.
                          oHelper = new SymbolGeometryHelper();
                          oHelper.ActivePosition = new Position(0, 0, 0);
                          oHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Arc2.StartAngle, new Vector(0, 0, 1));
                          Arc3d arc2 = (Arc3d)oHelper.CreateArc(null, Arc2.Radius, (Arc2.EndAngle - Arc2.StartAngle));
                          arc2.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                          arc2.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Translate(new Vector(0, Half_Strap_Width, zTranslation + yTranslation));
                          arc2.Transform(rotMatrix);
                          rotMatrix = new Matrix4X4();
                          rotMatrix.SetIdentity();
                          rotMatrix.Rotate(Math.PI / 2, new Vector(0, 0, 1));
                          arc2.Transform(rotMatrix);
                          curveElements.Add((ICurve)arc2);
                      }
                  }

                  // Line3 is left out only for square one-sided straps. There the top plate ends
                  // at the inner wall and Line1 closes it instead.
                  if (!(oneSided == true && square == true))
                  {
                      Line3d addVerticalPlateRight;
                      
                      addVerticalPlateRight = new Line3d(new Position(Line3.StartX, Line3.StartY, Line3.StartZ), new Position(Line3.EndX, Line3.EndY, Line3.EndZ));
                      curveElements.Add(addVerticalPlateRight);
                  }

                  // The right wing pieces are only added for two-sided straps, matching Line3
                  // being skipped for one-sided winged straps.
                  if(addWings == true)
                  {
                      if (oneSided == false)
                      {
                          Line3d addRearFirstPlate, addRearSecondPlate;
                          addRearFirstPlate = new Line3d(new Position(Line9.StartX, Line9.StartY, Line9.StartZ), new Position(Line9.EndX, Line9.EndY, Line9.EndZ));
                          curveElements.Add(addRearFirstPlate);
                     
                          addRearSecondPlate = new Line3d(new Position(Line10.StartX, Line10.StartY, Line10.StartZ), new Position(Line10.EndX, Line10.EndY, Line10.EndZ));
                          curveElements.Add(addRearSecondPlate);

                      }
                  }
                  // Line1 is left out for one-sided non-square straps, whose right side ends with
                  // Line3 where the arcs end.
                  if (!(oneSided == true && square == false))
                  {

                      Line3d addRearIntermeditateConnector;
                      
                      addRearIntermeditateConnector = new Line3d(new Position(Line1.StartX, Line1.StartY, Line1.StartZ), new Position(Line1.EndX, Line1.EndY, Line1.EndZ));
                      curveElements.Add(addRearIntermeditateConnector);

                  }
                  // The inner right wall exists only on two-sided straps.
                  if (oneSided != true)
                  {

                      Line3d addRearIntermeditateBottom;
                      
                      addRearIntermeditateBottom = new Line3d(new Position(Line2.StartX, Line2.StartY, Line2.StartZ), new Position(Line2.EndX, Line2.EndY, Line2.EndZ));
                      curveElements.Add(addRearIntermeditateBottom);
                  }
                  // The projection sweeps the profile Strap_Width along +X, starting from x =
                  // -Half_Strap_Width, so the solid is centred on x = 0.
                  ComplexString3d strap = new ComplexString3d(curveElements);
                  Vector projectVector = new Vector(1, 0, 0);
                  Projection3d projection = new Projection3d(strap, projectVector, Strap_Width, true);
                  // The caller's matrix places the solid before it is stored under outputName.
                  projection.Transform(Matrix);
                  rotMatrix = new Matrix4X4();
                  rotMatrix.SetIdentity();
                  rotMatrix.Rotate(Math.PI, new Vector(1, 0, 0));
                  Outputs.Add(outputName, projection);
              
                  // The left half was stored unplaced, so it is fetched by name and given the same
                  // placement. axial already implies there is no flat spot.
                  if (axial == true && hasFlatSpot == false)
                  {
                      Geometry3d projection2 = (Geometry3d)Outputs[outputName + "Left"];
                      projection2.Transform(Matrix);
                  }
              }
          }
          catch
          {
              // The generic error is set only when no message exists yet, so an error or
              // information message set earlier in the method is kept.
              if (ToDoListMessage == null)
                  ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.SmartPartError, SmartPartLocalizer.GetString(271, "Error in AddStrap"));
          }
      }
  }
  //---------------------------------------------------------------------
}
//------------------------------------------------------------------------------------------------
