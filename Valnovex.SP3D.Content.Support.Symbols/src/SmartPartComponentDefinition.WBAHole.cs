using System;
using System.Text;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Content.Support;
using Valnovex.SP3D.Support.Middle;
namespace Valnovex.SP3D.Content.Support.Symbols
{
	public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
	{
        /// <summary>
        /// Values at or below 0.000001 count as zero throughout. The suffixes used are STRAP,
        /// BOTTOM, SIDE1, SIDE2, TOP, TOP2, TOPCONCRETE and EXTRARODCONN, and the matrix is always
        /// applied as the last transform of each piece.
        /// </summary>
        public void AddWBAHole(WBAHoleInputs wbaHole, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {

                // A new helper is made before every shape so the ActivePosition set for one shape
                // never carries over to the next.
                SymbolGeometryHelper shapeHelper = new SymbolGeometryHelper();
                StringBuilder sError = new StringBuilder();
              Matrix4X4 trans=new Matrix4X4();
              // A zero Gap1 means no plates, only the concrete cut and the nut, so Offset1 becomes
              // half the nut thickness and an unset Width4 copies Length3, giving a square cut
              // footprint. This runs before the config 1 default below, so it tests Gap1 as given.
              if (wbaHole.Gap1 <= 0.000001)
              {
                  wbaHole.Offset1 = wbaHole.Thickness5/2;
                  if (wbaHole.Width4 <= 0.000001 )
                  {
                      wbaHole.Width4 = wbaHole.Length3;
                  }
              }
                // For config 1 an unset gap takes the stock width Width1, so the strap built below
                // always has Width1 as its inside width when Gap1 was zero.
                if (wbaHole.WBAHoleConfig == 1)
                {
                    if (wbaHole.Gap1 - 0.000001 <= 0)
                    {
                        wbaHole.Gap1 = wbaHole.Width1; //giving default value if gap is 0
                    }
                }
                  
                  if(wbaHole.WBAHoleConfig==1)
                {
                    if(wbaHole.Gap1-0.000001<=0)
                    {
                        wbaHole.Gap1=wbaHole.Width1; //giving default value if gap is 0
                    }
                }
//INPUT VALIDATION OF WBA HOLE
         if(wbaHole.Offset1<-0.000001)  sError.Append(SmartPartLocalizer.GetString(48,"Enter positive value for Offset1"));
         // Each message is appended and the part is still built. Offset1, Gap1, Thickness1,
         // Height1 and Width1 keep their negative values, while Offset2, Thickness2 and Thickness3
         // are also replaced below, since a negative value passes their "at or below zero" tests.
         if(wbaHole.Gap1<-0.000001) sError.Append(SmartPartLocalizer.GetString(34,"Enter positive value for Gap1"));
         if(wbaHole.Thickness1<-0.000001) sError.Append(SmartPartLocalizer.GetString(35,"Enter positive value for Thickness1"));
         if(wbaHole.Height1<-0.000001) sError.Append(SmartPartLocalizer.GetString(36,"Enter positive value for Height1"));
         if(wbaHole.Width1<-0.000001) sError.Append(SmartPartLocalizer.GetString(37,"Enter positive value for Width1"));
         if(wbaHole.Offset2<-0.000001) sError.Append(SmartPartLocalizer.GetString(49,"Enter positive value for Offset2"));
         // The side and top plates start at y = -Offset2 and are Width1 wide, so this default
         // centers them on the y axis: Width1 = 0.05 gives y from -0.025 to 0.025.
         if(wbaHole.Offset2-0.000001<=0) wbaHole.Offset2=wbaHole.Width1/2;
         // Length1 is only replaced when it is unset and shorter than the gap. It then equals
         // Gap1, which sends the side plates into the full-height branch.
         if((wbaHole.Length1<wbaHole.Gap1)&&(wbaHole.Length1-0.000001<=0)) wbaHole.Length1=wbaHole.Gap1;
         if((wbaHole.Width2<wbaHole.Width1)&&(wbaHole.Width2-0.000001<=0)) wbaHole.Width2=wbaHole.Width1;
         if(wbaHole.Thickness2<-0.000001) sError.Append(SmartPartLocalizer.GetString(47,"Enter positive value for Thickness2"));
         // Unset plate thicknesses fall back to the side thickness Thickness1.
         if(wbaHole.Thickness2-0.000001<=0) wbaHole.Thickness2=wbaHole.Thickness1;
         if(wbaHole.Width3-0.000001<=0) wbaHole.Width3=wbaHole.Width1;
         if(wbaHole.Thickness3<-0.000001) sError.Append(SmartPartLocalizer.GetString(50,"Enter positive value for Thickness3"));
         if(wbaHole.Thickness3-0.000001<=0) wbaHole.Thickness3=wbaHole.Thickness1;
         // Offset3 centers the concrete box on y the same way Offset2 does for the plates. It uses
         // Width4, which may have just been copied from Length3.
         if(wbaHole.Offset3-0.000001<=0) wbaHole.Offset3=wbaHole.Width4/2;
         
         // Config 1 replaces the plates with a one-sided strap whose inside width is the gap and
         // whose wings span Length2.
         if(wbaHole.WBAHoleConfig==1)
         {
            StrapInputs strap;
            strap.StrapWidthInside=wbaHole.Gap1;
            strap.StrapThickness=wbaHole.Thickness1;
            // The inside height leaves out the strap thickness. For example, Height1 = 0.1 and
            // Thickness1 = 0.01 give 0.09.
            strap.StrapHeightInside=wbaHole.Height1-wbaHole.Thickness1;
            strap.StrapStockWidth=wbaHole.Width1;
            strap.StrapFlatSpot=0.9*wbaHole.Gap1;
            strap.StrapTopGap=0.0;
            strap.StrapWidthWings=wbaHole.Length2;
            strap.StrapOneSided=2;
            strap.StrapSplitGap=0.0;
            strap.StrapSplitExtension=0.0;
            Matrix4X4 strapHole=new Matrix4X4();
            strapHole.SetIdentity();
            strapHole.Rotate(Math.PI,new Vector(1,0,0));
            // The strap is flipped half a turn about X. The offset is passed through the flipped
            // matrix so that it is stated in that frame: with the numbers above and Gap1 = 0.04 it
            // is 0.09 - 0.02 = 0.07 along the flipped Z.
            strapHole.Translate(strapHole.Transform(new Vector(0,0,strap.StrapHeightInside-wbaHole.Gap1/2)));
            AddStrap(strap,wbaHole.Gap1,strapHole,outputs,outputName+"STRAP");
            // AddStrap must already have stored this key. The strap it built in its local frame is
            // read back so the caller's placement can be applied.
            Projection3d strapPrj=(Projection3d)outputs[outputName+"STRAP"];
            strapPrj.Transform(matrix);
         }
                // Gap1 is tested here after the config 1 default, so config 1 with a nonzero
                // Width1 always reaches the else branch.
                if (wbaHole.Gap1 <= 0.000001 )
                {
                 
               
                    // We don't need to create the bottom, sides or top plate. The WBA will just cutt the surface on which it will be mounted, WBAHole.Length3=0 nothing else to do
                }
                else
                {
                    // bottom plate
                  
                    if (wbaHole.WBAHoleConfig == 2)
                    {
                        shapeHelper = new SymbolGeometryHelper();
                        // The bottom plate is centered on x and y with its underside at -Height1.
                        // The 270 degree turn about Z lays its Length1 along the y axis.
                        shapeHelper.ActivePosition = new Position(-wbaHole.Length1 / 2, -wbaHole.Width2 / 2, -wbaHole.Height1);
                        trans = new Matrix4X4();
                        trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));
                        Projection3d bottomPrj = shapeHelper.CreateBox(null, wbaHole.Length1, wbaHole.Width2, wbaHole.Thickness2, 9);
                        bottomPrj.Transform(trans);
                        bottomPrj.Transform(matrix);
                        outputs.Add(outputName + "BOTTOM", bottomPrj);
                        if (wbaHole.Thickness1 != 0.000001)
                        {
                            // When the bottom plate is no longer than the gap it fits between the
                            // sides, so the sides run down to -Height1. Otherwise they stand on
                            // the plate and lose Thickness2. For example, Height1 = 0.1,
                            // Thickness3 = 0.01 and Thickness4 = 0.02 give 0.07 here, or 0.06
                            // starting at -0.09 with Thickness2 = 0.01.
                            if (wbaHole.Length1 <= wbaHole.Gap1)
                            {
                                shapeHelper = new SymbolGeometryHelper();
                                // Side 1 starts Thickness1 further out than -Gap1/2, and side 2
                                // starts at +Gap1/2, leaving exactly Gap1 clear between their
                                // inner faces.
                                shapeHelper.ActivePosition = new Position(-(wbaHole.Gap1 / 2 + wbaHole.Thickness1), -wbaHole.Offset2, -wbaHole.Height1);
                                trans = new Matrix4X4();
                                trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));

                                Projection3d sidePrj1 = shapeHelper.CreateBox(null, wbaHole.Thickness1, wbaHole.Width1, wbaHole.Height1 - wbaHole.Thickness3 - wbaHole.Thickness4, 9);
                                sidePrj1.Transform(trans);
                                sidePrj1.Transform(matrix);
                                outputs.Add(outputName + "SIDE1", sidePrj1);

                                shapeHelper = new SymbolGeometryHelper();
                                shapeHelper.ActivePosition = new Position(wbaHole.Gap1 / 2, -wbaHole.Offset2, -wbaHole.Height1);
                                trans = new Matrix4X4();
                                trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));

                                Projection3d sidePrj2 = shapeHelper.CreateBox(null, wbaHole.Thickness1, wbaHole.Width1, wbaHole.Height1 - wbaHole.Thickness3 - wbaHole.Thickness4, 9);
                                sidePrj2.Transform(trans);
                                sidePrj2.Transform(matrix);
                                outputs.Add(outputName + "SIDE2", sidePrj2);
                            }
                            else
                            {
                                shapeHelper = new SymbolGeometryHelper();
                                shapeHelper.ActivePosition = new Position(-(wbaHole.Gap1 / 2 + wbaHole.Thickness1), -wbaHole.Offset2, -wbaHole.Height1 + wbaHole.Thickness2);
                                trans = new Matrix4X4();
                                trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));

                                Projection3d sidePrj1 = shapeHelper.CreateBox(null, wbaHole.Thickness1, wbaHole.Width1, wbaHole.Height1 - wbaHole.Thickness2 - wbaHole.Thickness3 - wbaHole.Thickness4, 9);
                                sidePrj1.Transform(trans);
                                sidePrj1.Transform(matrix);
                                outputs.Add(outputName + "SIDE1", sidePrj1);

                                shapeHelper = new SymbolGeometryHelper();
                                shapeHelper.ActivePosition = new Position(wbaHole.Gap1 / 2, -wbaHole.Offset2, -wbaHole.Height1 + wbaHole.Thickness2);
                                trans = new Matrix4X4();
                                trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));

                                Projection3d sidePrj2 = shapeHelper.CreateBox(null, wbaHole.Thickness1, wbaHole.Width1, wbaHole.Height1 - wbaHole.Thickness2 - wbaHole.Thickness3 - wbaHole.Thickness4, 9);
                                sidePrj2.Transform(trans);
                                sidePrj2.Transform(matrix);
                                outputs.Add(outputName + "SIDE2", sidePrj2);
                            }
                        }



                    }
                    if (wbaHole.Length2 > 0.000001)
                    {
                        Projection3d topPrj;
                        // A top longer than the gap plus both side thicknesses is split into two
                        // wings, except in config 1, where Length2 already went into the strap
                        // wings.
                        if (wbaHole.Length2 > wbaHole.Gap1 + 2 * wbaHole.Thickness1 && wbaHole.WBAHoleConfig != 1)
                        {
                            // Each wing gets half of what is left beyond the gap: Length2 = 0.2
                            // and Gap1 = 0.04 give wings of 0.08. Length2 is not read again after
                            // this.
                            wbaHole.Length2 = (wbaHole.Length2 - wbaHole.Gap1) / 2;
                            shapeHelper = new SymbolGeometryHelper();
                            shapeHelper.ActivePosition = new Position(wbaHole.Gap1 / 2, -wbaHole.Offset2, -wbaHole.Thickness3);
                            trans = new Matrix4X4();
                            // Both wings start at Gap1/2 from the center. The 90 degree turn here
                            // and the 270 degree turn for TOP2 send them off in opposite
                            // directions, keeping the gap open between them.
                            trans.Rotate(Math.PI / 2.0, new Vector(0, 0, 1));

                            topPrj = shapeHelper.CreateBox(null, wbaHole.Length2, wbaHole.Width3, wbaHole.Thickness3, 9);
                            topPrj.Transform(trans);
                            topPrj.Transform(matrix);
                            outputs.Add(outputName + "TOP", topPrj);

                            shapeHelper = new SymbolGeometryHelper();
                            shapeHelper.ActivePosition = new Position(wbaHole.Gap1 / 2, -wbaHole.Offset2, -wbaHole.Thickness3);
                            trans = new Matrix4X4();
                            trans.Rotate(3*Math.PI / 2.0, new Vector(0, 0, 1));
                             Projection3d topPrj2 = shapeHelper.CreateBox(null, wbaHole.Length2, wbaHole.Width2, wbaHole.Thickness2, 9);
                            topPrj2.Transform(trans);
                            topPrj2.Transform(matrix);
                            outputs.Add(outputName + "TOP2", topPrj2);

                        }
                        else if (wbaHole.Length2 <= wbaHole.Gap1 )
                        {
                            // A short top spans the opening plus both side thicknesses and is
                            // centered: Length2 = 0.04 and Thickness1 = 0.01 give a 0.06 plate
                            // from -0.03. It sits under the concrete layer at -Thickness3 -
                            // Thickness4. Lengths between Gap1 and Gap1 + 2*Thickness1, or above
                            // Gap1 in config 1, add no top plate.
                            shapeHelper = new SymbolGeometryHelper();
                            shapeHelper.ActivePosition = new Position(-(wbaHole.Length2 / 2 + wbaHole.Thickness1), -wbaHole.Offset2, -wbaHole.Thickness3 - wbaHole.Thickness4);
                            trans = new Matrix4X4();
                            trans.Rotate(3 * Math.PI / 2.0, new Vector(0, 0, 1));

                            topPrj = shapeHelper.CreateBox(null, wbaHole.Length2 + 2 * wbaHole.Thickness1, wbaHole.Width3, wbaHole.Thickness3, 9);
                            topPrj.Transform(trans);
                            topPrj.Transform(matrix);
                            outputs.Add(outputName + "TOP", topPrj);
                        }
                    }
                }
                // The Thickness4 test passes for every value except exactly 0.000001, so the cut
                // is built whenever Length3 and Width4 are positive.
                if (wbaHole.Length3 > 0 && wbaHole.Width4 > 0 && (wbaHole.Thickness4 > 0.000001  || wbaHole.Thickness4 < 0.000001))
                {
                    // SimpShapeType 2 gives a rectangular cut and 1 gives a round one; any other
                    // value adds no TOPCONCRETE.
                    if (wbaHole.SimpShapeType == 2)
                    {
                        shapeHelper = new SymbolGeometryHelper();
                        shapeHelper.ActivePosition = new Position(-wbaHole.Length3 / 2, -wbaHole.Offset3, -wbaHole.Thickness4);
                        trans = new Matrix4X4();
                        trans.Rotate(3 * Math.PI / 2, new Vector(0, 0, 1));
                        Projection3d topConcPrj = shapeHelper.CreateBox(null, wbaHole.Length3, wbaHole.Width4, wbaHole.Thickness4, 9);
                        topConcPrj.Transform(trans);
                        topConcPrj.Transform(matrix);
                        outputs.Add(outputName + "TOPCONCRETE", topConcPrj);
                    }
                     else if (wbaHole.SimpShapeType == 1)
                    {
                        shapeHelper = new SymbolGeometryHelper();
                        shapeHelper.ActivePosition = new Position(0, 0, -wbaHole.Thickness4);
                        shapeHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                        // Length3 serves as the diameter here. Width4 and Offset3 play no part in
                        // the round cut, which is aimed along Z by SetOrientation.
                        Projection3d topConcPrj = shapeHelper.CreateCylinder(null, wbaHole.Length3 / 2, wbaHole.Thickness4);
                        
                        topConcPrj.Transform(matrix);
                        outputs.Add(outputName + "TOPCONCRETE", topConcPrj);
                    }
                }
                // Any nonzero nut thickness adds the rod connection nut. Its two widths are both
                // Width5, so the footprint is square or round depending on ShapeType.
                if (wbaHole.Thickness5 != 0)
                {
                    // nut
                    NutInputs nut;
                    nut.ShapeType = wbaHole.ShapeType;
                    nut.ShapeWidth1 = wbaHole.Width5;
                    nut.ShapeWidth2 = wbaHole.Width5;
                    nut.ShapeLength = wbaHole.Thickness5;                    
                    Matrix4X4 nutMatrix = new Matrix4X4();
                    // Without plates the nut sits unturned at -Height1. With plates it is flipped
                    // half a turn about Y at the same depth, so it faces the other way.
                    if (wbaHole.Gap1 <= 0.000001)
                    {
                        nutMatrix.SetIdentity();
                        nutMatrix.Translate(new Vector(0, 0, -wbaHole.Height1));
                        AddNut(nut, nutMatrix, outputs, outputName + "EXTRARODCONN");
                        Projection3d nutPrj = (Projection3d)outputs[outputName + "EXTRARODCONN"];
                        nutPrj.Transform(matrix);
                    }
                    else
                    {
                        nutMatrix.SetIdentity();
                        nutMatrix.Translate(new Vector(0 , 0, -wbaHole.Height1));
                        nutMatrix.Rotate(Math.PI, new Vector(0, 1, 0));
                        AddNut(nut, nutMatrix, outputs, outputName + "EXTRARODCONN");
                        Projection3d nutPrj = (Projection3d)outputs[outputName + "EXTRARODCONN"];
                        nutPrj.Transform(matrix);
                    }
                }
                // Messages are joined in the order they were found, and the geometry above is
                // built even when there are errors.
                if (sError.Length != 0)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, sError.ToString());
                }

            }
            catch
            {
                // A message already set, whether by AddStrap, AddNut or earlier, is kept instead
                // of the generic fatal one. Shapes added before the failure stay in outputs.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Fatal, SmartPartLocalizer.GetString(41, "Error in AddWBAHole"));
                }

            }      
        }
        
	}

}
