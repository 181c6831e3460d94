/*
 * Builds the 3D symbol of a yoke clamp and adds each solid to the output dictionary under
 * outputName plus a suffix. It first checks three inputs and collects warnings. It then fills in
 * missing or out-of-range dimensions in a fixed order, because later rules read values that
 * earlier ones set. Next it draws the top plate as a projected outline, then pin-and-lug boxes or
 * a plain block, then U-bolts with nuts, optional pads and straps. The plate, pin and pad geometry
 * is built in a local frame, with Width3 along X and heights along Z, centred on x = 0, and is
 * then moved by the caller's matrix. U-bolts, nuts and straps are handed their own local matrices
 * instead.
 */
using System;
using System.Linq;
using System.Text;
using System.Collections.ObjectModel;

using Middle = Valnovex.SP3D.Common.Middle;
using SupportHelper = Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition: SupportHelper.HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Mutates dimensions on yokeClamp as it goes, so every value drawn below is the adjusted
        /// one. Failed checks do not stop drawing; they only become a warning posted at the end.
        /// </summary>
        public void AddYokeClamp(SmartPartComponentDefinition.YokeClampInputs yokeClamp, Middle.Matrix4X4 matrix, Middle.OutputDictionary outputs, string outputName)
        {
            try
            {
                int intError = 0;
                string[] strError = new string[intError];
                // Collects the localized warnings from the three checks below. It is posted as a
                // single to-do message after all geometry has been added.
                StringBuilder strErrorBuilder = new StringBuilder();
                // This helper is reused for boxes. Every box below sets ActivePosition and
                // orientation again before CreateBox, so this starting setup does not shape any
                // solid.
                Middle.Services.SymbolGeometryHelper aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                aGeomHelper.ActivePosition = new Middle.Position(0.0, 0.0, 0.0);
                aGeomHelper.SetOrientation(new Middle.Vector(0, 0, 1), new Middle.Vector(1, 0, 0));

                if (yokeClamp.Diameter1 < 0)
                    strErrorBuilder.Append(SmartPartLocalizer.GetString(199, "Enter Positive value for Diameter1"));
                // RodTakeOut is the height of the pin axis and must clear the pipe radius plus the
                // pin radius. For example, with Diameter1 = 100 and Pin1Diameter = 20 it must
                // exceed 60; at 60 or less only the warning is added.
                if (yokeClamp.RodTakeOut <= 0.5 * yokeClamp.Diameter1 + 0.5 * yokeClamp.Pin1Diameter)
                    strErrorBuilder.Append(SmartPartLocalizer.GetString(200, "Rod Takeout Should greater than half of the Diamter1 plus half of the Pin1 Diameter"));
                if (yokeClamp.Pin1Diameter < 0)
                    strErrorBuilder.Append(SmartPartLocalizer.GetString(247, "Enter Positive value for Pin1 Diameter"));

                // Defaults for the plate heights chain together. With Diameter1 = 100,
                // Pin1Diameter = 20 and all heights unset, Height3 = 25, Height4 = 25 + 40 = 65
                // and Height5 = 50 + 40 = 90. The plate, which is Height4 - Height3 thick, then
                // ends exactly at the pipe radius of 50.
                if (yokeClamp.Height3 < 0)
                    yokeClamp.Height3 = 0.25 * yokeClamp.Diameter1;
                if (yokeClamp.Height4 <= yokeClamp.Height3)
                    yokeClamp.Height4 = yokeClamp.Height3 + 2 * yokeClamp.Pin1Diameter;
                if (yokeClamp.Height5 <= 0.5 * yokeClamp.Diameter1)
                    yokeClamp.Height5 = 0.5 * yokeClamp.Diameter1 + yokeClamp.Height4 - yokeClamp.Height3;
                // Height6 is the extra lug height above the pin axis; a value at or below the pin
                // radius becomes 1.5 × Pin1Diameter (30 in the example).
                if (yokeClamp.Height6 <= 0.5 * yokeClamp.Pin1Diameter)
                    yokeClamp.Height6 = 1.5 * yokeClamp.Pin1Diameter;
                // Only a positive Height7 is raised to at least the pipe radius. Zero or negative
                // is left as is and selects the other inner edge of the plate outline below.
                if (yokeClamp.Height7 > 0)
                {
                    if (yokeClamp.Height7 <= 0.5 * yokeClamp.Diameter1)
                        yokeClamp.Height7 = 0.5 * yokeClamp.Diameter1;
                }

                // Length3, the overall plate length, is checked against the U-bolt width and rod
                // size as passed in. Those U-bolt values are adjusted only later, and the U-bolt
                // width is then clamped to fit inside this Length3.
                if (yokeClamp.Length3 <= yokeClamp.UBolt.UBoltWidth + yokeClamp.UBolt.UBoltRodDia)
                    yokeClamp.Length3 = yokeClamp.UBolt.UBoltWidth + 2 * yokeClamp.UBolt.UBoltDia2;
                if (yokeClamp.Width3 < yokeClamp.Pin1Diameter)
                    yokeClamp.Width3 = 2 * yokeClamp.Pin1Diameter;
                // Width4 is the lug or block depth along X; when too small it simply takes Width3.
                if (yokeClamp.Width4 < yokeClamp.Pin1Diameter)
                    yokeClamp.Width4 = yokeClamp.Width3;
                // PinOrLug 1 draws a pin held between two lugs and PinOrLug 2 draws a single lug.
                // Any other value leaves Length4 untouched here and is drawn as the single-lug
                // case below.
                if (yokeClamp.PinOrLug == 1)
                {
                    if (yokeClamp.Length4 <= 0)
                        yokeClamp.Length4 = 1.5 * yokeClamp.Pin1Diameter;
                }
                else if (yokeClamp.PinOrLug == 2)
                {
                    if (yokeClamp.Length4 <= 0)
                        yokeClamp.Length4 = 0.5 * yokeClamp.Pin1Diameter;
                    // For the single lug, Length4 is capped at Width3, so with Width3 = 40 a
                    // Length4 of 60 becomes 40.
                    if (yokeClamp.Length4 > yokeClamp.Width3)
                        yokeClamp.Length4 = yokeClamp.Width3;
                }
                // Length5 is the gap between the two lugs and must lie strictly between 0 and
                // Length4. Otherwise it becomes Pin1Diameter: with Length4 = 30 and Pin1Diameter =
                // 20 each lug band is (30 - 20) / 2 = 5 long.
                if (yokeClamp.PinOrLug == 1)
                    if (yokeClamp.Length5 <= 0 || yokeClamp.Length5 >= yokeClamp.Length4)
                        yokeClamp.Length5 = yokeClamp.Pin1Diameter;
                // Length7, the top width of the plate outline, is clamped into [Length5, Length3].
                // If Length5 exceeds Length3, the second clamp wins and Length7 = Length3.
                if (yokeClamp.Length7 < yokeClamp.Length5)
                    yokeClamp.Length7 = yokeClamp.Length5;
                if (yokeClamp.Length7 > yokeClamp.Length3)
                    yokeClamp.Length7 = yokeClamp.Length3;
                // Length6 marks the optional step in the outline. Zero or too large means no step,
                // so it becomes Length3; it is then raised to at least Length7. After the first
                // rule it can be 0 only when Length3 is 0.
                if (yokeClamp.Length6 == 0 || yokeClamp.Length6 > yokeClamp.Length3)
                    yokeClamp.Length6 = yokeClamp.Length3;
                if (yokeClamp.Length6 != 0 && yokeClamp.Length6 < yokeClamp.Length7)
                    yokeClamp.Length6 = yokeClamp.Length7;
                // For a single lug the pin spans exactly the lug. Otherwise a pin shorter than the
                // lug span grows to Length4 + Pin1Diameter, for example 30 + 20 = 50.
                if (yokeClamp.PinOrLug == 2)
                    yokeClamp.Pin1Length = yokeClamp.Length4;
                else if (yokeClamp.Pin1Length < yokeClamp.Length4)
                    yokeClamp.Pin1Length = yokeClamp.Length4 + yokeClamp.Pin1Diameter;

                // A negative U-bolt rod size falls back to the pin diameter; zero is kept.
                if (yokeClamp.UBolt.UBoltRodDia < 0)
                    yokeClamp.UBolt.UBoltRodDia = yokeClamp.Pin1Diameter;
                // The U-bolt must straddle the pipe, so its width is at least Diameter1 + rod
                // size. The upper clamp to Length3 - rod size runs second and wins if the two
                // conflict.
                if (yokeClamp.UBolt.UBoltWidth < yokeClamp.Diameter1 + yokeClamp.UBolt.UBoltRodDia)
                    yokeClamp.UBolt.UBoltWidth = yokeClamp.Diameter1 + yokeClamp.UBolt.UBoltRodDia;
                if (yokeClamp.UBolt.UBoltWidth > yokeClamp.Length3 - yokeClamp.UBolt.UBoltRodDia)
                    yokeClamp.UBolt.UBoltWidth = yokeClamp.Length3 - yokeClamp.UBolt.UBoltRodDia;
                // The U-bolt legs must reach at least the top of the plate at Height4, where the
                // nuts are placed.
                if (yokeClamp.UBolt.UBoltCenterToEnd < yokeClamp.Height4)
                    yokeClamp.UBolt.UBoltCenterToEnd = yokeClamp.Height4;

                // When Length6 differs from both Length3 and Length7, the outline gets a real step
                // at ±Length6 / 2 and has 13 points. Otherwise the 11-point outline below is used.
                // Either way the last point repeats the first, closing the profile.
                if (yokeClamp.Length6 != yokeClamp.Length3 && yokeClamp.Length6 != yokeClamp.Length7)
                {
                    Collection<Middle.Position> Positions = new Collection<Middle.Position>();
                    // Points run along the side face x = -Width3 / 2 in the YZ plane: up over the
                    // top at Height5, out to the ends between Height3 and Height4, and across the
                    // inner edge.
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length6 / 2, yokeClamp.Height4));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length3 / 2, yokeClamp.Height4));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length3 / 2, yokeClamp.Height3));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length6 / 2, yokeClamp.Height3));
                    // The inner bottom edge sits at Height7 when it is set. Otherwise it sits at
                    // Height5 less the plate thickness, so the top band is as thick as the end
                    // plates.
                    if (yokeClamp.Height7 > 0)
                    {
                        Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height7));
                        Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length7 / 2, yokeClamp.Height7));
                    }
                    else
                    {
                        Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5 - (yokeClamp.Height4 - yokeClamp.Height3)));
                        Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length7 / 2, yokeClamp.Height5 - (yokeClamp.Height4 - yokeClamp.Height3)));
                    }
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length6 / 2, yokeClamp.Height3));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length3 / 2, yokeClamp.Height3));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length3 / 2, yokeClamp.Height4));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length6 / 2, yokeClamp.Height4));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length7 / 2, yokeClamp.Height5));
                    Positions.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5));

                    Collection<Middle.ICurve> Curves = new Collection<Middle.ICurve>();
                    Curves.Add(new Middle.LineString3d(Positions));
                    // Projecting the side-face profile by Width3 along +X makes the solid span
                    // from -Width3 / 2 to +Width3 / 2.
                    Middle.Vector Vector = new Middle.Vector(yokeClamp.Width3, 0, 0);
                    Middle.Projection3d projectString = new Middle.Projection3d(new Middle.ComplexString3d(Curves), Vector, Vector.Length, true);
                    // The caller's matrix is applied only after the shape is complete in the local
                    // frame.
                    projectString.Transform(matrix);
                    outputs.Add(outputName + "TopShp", projectString);
                }
                else
                {
                    // This is the midpoint between Length7 and Length3. With Length7 = 40 and
                    // Length3 = 160 it is 40 + 60 = 100, so the sloped inner corners sit at y =
                    // ±50 on Height3.
                    double intLength2 = yokeClamp.Length7 + (yokeClamp.Length3 - yokeClamp.Length7) / 2;
                    Collection<Middle.Position> PositionsX = new Collection<Middle.Position>();
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length3 / 2, yokeClamp.Height4));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length3 / 2, yokeClamp.Height3));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -intLength2 / 2, yokeClamp.Height3));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5 - (yokeClamp.Height4 - yokeClamp.Height3)));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length7 / 2, yokeClamp.Height5 - (yokeClamp.Height4 - yokeClamp.Height3)));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, intLength2 / 2, yokeClamp.Height3));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length3 / 2, yokeClamp.Height3));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length3 / 2, yokeClamp.Height4));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, yokeClamp.Length7 / 2, yokeClamp.Height5));
                    PositionsX.Add(new Middle.Position(-yokeClamp.Width3 / 2, -yokeClamp.Length7 / 2, yokeClamp.Height5));

                    Collection<Middle.ICurve> Curves2 = new Collection<Middle.ICurve>();
                    Curves2.Add(new Middle.LineString3d(PositionsX));
                    Middle.Vector Vector = new Middle.Vector(yokeClamp.Width3, 0, 0);
                    Middle.Projection3d projectString = new Middle.Projection3d(new Middle.ComplexString3d(Curves2), Vector, Vector.Length, true);
                    projectString.Transform(matrix);
                    outputs.Add(outputName + "TopShp", projectString);
                }
                //Pin
                if (yokeClamp.Pin1Diameter > 0)
                {
                    // Orientation 1 lays the pin along Y; any other value lays it along X. The two
                    // lug boxes are the same in both cases.
                    if (yokeClamp.PinOrLug == 1)
                    {
                        if (yokeClamp.Orientation == 1)
                        {
                            // The Y value is the middle of the lug band between Length5 / 2 and
                            // Length4 / 2: with 30 and 20 it is 10 + 2.5 = 12.5. The Z value is
                            // the middle of the span from Height5 to RodTakeOut + Height6: with
                            // 90, 100 and 30 it is 110, and the box height is 40.
                            aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, (yokeClamp.Length4 - yokeClamp.Length5) / 4 + yokeClamp.Length5 / 2, yokeClamp.Height5 + (yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5) / 2);
                            aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                            Middle.Projection3d dBox = aGeomHelper.CreateBox(null, yokeClamp.Width4, (yokeClamp.Length4 - yokeClamp.Length5) / 2, yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5);
                            dBox.Transform(matrix);
                            outputs.Add(outputName + "PinBoxLeft", dBox);

                            aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, -(yokeClamp.Length4 - yokeClamp.Length5) / 4 - yokeClamp.Length5 / 2, yokeClamp.Height5 + (yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5) / 2);
                            aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                            Middle.Projection3d dBox2 = aGeomHelper.CreateBox(null, yokeClamp.Width4, (yokeClamp.Length4 - yokeClamp.Length5) / 2, yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5);
                            dBox2.Transform(matrix);
                            outputs.Add(outputName + "PinBoxRight", dBox2);

                            // A fresh helper is used so that the cylinder does not pick up the
                            // position and axes left by the lug boxes.
                            aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                            // The axis vector runs from -Pin1Length / 2 to +Pin1Length / 2 at
                            // height RodTakeOut, so its length is the cylinder length. The
                            // cylinder starts at the negative end.
                            Middle.Vector Vector1 = new Middle.Position(0, yokeClamp.Pin1Length / 2, yokeClamp.RodTakeOut).Subtract(new Middle.Position(0, -yokeClamp.Pin1Length / 2, yokeClamp.RodTakeOut));
                            Middle.Vector Vector2 = Vector1.GetOrthogonalVector();
                            aGeomHelper.ActivePosition = new Middle.Position(0, -yokeClamp.Pin1Length / 2, yokeClamp.RodTakeOut);
                            aGeomHelper.SetOrientation(Vector1, Vector2);
                            Middle.Projection3d dCylinder = aGeomHelper.CreateCylinder(null, yokeClamp.Pin1Diameter / 2, Vector1.Length);
                            dCylinder.Transform(matrix);
                            outputs.Add(outputName + "PinCylinder", dCylinder);
                        }
                        else
                        {
                            aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, (yokeClamp.Length4 - yokeClamp.Length5) / 4 + yokeClamp.Length5 / 2, yokeClamp.Height5 + (yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5) / 2);
                            aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                            Middle.Projection3d dBox = aGeomHelper.CreateBox(null, yokeClamp.Width4, (yokeClamp.Length4 - yokeClamp.Length5) / 2, yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5);
                            dBox.Transform(matrix);
                            outputs.Add(outputName + "PinBoxLeft", dBox);

                            aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, -(yokeClamp.Length4 - yokeClamp.Length5) / 4 - yokeClamp.Length5 / 2, yokeClamp.Height5 + (yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5) / 2);
                            aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                            Middle.Projection3d dBox2 = aGeomHelper.CreateBox(null, yokeClamp.Width4, (yokeClamp.Length4 - yokeClamp.Length5) / 2, yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5);
                            dBox2.Transform(matrix);
                            outputs.Add(outputName + "PinBoxRight", dBox2);

                            aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                            // Same pin as above, but along X, so it crosses the lug boxes rather
                            // than passing through them lengthwise.
                            Middle.Vector Vector1 = new Middle.Position(yokeClamp.Pin1Length / 2, 0, yokeClamp.RodTakeOut).Subtract(new Middle.Position(-yokeClamp.Pin1Length / 2, 0, yokeClamp.RodTakeOut));
                            Middle.Vector Vector2 = Vector1.GetOrthogonalVector();
                            aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Pin1Length / 2, 0, yokeClamp.RodTakeOut);
                            aGeomHelper.SetOrientation(Vector1, Vector2);
                            Middle.Projection3d dCylinder = aGeomHelper.CreateCylinder(null, yokeClamp.Pin1Diameter / 2, Vector1.Length);
                            dCylinder.Transform(matrix);
                            outputs.Add(outputName + "PinCylinder", dCylinder);
                        }
                    }
                    else
                    {
                        // Single-lug case: only the negative-Y box is drawn, and here it is named
                        // PinBoxLeft. It uses Length5 as given, because the gap default applies
                        // only when PinOrLug is 1.
                        aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, -(yokeClamp.Length4 - yokeClamp.Length5) / 4 - yokeClamp.Length5 / 2, yokeClamp.Height5 + (yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5) / 2);
                        aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                        Middle.Projection3d dBox2 = aGeomHelper.CreateBox(null, yokeClamp.Width4, (yokeClamp.Length4 - yokeClamp.Length5) / 2, yokeClamp.RodTakeOut + yokeClamp.Height6 - yokeClamp.Height5);
                        dBox2.Transform(matrix);
                        outputs.Add(outputName + "PinBoxLeft", dBox2);

                        aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                        // The cylinder spans Length4. For PinOrLug 2 this equals Pin1Length, which
                        // was set to Length4 above.
                        Middle.Vector Vector1 = new Middle.Position(0, yokeClamp.Length4 / 2, yokeClamp.RodTakeOut).Subtract(new Middle.Position(0, -yokeClamp.Length4 / 2, yokeClamp.RodTakeOut));
                        Middle.Vector Vector2 = Vector1.GetOrthogonalVector();
                        aGeomHelper.ActivePosition = new Middle.Position(0, -yokeClamp.Length4 / 2, yokeClamp.RodTakeOut);
                        aGeomHelper.SetOrientation(Vector1, Vector2);
                        Middle.Projection3d dCylinder = aGeomHelper.CreateCylinder(null, yokeClamp.Pin1Diameter / 2, Vector1.Length);
                        dCylinder.Transform(matrix);
                        outputs.Add(outputName + "PinCylinder", dCylinder);
                    }
                }
                else
                {
                    // With no pin diameter, a solid block of TopBlockWidth along Y fills the space
                    // from Height5 up to RodTakeOut, centred at their midpoint.
                    aGeomHelper.ActivePosition = new Middle.Position(-yokeClamp.Width4 / 2, 0, yokeClamp.Height5 + (yokeClamp.RodTakeOut - yokeClamp.Height5) / 2);
                    aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                    Middle.Projection3d dBox2 = aGeomHelper.CreateBox(null, yokeClamp.Width4, yokeClamp.TopBlockWidth, yokeClamp.RodTakeOut - yokeClamp.Height5);
                    dBox2.Transform(matrix);
                    outputs.Add(outputName + "PinBoxLeft", dBox2);
                }

                // The array is sized by the truncated quantity. Each pass calls MultiPosition
                // again and keeps only entry i, and the stations it returns are measured across
                // Width3.
                double[] dc = new double[(int)yokeClamp.Multi1Qty];
                for (int i = 0; i <= yokeClamp.Multi1Qty - 1; i++)
                {
                    // U-bolt stations are spaced using the rod size. Subtracting Width3 / 2 later
                    // re-centres them on x = 0: a station at 10 with Width3 = 40 ends up at x =
                    // -10.
                    dc[i] = MultiPosition(yokeClamp.Width3, yokeClamp.Multi1Qty, yokeClamp.Multi1LocateBy, yokeClamp.Multi1Location, yokeClamp.UBolt.UBoltRodDia)[i];
                }

                for (int i = 0; i <= yokeClamp.Multi1Qty - 1; i++)
                {
                    Middle.Matrix4X4 UBoltMatrix = new Middle.Matrix4X4();
                    UBoltMatrix.SetIdentity();
                    // The matrix combines a shift to the station with a half-turn about X. Only
                    // this local matrix goes to AddUBolt. The U-bolt suffix is 1-based, while the
                    // nut and pad suffixes are 0-based.
                    UBoltMatrix.Translate(new Middle.Vector(dc[i] - yokeClamp.Width3 / 2, 0, 0));
                    UBoltMatrix.Rotate(Math.PI, new Middle.Vector(1, 0, 0));
                    this.AddUBolt(yokeClamp.UBolt, yokeClamp.Diameter1, UBoltMatrix, outputs, outputName + "UBolt" + (i + 1));
                }
                for (int i = 0; i <= yokeClamp.Multi1Qty - 1; i++)
                {
                    Middle.Matrix4X4 NutMatrix = new Middle.Matrix4X4();
                    // Nuts go on both U-bolt legs at y = ±UBoltWidth / 2. The first of each pair
                    // rests on Height4 and the second is stacked on it by the first nut's
                    // ShapeLength: with Height4 = 65 and ShapeLength = 16, Nut2 sits at 81.
                    NutMatrix.Origin = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, yokeClamp.UBolt.UBoltWidth / 2, yokeClamp.Height4);
                    // NutMatrix is reused for all four nuts; only its Origin changes between
                    // calls.
                    this.AddNut(yokeClamp.Nut1, NutMatrix, outputs, outputName + "Nut1_" + i);
                    NutMatrix.Origin = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, yokeClamp.UBolt.UBoltWidth / 2, yokeClamp.Height4 + yokeClamp.Nut1.ShapeLength);
                    this.AddNut(yokeClamp.Nut2, NutMatrix, outputs, outputName + "Nut2_" + i);
                    NutMatrix.Origin = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, -yokeClamp.UBolt.UBoltWidth / 2, yokeClamp.Height4);
                    this.AddNut(yokeClamp.Nut3, NutMatrix, outputs, outputName + "Nut3_" + i);
                    NutMatrix.Origin = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, -yokeClamp.UBolt.UBoltWidth / 2, yokeClamp.Height4 + yokeClamp.Nut3.ShapeLength);
                    this.AddNut(yokeClamp.Nut4, NutMatrix, outputs, outputName + "Nut4_" + i);
                }
                for (int i = 0; i <= yokeClamp.Multi1Qty - 1; i++)
                {
                    // Pads are drawn only when all three dimensions are positive. Block1 sits
                    // above the level Diameter1 / 2 + Gap1 and Block2 sits directly below it.
                    // Like the U-bolts, these use dc[i] with the -Width3 / 2 shift.
                    if (yokeClamp.Height1 > 0 && yokeClamp.Width1 > 0 && yokeClamp.Length1 > 0)
                    {
                        aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                        aGeomHelper.ActivePosition = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, 0, yokeClamp.Diameter1 / 2 + yokeClamp.Gap1);
                        aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                        Middle.Projection3d dBox = aGeomHelper.CreateBox(null, yokeClamp.Length1, yokeClamp.Width1, yokeClamp.Height1);
                        dBox.Transform(matrix);
                        outputs.Add(outputName + "Block1_" + i, dBox);
                    }

                    if (yokeClamp.Height2 > 0 && yokeClamp.Width2 > 0 && yokeClamp.Length2 > 0)
                    {
                        aGeomHelper = new Middle.Services.SymbolGeometryHelper();
                        aGeomHelper.ActivePosition = new Middle.Position(dc[i] - yokeClamp.Width3 / 2, 0, yokeClamp.Diameter1 / 2 + yokeClamp.Gap1 - yokeClamp.Height2);
                        aGeomHelper.SetOrientation(new Middle.Vector(1, 0, 0), new Middle.Vector(0, 1, 0));
                        Middle.Projection3d dBox = aGeomHelper.CreateBox(null, yokeClamp.Length2, yokeClamp.Width2, yokeClamp.Height2);
                        dBox.Transform(matrix);
                        outputs.Add(outputName + "Block2_" + i, dBox);
                    }
                }

                // Strap stations use the same spacing scheme, with the strap stock width as the
                // item size and their own quantity and locate settings.
                double[] strapPosition = new double[(int)yokeClamp.Multi2Qty];
                for (int i = 0; i <= yokeClamp.Multi2Qty - 1; i++)
                {
                    strapPosition[i] = MultiPosition(yokeClamp.Width3, yokeClamp.Multi2Qty, yokeClamp.Multi2LocateBy, yokeClamp.Multi2Location, yokeClamp.Strap.StrapStockWidth)[i];
                }
                for (int i = 0; i <= yokeClamp.Multi2Qty - 1; i++)
                {
                    if (yokeClamp.Strap.StrapWidthWings != 0 || yokeClamp.Strap.StrapWidthWings > yokeClamp.Strap.StrapWidthInside + 2 * yokeClamp.Strap.StrapThickness)
                    {
                        // The strap matrix is built like the U-bolt one: a shift to the station
                        // less Width3 / 2, then a half-turn about X.
                        Middle.Matrix4X4 StrapMatrix = new Middle.Matrix4X4();
                        StrapMatrix.SetIdentity();
                        StrapMatrix.Translate(new Middle.Vector(strapPosition[i] - yokeClamp.Width3 / 2, 0, 0));
                        StrapMatrix.Rotate(Math.PI, new Middle.Vector(1, 0, 0));
                        this.AddStrap(yokeClamp.Strap, yokeClamp.Diameter1, StrapMatrix, outputs, outputName + "Strap" + (i + 1));
                    }
                    else
                    {
                        Middle.Matrix4X4 StrapMatrix = new Middle.Matrix4X4();
                        StrapMatrix.SetIdentity();
                        StrapMatrix.Translate(new Middle.Vector(strapPosition[i] - yokeClamp.Width3 / 2, 0, 0));
                        StrapMatrix.Rotate(Math.PI, new Middle.Vector(1, 0, 0));
                        this.AddStrap(yokeClamp.Strap, yokeClamp.Diameter1, StrapMatrix, outputs, outputName + "Strap" + (i + 1));
                    }
                }

                // The warning is posted only after all geometry has been added. Shapes drawn from
                // defaulted values stay in outputs even when a check failed.
                if (strErrorBuilder.Length > 0)
                {
                    this.ToDoListMessage = new Middle.Services.ToDoListMessage(Middle.Services.ToDoMessageTypes.ToDoMessageWarning, strErrorBuilder.ToString());
                }
            }
            catch
            { 
                // An exception ends drawing early, and the solids already added stay in outputs.
                // The error message is set only if no to-do message is already present, so an
                // existing one is kept.
                if(this.ToDoListMessage== null)
                this.ToDoListMessage = new Middle.Services.ToDoListMessage(Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(248, "Error in AddYokeClamp"));
            }
        }
    }
}
