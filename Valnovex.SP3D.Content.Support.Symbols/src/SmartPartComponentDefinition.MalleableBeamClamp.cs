using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Content.Support.Symbols;
using Valnovex.SP3D.Common.Middle;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : Valnovex.SP3D.Support.Middle.HangerComponentSymbolDefinition
	{
        /// <summary>
        /// Adds the inputs that represent the underlying custom logic of a Malleable Beam Clamp component.
        /// </summary>
        /// <param name="startIndex">The index of the last input that has already been created. The inputs to be created will start with an index value greater than this parameter.
        /// This must be a valid index value.</param>
        /// <param name="endIndex">[out]The index of the last input that was added to the additional inputs list.
        /// If the component symbol contains no inputs in addition to the underlying common logic of the component, this parameter will have a value of 'startIndex'.
        /// If inputs were added, the output value will have a value greater than startIndex.</param>
        /// <param name="additionalInputs">The list that contains the types and additional input definitions for the component symbol.</param>
        public void AddMalleableBeamClampInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "MalleableConfig", "MalleableConfig", 1.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopWidth", "TopWidth", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Depth", "Depth", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Thickness", "Thickness", 0.0));
                additionalInputs.Add(new InputString(startIndex = startIndex + 1, "NutShape", "NutShape", ""));
                additionalInputs.Add(new InputString(startIndex = startIndex + 1, "EyeNutShape", "EyeNutShape", ""));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "RodTakeOut", "RodTakeOut", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Angle1", "Angle1", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "OverLength1", "OverLength1", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin1Diameter", "Pin1Diameter", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin1Length", "Pin1Length", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin2Diameter", "Pin2Diameter", 0.0));
                additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Pin2Length", "Pin2Length", 0.0));
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(286, "Error in AddMalleableBeamClampInputs"));
                }
            }
            endIndex = startIndex;
        }

        /// <summary>
        /// Adds the outputs that represent the underlying custom logic of a Malleable Beam Clamp component.
        /// </summary>
        /// <param name="additionalOutputs">The list that contains the types and additional output definitions for the component symbol.</param>
        public void AddMalleableBeamClampOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("MalleableBCClip", "MalleableBCClip"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCPin1", "MalleableBCPin1"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCPin2", "MalleableBCPin2"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCNut", "MalleableBCNut"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutTOP_CYL_1", "MalleableBCEyeNutTOP_CYL_1"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutTOP_CYL_2", "MalleableBCEyeNutTOP_CYL_2"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutBOT_CYL_1", "MalleableBCEyeNutBOT_CYL_1"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutBOT_CYL_2", "MalleableBCEyeNutBOT_CYL_2"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutBOTTOM", "MalleableBCEyeNutBOTTOM"));
                additionalOutputs.Add(new OutputDefinition("MalleableBCEyeNutNut1", "MalleableBCEyeNutNut1"));
            }
            catch 
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(287, "Error in AddMalleableBeamClampOutputs"));
                }
            }
        }

        /// <summary>
        /// A struct for storing inputs related to the malleable beam clamp.
        /// </summary>
        public struct MalleableBeamClampInputs
        {
            public int MalleableConfig;
            public double TopWidth;
            public double Depth;
            public double Thickness;
            public string NutShape;
            public string EyeNutShape;
            public double RodTakeOut;
            public double Angle;
            public double OverLength;
            public double Pin1Diameter;
            public double Pin1Length;
            public double Pin2Diameter;
            public double Pin2Length;
        }

        /// <summary>
        /// Gets the values of the Input objects and returns them to the caller as a MalleableBeamClampInputs struct.
        /// </summary>
        /// <param name="startIndex">The index of the last input that has already been retrieved. The input to be retrieved will start with an index value greater thanthis parameter.
        /// This must be a valid index value.</param>
        /// <param name="endIndex">The index of the last input that was retrieved from the list.
        /// If no inputs were retrieved, the output value will have a value of 'startIndex'.
        /// If inputs were retrieved, the output value will have a value greater than startIndex.</param>
        /// <returns>A struct containing the user-specified values of the Input objects for the component symbol.</returns>
        public MalleableBeamClampInputs LoadMaleableBCData(int startIndex, out int endIndex)
        {
            MalleableBeamClampInputs mysInputs = new MalleableBeamClampInputs();
            try
            {
                // Retrieve the values of the Input Objects and save them to a struct to be returned to the caller
                mysInputs.MalleableConfig = (int)GetDoubleInputValue(startIndex);
                mysInputs.TopWidth = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Depth = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Thickness = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.NutShape = GetStringInputValue(startIndex = startIndex + 1);
                mysInputs.EyeNutShape = GetStringInputValue(startIndex = startIndex + 1);
                mysInputs.RodTakeOut = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Angle = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.OverLength = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Pin1Diameter = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Pin1Length = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Pin2Diameter = GetDoubleInputValue(startIndex = startIndex + 1);
                mysInputs.Pin2Length = GetDoubleInputValue(startIndex = startIndex + 1);
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(288, "Error in LoadMaleableBCData"));
                }
            }
            endIndex = startIndex;
            return mysInputs;
        }


        /// <summary>
        /// Returns eye nut parameters as a struct containing the user-specified values retrieved from catalog.
        /// </summary>
        public EyeNutInputs LoadEyeNutDataByQuery(string refShapeName)
        {
            EyeNutInputs mysInputs = new EyeNutInputs();
            try
            {
                if ((refShapeName != "") && (refShapeName != "No Value"))
                {
                    // Get geometry shape from reference data and its pins translation
                    Valnovex.SP3D.Common.Middle.Services.Catalog cat = Valnovex.SP3D.Common.Middle.Services.MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    Valnovex.SP3D.Common.Middle.BusinessObject shapeObj = cat.GetNamedObject(refShapeName);
                    mysInputs.InnerWidth1 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsElongatedEye", "InnerWidth1")).PropValue.Value;
                    mysInputs.InnerWidth2 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsElongatedEye", "InnerWidth2")).PropValue.Value;
                    mysInputs.InnerLength1 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsElongatedEye", "InnerLength1")).PropValue.Value;
                    mysInputs.InnerLength2 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsElongatedEye", "InnerLength2")).PropValue.Value;
                    mysInputs.Thickness1 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
                    mysInputs.OverLength1 = (double)((PropertyValueDouble)shapeObj.GetPropertyValue("IJUAhsOverLength1", "OverLength1")).PropValue.Value;
                }
                // Get geometry shape from reference data and its pins translation
                mysInputs.Nut = LoadNutDataByQuery(refShapeName, 1); //1-midpoint
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(289, "Error in LoadEyeNutDataByQuery"));
                }
            }
            return mysInputs;
        }
        /// <summary>
        /// Adding Malleable Beam Clamp component based on the inputs provided.
        /// </summary>
        public void AddMalleablBeamClamp(MalleableBeamClampInputs malleableBeamClampInputs, double flangeThickness, double flangeWidth, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                //The local vars needed to do the calcs and the add geometry
                double arcDiameter;
                double angle1Rad;
                double distanceBeamCut;
                double angle;
                double eyeNutOffsetZ;
                NutInputs nutData = new NutInputs();
                EyeNutInputs EyeNutData = new EyeNutInputs();

                Valnovex.SP3D.Common.Middle.Line3d line;
                Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                Valnovex.SP3D.Common.Middle.Matrix4X4 placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();

                //Get Nut info from catalog
                if (malleableBeamClampInputs.NutShape != "")
                    nutData = LoadNutDataByQuery(malleableBeamClampInputs.NutShape, 1);    //1-midpoint

                if (malleableBeamClampInputs.EyeNutShape != "")
                    EyeNutData = LoadEyeNutDataByQuery(malleableBeamClampInputs.EyeNutShape);
                
                //angle1Rad global coord
                arcDiameter = System.Math.Sqrt(System.Math.Pow(flangeThickness, 2) + System.Math.Pow(malleableBeamClampInputs.TopWidth, 2));
                angle1Rad = (System.Math.PI / 2) - System.Math.Atan(malleableBeamClampInputs.TopWidth / flangeThickness);
                
                if (malleableBeamClampInputs.MalleableConfig == 3 && malleableBeamClampInputs.EyeNutShape != "")
                    distanceBeamCut = (-malleableBeamClampInputs.RodTakeOut) - ((malleableBeamClampInputs.Pin2Diameter) / 2) + EyeNutData.InnerLength2;
                else
                    distanceBeamCut = (-malleableBeamClampInputs.RodTakeOut) - ((malleableBeamClampInputs.Pin2Diameter) / 2);

                //------------------- top flange part ---------------------------------------------------------->
                Valnovex.SP3D.Common.Middle.Arc3d centerArc;
                Collection<ICurve> iComplexStringCurves = new Collection<ICurve>();
                
                //Top End Rounded Part
                geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                geom.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(0, 0, 0);
                geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0));
                //Rotate back
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(angle1Rad, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc = new Valnovex.SP3D.Common.Middle.Arc3d(geom.CreateArc(null, arcDiameter / 2, System.Math.PI));
                centerArc.Transform(placement);
                //Transform half circle from XY to YZ plane
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Translate(new Valnovex.SP3D.Common.Middle.Vector((-flangeWidth / 2) + ((arcDiameter / 2) * System.Math.Cos(angle1Rad)), (arcDiameter / 2) * System.Math.Sin(angle1Rad), malleableBeamClampInputs.Depth / 2));
                centerArc.Transform(placement);
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                centerArc.Transform(placement);
                //Mirror of above steps for the other side.
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(3 * System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc.Transform(placement);
                //Complex String Curve Element
                iComplexStringCurves.Add(centerArc);
                //Top End Straight Part
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, flangeWidth / 2 - malleableBeamClampInputs.TopWidth, flangeThickness),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, flangeWidth / 2 - malleableBeamClampInputs.TopWidth - malleableBeamClampInputs.Thickness * System.Math.Cos(angle1Rad), flangeThickness + malleableBeamClampInputs.Thickness * System.Math.Sin(angle1Rad)));
                //Goes back along Z dir.
                iComplexStringCurves.Add(line);


                //Inner Line Begins Now
                //Top Round Part


                geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                geom.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(0, 0, 0);
                geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0));
                //Rotate back
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.Rotate(angle1Rad, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc = new Valnovex.SP3D.Common.Middle.Arc3d(geom.CreateArc(null, (arcDiameter / 2) + malleableBeamClampInputs.Thickness, System.Math.PI));
                centerArc.Transform(placement);
                //Transform half circle from XY to YZ plane
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Translate(new Valnovex.SP3D.Common.Middle.Vector((-flangeWidth / 2) + ((arcDiameter / 2) * System.Math.Cos(angle1Rad)), (arcDiameter / 2) * System.Math.Sin(angle1Rad), malleableBeamClampInputs.Depth / 2));
                centerArc.Transform(placement);
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                centerArc.Transform(placement);
                //Mirror of above steps for the other side.
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(3 * System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc.Transform(placement);
                //Complex String Curve Element
                iComplexStringCurves.Add(centerArc);
                //Inner Top End Straight Part
                //Travels back along Y direction
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, flangeWidth / 2 + malleableBeamClampInputs.Thickness * System.Math.Cos(angle1Rad), -malleableBeamClampInputs.Thickness * System.Math.Sin(angle1Rad)),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, 0, distanceBeamCut - (malleableBeamClampInputs.Thickness / 2)));
                iComplexStringCurves.Add(line);


                //Travels along Y dir.
                //Bottom Cut Straight Part
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, 0, distanceBeamCut - (malleableBeamClampInputs.Thickness / 2)),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, -((flangeWidth / 2) + malleableBeamClampInputs.Thickness * System.Math.Cos(angle1Rad)), -malleableBeamClampInputs.Thickness * System.Math.Sin(angle1Rad)));
                //Goes Back along Z dir.
                iComplexStringCurves.Add(line);


                //Bottom Round Part
                geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                geom.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(0, 0, 0);
                geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0)); 
                //Rotate back
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.Rotate(-angle1Rad, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc = new Valnovex.SP3D.Common.Middle.Arc3d(geom.CreateArc(null, (arcDiameter / 2) + malleableBeamClampInputs.Thickness, -System.Math.PI));
                centerArc.Transform(placement);
                //Transform half circle from XY to YZ plane
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Translate(new Valnovex.SP3D.Common.Middle.Vector((flangeWidth / 2) - ((arcDiameter / 2) * System.Math.Cos(angle1Rad)), (arcDiameter / 2) * System.Math.Sin(angle1Rad), malleableBeamClampInputs.Depth / 2));
                centerArc.Transform(placement);
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                centerArc.Transform(placement);
                //Mirror of above steps for the other side.
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(3 * System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc.Transform(placement);
                //Complex String Curve Element
                iComplexStringCurves.Add(centerArc);
                //Bottom End Straight Part
                //It goes back along Y dir
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, -flangeWidth / 2 + malleableBeamClampInputs.TopWidth + malleableBeamClampInputs.Thickness * System.Math.Cos(angle1Rad), flangeThickness + malleableBeamClampInputs.Thickness * System.Math.Sin(angle1Rad)),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, -flangeWidth / 2 + malleableBeamClampInputs.TopWidth, flangeThickness));
                iComplexStringCurves.Add(line);


                //------------------- other flange part ----------------------------------------------------->
                //Top End Rounded Part
                geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                geom.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(0, 0, 0);
                geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0)); 
                //Rotate back
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.Rotate(-angle1Rad, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc = new Valnovex.SP3D.Common.Middle.Arc3d(geom.CreateArc(null, arcDiameter / 2, -System.Math.PI));
                centerArc.Transform(placement);
                //Transform half circle from XY to YZ plane
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Translate(new Valnovex.SP3D.Common.Middle.Vector((flangeWidth / 2) - ((arcDiameter / 2) * System.Math.Cos(angle1Rad)), (arcDiameter / 2) * System.Math.Sin(angle1Rad), malleableBeamClampInputs.Depth / 2));
                centerArc.Transform(placement);
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                centerArc.Transform(placement);
                //Mirror of above steps for the other side.
                placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                placement.SetIdentity();
                placement.Rotate(3 * System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                centerArc.Transform(placement);
                //Complex String Curve Element
                iComplexStringCurves.Add(centerArc);
                //Bottom Cut Straight Part                
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, -flangeWidth / 2, 0),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, 0, distanceBeamCut + (malleableBeamClampInputs.Thickness / 2)));
                iComplexStringCurves.Add(line);
                
                
                //Travels back along Y dir.
                //Bottom Cut Round Part
                
                line = new Valnovex.SP3D.Common.Middle.Line3d(new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, 0, distanceBeamCut + (malleableBeamClampInputs.Thickness / 2)),
                                                          new Valnovex.SP3D.Common.Middle.Position(-malleableBeamClampInputs.Depth / 2, flangeWidth / 2, 0));
                iComplexStringCurves.Add(line);


                //-------------------------------------------------------------->
                //Create the ComplexString from the curves prepared. Goes from G1 to G2 along X dir.
                Valnovex.SP3D.Common.Middle.ComplexString3d myComplexString = new Valnovex.SP3D.Common.Middle.ComplexString3d(iComplexStringCurves);
                Valnovex.SP3D.Common.Middle.Vector projectionVector = new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0);
                Valnovex.SP3D.Common.Middle.Projection3d myProjection = new Valnovex.SP3D.Common.Middle.Projection3d(myComplexString, projectionVector, malleableBeamClampInputs.Depth, true);
                myProjection.Transform(matrix);
                outputs.Add((outputName + "Clip"), myProjection);




                //pin1 - if pin1Diameter and Pin1Length are not zero
                if (malleableBeamClampInputs.Pin1Diameter != 0 && malleableBeamClampInputs.Pin1Length != 0)
                {
                    placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                    geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0));
                    //Rotate back
                    placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                    placement.Translate(placement.Transform(new Valnovex.SP3D.Common.Middle.Vector(0, -malleableBeamClampInputs.Pin1Diameter / 2, -malleableBeamClampInputs.Pin1Length / 2)));
                    Valnovex.SP3D.Common.Middle.Projection3d pin1 = geom.CreateCylinder(null, malleableBeamClampInputs.Pin1Diameter / 2, malleableBeamClampInputs.Pin1Length);
                    pin1.Transform(placement);
                    pin1.Transform(matrix);
                    outputs.Add((outputName + "Pin1"), pin1);
                }

                //pin2- if pin2Diameter and Pin2Length are not zero
                if (malleableBeamClampInputs.Pin2Diameter != 0 && malleableBeamClampInputs.Pin2Length != 0)
                {
                    placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                    geom = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    geom.SetOrientation(new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1), new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0));
                    //Rotate back
                    placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                    placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                    if (malleableBeamClampInputs.MalleableConfig == 3)
                    {
                        placement.Translate(placement.Transform(new Valnovex.SP3D.Common.Middle.Vector(0, -malleableBeamClampInputs.RodTakeOut - malleableBeamClampInputs.Pin2Diameter / 2 + EyeNutData.InnerLength2, -malleableBeamClampInputs.Pin2Length / 2)));
                        Valnovex.SP3D.Common.Middle.Projection3d pin2 = geom.CreateCylinder(null, malleableBeamClampInputs.Pin2Diameter / 2, malleableBeamClampInputs.Pin2Length);
                        pin2.Transform(placement);
                        pin2.Transform(matrix);
                        outputs.Add((outputName + "Pin2"), pin2);
                    }
                    else
                    {
                        placement.Translate(placement.Transform(new Valnovex.SP3D.Common.Middle.Vector(0, -malleableBeamClampInputs.RodTakeOut - malleableBeamClampInputs.Pin2Diameter / 2, -malleableBeamClampInputs.Pin2Length / 2)));
                        Valnovex.SP3D.Common.Middle.Projection3d pin2 = geom.CreateCylinder(null, malleableBeamClampInputs.Pin2Diameter / 2, malleableBeamClampInputs.Pin2Length);
                        pin2.Transform(placement);
                        pin2.Transform(matrix);
                        outputs.Add((outputName + "Pin2"), pin2);
                    }
                }


                //Nut- if MalleableConfig==2 and NutShape is not Empty
                if (malleableBeamClampInputs.MalleableConfig == 2 && (malleableBeamClampInputs.NutShape != ""))
                {
                    placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                    placement.Origin = new Valnovex.SP3D.Common.Middle.Position(0, 0, -malleableBeamClampInputs.RodTakeOut - nutData.ShapeLength);
                    placement.MultiplyMatrix(matrix);

                    AddNut(nutData, placement, outputs, outputName + "Nut");
                }

                //EyeNut
                angle = malleableBeamClampInputs.Angle;
                eyeNutOffsetZ = EyeNutData.InnerLength2 - EyeNutData.OverLength1 - malleableBeamClampInputs.Pin2Diameter / 2 + (malleableBeamClampInputs.RodTakeOut - EyeNutData.InnerLength2 + malleableBeamClampInputs.Pin2Diameter / 2) * System.Math.Cos(angle);
                if (malleableBeamClampInputs.MalleableConfig == 3 && malleableBeamClampInputs.EyeNutShape != "")
                {
                    placement = new Valnovex.SP3D.Common.Middle.Matrix4X4();
                    System.Collections.ArrayList collections;
                    AddEyeNut(EyeNutData, outputs, outputName + "EyeNut", out collections);

                    //Translate  - Along Z axis
                    placement.SetIdentity();
                    placement.Translate(new Valnovex.SP3D.Common.Middle.Vector((malleableBeamClampInputs.RodTakeOut - EyeNutData.InnerLength2 + malleableBeamClampInputs.Pin2Diameter / 2) * System.Math.Sin(angle), 0, eyeNutOffsetZ));
                    Valnovex.SP3D.Common.Middle.Geometry3d dynamicOutput;
                    foreach (string keyName in collections)
                    {
                        dynamicOutput = (Valnovex.SP3D.Common.Middle.Geometry3d)outputs[keyName];
                        dynamicOutput.Transform(placement);
                    }

                    //Rotate - Between top plate's top face and op of NutTOP_CYL_2
                    placement.SetIdentity();
                    placement.Rotate(System.Math.PI, new Valnovex.SP3D.Common.Middle.Vector(0, 1, 0), new Valnovex.SP3D.Common.Middle.Position(0, 0, 0));
                    foreach (string keyName in collections)
                    {
                        dynamicOutput = (Valnovex.SP3D.Common.Middle.Geometry3d)outputs[keyName];
                        dynamicOutput.Transform(placement);
                    }

                    //Rotate  - Beam Cross-Section Plane
                    placement.SetIdentity();
                    placement.Rotate(System.Math.PI / 2, new Valnovex.SP3D.Common.Middle.Vector(0, 0, 1));
                    foreach (string keyName in collections)
                    {
                        dynamicOutput = (Valnovex.SP3D.Common.Middle.Geometry3d)outputs[keyName];
                        dynamicOutput.Transform(placement);
                    }

                    //Rotate  - About X-axis
                    placement.SetIdentity();
                    placement.Rotate(angle, new Valnovex.SP3D.Common.Middle.Vector(1, 0, 0));
                    foreach (string keyName in collections)
                    {
                        dynamicOutput = (Valnovex.SP3D.Common.Middle.Geometry3d)outputs[keyName];
                        dynamicOutput.Transform(placement);
                        dynamicOutput.Transform(matrix);
                    }
                }
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(Valnovex.SP3D.Common.Middle.Services.ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(290, "Error in AddMalleablBeamClamp"));
                }
            }

        }
    }
}
