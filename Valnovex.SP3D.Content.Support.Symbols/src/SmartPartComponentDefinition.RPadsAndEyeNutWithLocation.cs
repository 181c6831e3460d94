using System;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Content.Support;
using Valnovex.SP3D.Content.Support.Symbols;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle;
using System.Collections;
using System.Collections.Generic;
using Valnovex.SP3D.Structure.Middle.Services;
using System.Collections.ObjectModel;
using System.Text;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// This class defines the hangers R-Pad component symbol shapes.
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Pipe R-Pad Creation Methods

        /// <summary>
        /// Fill Pipe R-Pad design inputs into RPad input structure
        /// </summary>
        /// <param name="RPad" type="SmartPartComponentDefinition.PipeRPadInputs">Input structure to fill given input values</param>
        /// <param name="matrix" type="Matrix4X4">Rotate and translate matrix</param>
        /// <param name="outputs" type="OutputDictonary">output as R-pad geometry</param>
        /// <param name="output" type="string">output key string</param>
        /// <returns>N/A</returns>
        public void AddPipeRPad(PipeRPadInputs RPad, Matrix4X4 matrix, OutputDictionary outputs, string output)
        {
            // Check Thickness, Length, and Width. Skip adding the shape if they don't have valid values.
            try
            {
                if ((RPad.Thickness > 0) && (RPad.Length > 0) && (RPad.Width > 0))
                {
                    SP3DConnection plantOpenConnection = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel;
                    // Step angle of 15 degrees in radians. Dividing PI by it gives about 12 steps,
                    // so about 13 points run theta from 0 to 180 degrees along half of the pad
                    // outline.
                    double sumStep = 15 * (Math.PI / 180);
                    // The cast truncates, so a step that does not divide PI evenly drops the last
                    // partial step rather than overshooting 180 degrees.
                    int stepCount = (int)(Math.PI / sumStep);
                    int noOfPoints = stepCount + 1;

                    double[] dPsInX = new double[noOfPoints];
                    double[] dPsInY = new double[noOfPoints];
                    double[] dPsInZ = new double[noOfPoints];
                    double[] dPsOutY = new double[noOfPoints];
                    double[] dPsOutZ = new double[noOfPoints];

                    for (int ind = 0; ind < noOfPoints; ind++)
                    {
                        // Parametric equations for point on curve Cp
                        //  x = Ca Sin (theta)
                        //  y = ((D / 2) Cos (thetaP)) Sin Q
                        //  z = ((D / 2) Cos (thetaP)) Cos Q
                        double theta = ind * sumStep;
                        //P is where sweep curve intersects the pipe
                        double P = (RPad.Width / 2) * Math.Cos(theta);
                        // Turns the arc length P across the pipe into an angle around the pipe,
                        // measured on the outer pad radius. With PipeOD 0.2, Thickness 0.01 and
                        // Width 0.11, P at theta 0 is 0.055 and Q is 0.055 / 0.11 = 0.5 rad. The
                        // inner and outer points then share the same angle, so the two faces line
                        // up radially.
                        double Q = P / ((RPad.PipeOD / 2) + RPad.Thickness);

                        // X runs along the pipe axis and reaches Length / 2 at theta 90 degrees,
                        // which is where Q is zero. That point sits on the top of the pipe, at the
                        // middle of the pad's length.
                        dPsInX[ind] = (RPad.Length / 2) * Math.Sin(theta);
                        dPsInY[ind] = ((RPad.PipeOD / 2)) * Math.Sin(Q);
                        dPsOutY[ind] = (RPad.PipeOD / 2 + RPad.Thickness) * Math.Sin(Q);
                        dPsInZ[ind] = (RPad.PipeOD / 2) * Math.Cos(Q);
                        dPsOutZ[ind] = (RPad.PipeOD / 2 + RPad.Thickness) * Math.Cos(Q);
                    }
                    int totalPoints = noOfPoints * 4;
                    int totalPointsBW = noOfPoints * 2;

                    Collection<Position> outerCurvePoints = new Collection<Position>();
                    Collection<int> outerCurveKnots = new Collection<int>();

                    // The four rows below have to stay in this order: inner +X, outer +X, outer
                    // -X, inner -X. Together they wrap the pad from the pipe surface, over the top
                    // and back down. Reordering them folds the surface.
                    for (int index = 0; index < noOfPoints; index++)
                    {
                        outerCurvePoints.Add(new Position(dPsInX[index], dPsInY[index], dPsInZ[index]));
                    }
                    // Each entry tells the surface how many points its row holds. Every row must
                    // add exactly noOfPoints points, or the grid no longer matches the point list.
                    outerCurveKnots.Add(noOfPoints);


                    for (int index = 0; index < noOfPoints; index++)
                    {
                        outerCurvePoints.Add(new Position(dPsInX[index], dPsOutY[index], dPsOutZ[index]));
                    }
                    outerCurveKnots.Add(noOfPoints);

                    for (int index = 0; index < noOfPoints; index++)
                    {
                        // Mirrors the +X half about the YZ plane, so the pad is symmetric front to
                        // back.
                        outerCurvePoints.Add(new Position(-dPsInX[index], dPsOutY[index], dPsOutZ[index]));
                    }

                    outerCurveKnots.Add(noOfPoints);

                    for (int index = 0; index < noOfPoints; index++)
                    {
                        outerCurvePoints.Add(new Position(-dPsInX[index], dPsInY[index], dPsInZ[index]));
                    }                    

                    outerCurveKnots.Add(noOfPoints);

                    Collection<Position> outerCurveBWPoints = new Collection<Position>();
                    Collection<int> outerCurveBWKnots = new Collection<int>();

                    for (int index = 0; index < noOfPoints; index++)
                    {
                        outerCurveBWPoints.Add(new Position(dPsInX[index], dPsInY[index], dPsInZ[index]));
                    }
                    outerCurveBWKnots.Add(noOfPoints);

                    for (int index = 0; index < noOfPoints; index++)
                    {
                        outerCurveBWPoints.Add(new Position(-dPsInX[index], dPsInY[index], dPsInZ[index]));
                    }
                    outerCurveBWKnots.Add(noOfPoints);

                    // Four rows of noOfPoints points form the outer shell, built with order 4
                    // along the rows and order 2 across them.
                    BSplineSurface3d outerSurface3d = new BSplineSurface3d(plantOpenConnection, 4, outerCurveKnots, outerCurvePoints, 4, 2, 0, 0);
                    // The contact face has only two rows, inner +X and inner -X, so it lies on the
                    // pipe surface and covers the pad's footprint.
                    BSplineSurface3d outerSurfaceBW3d = new BSplineSurface3d(plantOpenConnection, 2, outerCurveBWKnots, outerCurveBWPoints, 4, 2, 0, 0);

                    //transform the R Pad
                    outerSurface3d.Transform(matrix);
                    // Both surfaces are built about the local origin and receive the same
                    // placement matrix, so they stay aligned with each other.
                    outerSurfaceBW3d.Transform(matrix);
                    outputs.Add(output + "Outside", outerSurface3d);
                    outputs.Add(output + "Inside", outerSurfaceBW3d);

                }
                else
                {
                    // A pad with zero or negative thickness, length or width gets a warning and
                    // adds no outputs. The caller's output names for this pad stay unfilled.
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(424, "Invalid R-Pad Dimensions"));
                }
            }
            catch
            {
                // A failure keeps any message already set, so the first reported problem is the
                // one the user sees.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(425, "Error in AddPipeRPad"));
                }
            }
        }

        #endregion

        #region Elbow R-Pad Creation Methods

        /// <summary>
        /// Add the inputs required for Elbow R-Pad with index and populate them in input list
        /// </summary>
        /// <param name="startIndex" type="int">starting index</param>
        /// <param name="endIndex" type="int">ending Index</param>
        /// <param name="additionalInputs" type="List<Input>">list of given input to populate</param>
        public void AddElbowRPadInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            #region origin pipe related Inputs
            // Inputs are numbered one after another from startIndex. LoadElbowRPadData reads them
            // back in the same order, so these two methods must change together.
            try
            {
                // Pipe outer diameter
                additionalInputs.Add(new InputDouble(startIndex, "PipeOD", "PipeOD", 0.0, false));
                // Elbow center line radius
                additionalInputs.Add(new InputDouble(++startIndex, "ElbowRadius", "ElbowRadius", 0.0, false));               
                // distance between the clipped location of the elbow and the elbow centerline
                additionalInputs.Add(new InputDouble(++startIndex, "FaceToCenter", "FaceToCenter", 0.0, false));
                // Angle for the elbow
                additionalInputs.Add(new InputDouble(++startIndex, "BendAngle", "BendAngle", 90, false));

                //R-Pad related inputs
                // R-Pad Thickness
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0.0, false));
                // R-Pad Length
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0.0, false));
                // R-Pad Width
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0.0, false));
            }
            catch
            {
                if (base.ToDoListMessage ==null)
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(421, "Error in adding Elbow R-Pad inputs"));
            }
            finally
            {
                // This runs even after a failure. endIndex is one past the last index used: seven
                // inputs starting at 10 give 17. The caller can chain further inputs from here.
                endIndex = ++startIndex;
            }
            #endregion
        }

        /// <summary>
        /// Declares multiple output definitions for Elbow R-pads and adds them to the additionalOutputs collection
        /// </summary>
        /// <param name="outputName">OutputName</param>
        /// <param name="additionalOutputs">Collection of OutputDefinitions</param>
        public void AddElbowRPadOutputs(string outputName, List<OutputDefinition> additionalOutputs)
        {
            // These three names must match the keys that AddElbowRPad adds to the outputs.
            try
            {
                // R-Pad Outside
                additionalOutputs.Add(new OutputDefinition(outputName + "Outside", outputName + "Outside"));

                // R-Pad Inside
                additionalOutputs.Add(new OutputDefinition(outputName + "Inside", outputName + "Inside"));
                // R-Pad Edge
                additionalOutputs.Add(new OutputDefinition(outputName + "Edge", outputName + "Edge"));
            }
            catch
            {
                if(base.ToDoListMessage == null)
                   base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(422, "Error in AddElbowRPadOutputs."));
            }
        }

        /// <summary>
        /// Load Elbow rpad input values
        /// </summary>
        /// <param name="startIndex">starting index</param>
        /// <returns>input structure filled with given input values</returns>
        public ElbowRPadInputs LoadElbowRPadData(int startIndex)
        {
            ElbowRPadInputs data = new ElbowRPadInputs();

            #region Elbow Rpads related inputs

            // Reads inputs in the order AddElbowRPadInputs declared them: PipeOD, ElbowRadius,
            // FaceToCenter, BendAngle, Thickness, Length, Width.
            try
            {
                // Pipe outer diameter
                data.PipeOD = (double)base.GetDoubleInputValue(startIndex);

                // A zero PipeOD would make later divisions by the pipe radius break down. The
                // method returns early, so every other field keeps its default of zero.
                if (data.PipeOD == 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(52, "PipeOD value should not be zero"));
                    return data;
                }                

                // Elbow center line radius
                data.ElbowRadius = (double)base.GetDoubleInputValue(++startIndex);
                // distance between the clipped location of the elbow and the elbow centerline
                data.FaceToCenter = (double)base.GetDoubleInputValue(++startIndex);
                // for bend angle
                data.BendAngle = (double)base.GetDoubleInputValue(++startIndex);
                
                //R-Pad related inputs
                // R-Pad Thickness
                data.Thickness = (double)base.GetDoubleInputValue(++startIndex);
                // R-Pad Length
                data.Length = (double)base.GetDoubleInputValue(++startIndex);
                // R-Pad Width
                data.Width = (double)base.GetDoubleInputValue(++startIndex);
            }
            catch
            {
                // On failure the partly filled data is still returned. Fields not read yet stay
                // zero, and the zero-size check in AddElbowRPad then rejects the pad.
                if(base.ToDoListMessage == null)
                   base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(423, "Error in LoadElbowRPadData"));
            }
            #endregion

            return data;
        }

        /// <summary>
        /// Fill Elbow R-Pad design inputs into RPad input structure
        /// </summary>
        /// <param name="RPad" type="SmartPartComponentDefinition.ElbowRPadInputs">Input structure to fill given input values</param>
        /// <param name="matrix" type="Matrix4X4">Rotate and translate matrix</param>
        /// <param name="outputs" type="OutputDictonary">output as R-pad geometry</param>
        /// <param name="output" type="string">output key string</param>
        /// <returns>N/A</returns>
        public void AddElbowRPad(ElbowRPadInputs RPad, Matrix4X4 matrix, OutputDictionary outputs, string output)
        {
            // Check Thickness, Length, and Width. Skip adding the shape if they don't have valid values.
            try
            {
                // Same guard as the straight-pipe pad. PipeOD is not checked here, because
                // LoadElbowRPadData already stops at a zero PipeOD.
                if ((RPad.Thickness > 0) && (RPad.Length > 0) && (RPad.Width > 0))
                {
                    SP3DConnection plantOpenConnection = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel;     
                    // Compute the step angle
                    double sumStep = 15 * (Math.PI / 180);

                    // Outer Sweeping Curve
                    Collection<Position> outerSweep = CreatePointsOnElbowCurve(sumStep, RPad.Width, RPad.Length, RPad.Thickness, RPad.PipeOD / 2, RPad.ElbowRadius, RPad.BendAngle, true);

                    // Inner Sweeping Curve
                    Collection<Position> innerSweep = CreatePointsOnElbowCurve(sumStep, RPad.Width, RPad.Length, RPad.Thickness, RPad.PipeOD / 2, RPad.ElbowRadius, RPad.BendAngle, false);

                    //Outer Sweeping Curve
                    BSplineCurve3d outerSweepCurve = new BSplineCurve3d(4, outerSweep,
                        new Vector(0, 0, 0), new Vector(0, 0, 0), false, false);

                    // Inner Sweeping Curve
                    BSplineCurve3d innerSweepCurve = new BSplineCurve3d(4, innerSweep,
                        new Vector(0, 0, 0), new Vector(0, 0, 0), false, false);

                    // Compute coordinates on the pipe for cylanderical loop closure 
                    double totalStepAngle = RPad.Width / 2 / (RPad.PipeOD / 2 + RPad.Thickness);

                    // The arc endpoints sit at -angle and +angle about the X axis on a circle of
                    // pipe radius, centred on the elbow radius. Start and end Y come out as -sin
                    // and +sin.
                    double YOutCoord = (RPad.PipeOD / 2) * Math.Cos(totalStepAngle);
                    // Start and end share the same X offset, because cos is the same at -angle and
                    // +angle.
                    double ZOutCoord = YOutCoord;

                    double YInCoord = -(RPad.PipeOD / 2) * Math.Sin(totalStepAngle);
                    double ZInCoord = -YInCoord;

                    // Create outer loop closure arc Al1 at the elbow 
                    Arc3d arcOuterLeft = new Arc3d(plantOpenConnection, new Position(RPad.ElbowRadius, 0, 0), new Vector(0, 0, 1),
                        new Position(RPad.ElbowRadius + YOutCoord, YInCoord, 0), new Position(RPad.ElbowRadius + ZOutCoord, ZInCoord, 0));
                    // Create revolution surface Ls1 using loop closure arc Al1
                    Revolution3d revOuterSurfaceLeft = new Revolution3d(arcOuterLeft, new Vector(0, -1, 0), new Position(0, 0, 0), Math.PI / 2, false);
                    // Create BsplineSurface Lb1 from surface Ls1
                    BSplineSurface3d outerSurfaceLeft = new BSplineSurface3d(plantOpenConnection, revOuterSurfaceLeft);
                    // Add outer sweeping curve as edge to surface Lb1
                    ComplexString3d outerCompStringLeft = new ComplexString3d(outerSweepCurve, 1e-07);
                    // The pad outline trims the torus patch to the pad footprint. Outline and
                    // patch must share the same local frame.
                    outerSurfaceLeft.AddBoundary(outerCompStringLeft);

                    //compute coordinates on the pipe for culindrical loop closure a #2
                    YOutCoord = (RPad.PipeOD / 2 + RPad.Thickness) * Math.Cos(totalStepAngle);
                    ZOutCoord = YOutCoord;
                    YInCoord = -(RPad.PipeOD / 2 + RPad.Thickness) * Math.Sin(totalStepAngle);
                    ZInCoord = -YInCoord;

                    // Create inner loop closure arc Ar1 at the elbow as top of the R-Pad
                    Arc3d arcInnerLeft = new Arc3d(plantOpenConnection, new Position(RPad.ElbowRadius, 0, 0), new Vector(0, 0, 1),
                        new Position(RPad.ElbowRadius + YOutCoord, YInCoord, 0), new Position(RPad.ElbowRadius + ZOutCoord, ZInCoord, 0));
                    // Create revolution surface Rs1 using loop closure arc Ar1
                    Revolution3d revInnerSurfaceLeft = new Revolution3d(arcInnerLeft, new Vector(0, -1, 0), new Position(0, 0, 0), Math.PI / 2, false);
                    // Create BsplineSurface Rb1 from surface Rs1
                    BSplineSurface3d innerSurfaceLeft = new BSplineSurface3d(plantOpenConnection, revInnerSurfaceLeft);
                    // Add inner sweeping curve as edge to surface Rb1
                    ComplexString3d innerCompStringLeft = new ComplexString3d(innerSweepCurve, 1e-07);
                    // The curve computed with isInnerCurve false uses the larger radius, so it
                    // trims the surface built on the larger radius.
                    innerSurfaceLeft.AddBoundary(innerCompStringLeft);

                    // Create edge line of the complete rpad
                    Ruled3d edgeLine = new Ruled3d(plantOpenConnection, outerSweepCurve, innerSweepCurve, false);

                    Matrix4X4 matrixLocation = new Matrix4X4();
                    matrixLocation.SetIdentity();
                    // Moves the elbow centre from the origin to the placement frame used by the
                    // caller. Math.Tan works in radians, so BendAngle is taken as radians here.
                    matrixLocation.Translate(new Vector(-RPad.ElbowRadius, 0, -RPad.ElbowRadius * Math.Tan(RPad.BendAngle / 2)));

                    //Transform the above surfaces and curves by the offset vector 
                    innerSurfaceLeft.Transform(matrixLocation);
                    // The local offset has to be applied before the caller's matrix. Reversing the
                    // two transforms places the pad wrongly.
                    outerSurfaceLeft.Transform(matrixLocation);
                    edgeLine.Transform(matrixLocation);

                    //Transform the Outer and Inner surfaces to the origin of the elbow
                    outerSurfaceLeft.Transform(matrix);
                    innerSurfaceLeft.Transform(matrix);
                    edgeLine.Transform(matrix);

                    // The output keys have to match those declared in AddElbowRPadOutputs.
                    outputs.Add(output + "Outside", innerSurfaceLeft);
                    outputs.Add(output + "Inside", outerSurfaceLeft);
                    outputs.Add(output + "Edge", edgeLine);
                }
                else
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning, SmartPartLocalizer.GetString(424, "Invalid R-Pad Dimensions"));
                }
            }
            catch
            {
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(426, "Error in AddElbowRPad"));
                }
            }
        }

        private Collection<Position> CreatePointsOnElbowCurve(double stepAngle, double width, double length, double thickness, double pipeRadius, double bendRadius, double bendAngle, bool isInnerCurve)
        {
            //compute the no. of steps based on step angle
            int stepCount = (int)((2 * Math.PI) / stepAngle);
            int noOfPoints = stepCount + 1;

            //coordinates of the plane on the pipe where the elbow is computed
            //Necessary for the rotation by theta
            double theta = (bendAngle / 2);
            Vector zAxis = new Vector(0, 0, 1);

            //R is the inner radius of the elbow. This is required for the translaton of the elbow curve to the origin of the elbow
            Vector vecTraslation;
            // isInnerCurve true puts the point on the pipe radius, and false puts it on pipe
            // radius plus thickness.
            if (isInnerCurve)
                vecTraslation = new Vector(pipeRadius, 0, 0);
            else
                vecTraslation = new Vector(pipeRadius + thickness, 0, 0);
            
            //R is the tangentline+rise of the elbow. This is required for the translation of the rotated point
            //on the pipe to the plane of the elbow
            Vector xAxis = new Vector(0, -1, 0);
            Vector vecTranslationToElbow = new Vector(bendRadius, 0, 0);

            // plantOpenConnection is necessary for the creation of curve
            SP3DConnection plantOpenConnection = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel;

            //No of points on the curve
            Collection<Position> pointsOnCurve = new Collection<Position>();

            for (int index = 0; index < noOfPoints; index++)
            {
                // vP and vL trace an ellipse whose semi-axes are half the width and half the
                // length. That ellipse is mapped onto the bend.
                double stepTheta = index * stepAngle;
                //P is the width on the pipe
                double vP = (width / 2) * Math.Cos(stepTheta);
                double vL = (length / 2) * Math.Sin(stepTheta);
                // Arc length along the bend divided by the outer bend radius gives the angle swept
                // along the elbow. Both the inner and the outer curve use this same radius, so
                // their points stay paired.
                double vA = vL / (bendRadius + pipeRadius + thickness);
                // Arc length across the pipe divided by the outer pad radius gives the angle
                // around the pipe, as in AddPipeRPad.
                double vQ = vP / (pipeRadius + thickness);

                //Matrix operations are carried out on the pipe to create the elbow
                //1.Transform the elbow curve from origin to pipe's outer or inner treads based on isInner value
                //2.Rotate the point on the treads to plane of the elbow
                //translate the point to the center of the elbow

                Matrix4X4 rotateMatrixYAxis = new Matrix4X4();
                rotateMatrixYAxis.SetIdentity();
                rotateMatrixYAxis.Translate(vecTranslationToElbow);
                // Half the bend angle, plus the offset along the bend, places the point about the
                // middle of the elbow.
                rotateMatrixYAxis.Rotate(theta + vA, xAxis, new Position(0, 0, 0));

                Matrix4X4 matrixFirstOpe = new Matrix4X4();
                matrixFirstOpe.SetIdentity();
                matrixFirstOpe.Translate(vecTraslation);
                // First the point is pushed out to the pipe or pad radius, then turned around the
                // pipe axis by vQ.
                matrixFirstOpe.Rotate(vQ, zAxis, new Position(0, 0, 0)); //Step1


                Matrix4X4 matrixSecondOpe = new Matrix4X4();
                matrixSecondOpe.SetIdentity();

                //Create the points on the pipe
                Point3d vecPoint = new Point3d(plantOpenConnection, 0, 0, 0);

                //do transformation on the point tranform the position from pipe to elbow
                vecPoint.Transform(matrixFirstOpe);
                // The pipe-local transform must come before the bend transform. Swapping them puts
                // the points on the wrong circle.
                vecPoint.Transform(rotateMatrixYAxis); //Step2 &3

                pointsOnCurve.Add(new Position(vecPoint.X, vecPoint.Y, vecPoint.Z));
            }

            return pointsOnCurve;
        }
        #endregion

        #region "Eye nut Creation Methods"
        /// <summary>
        /// Add the profile and shape(thread) of eyenut as output to the parent symbol with given location
        /// </summary>
        /// <param name="eyeNut">eyenut details</param>
        /// <param name="outputs">parent symbol outputs</param>
        /// <param name="outputName">profile output name as given in .pmc</param>
        /// <param name="objectColl">names of the added outputs</param>
        /// <param name="matrix">transformation matrix</param>
        public void AddEyeNutwithLocation(EyeNutInputs eyeNut, OutputDictionary outputs, string outputName, out ArrayList objectColl, Matrix4X4 matrix)
        {
            // index only supplies the numeric suffix for the swept surfaces. Five outputs come
            // before the loop, so the first surface key ends in 6.
            int index = 0;
            objectColl = new ArrayList();
            try
            {
                Matrix4X4 locationMatrix = new Matrix4X4();
                // The nut sits at OverLength1 along Z. It is also listed in objectColl, so it
                // later gets the placement matrix as well.
                locationMatrix.Origin = new Position(0, 0, eyeNut.OverLength1);
                AddNut(eyeNut.Nut, locationMatrix, outputs, outputName + "Nut1");
                //Add to the list of componet names
                index += 1;
                objectColl.Add(outputName + "Nut1");

                //Add top part of the eyenut
                Collection<ICurve > complexCurves = new Collection<ICurve>();
                // This circle, with diameter Thickness1, is the cross-section swept along the eye
                // path. Its centre lies on the path's start.
                Circle3d topCircle = new Circle3d(new Position(-(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2), 0, eyeNut.OverLength1),
                    new Vector(0, 0, 1), eyeNut.Thickness1 / 2);
                index += 1;
                outputs.Add(outputName + "TOP_CYL_1", topCircle);
                //Add to the list of componet names
                objectColl.Add(outputName + "TOP_CYL_1");

                // Straight leg running from the top at InnerWidth1 down to InnerLength1 below,
                // spreading to InnerWidth2.
                Line3d topline = new Line3d(new Position(-(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2), 0, eyeNut.OverLength1),
                    new Position(-(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2), 0, eyeNut.OverLength1 - eyeNut.InnerLength1));
                complexCurves.Add(topline);
                index += 1;
                outputs.Add(outputName + "TOP_CYL_2", topline);
                //Add to the list of componet names
                objectColl.Add(outputName + "TOP_CYL_2");

                //Add bottom part of the eyenut
                EllipticalArc3d bottomArc = new EllipticalArc3d(new Position(0,0,-(eyeNut.InnerLength1 - eyeNut.OverLength1)),
                    new Vector(0,-1,0),
                    new Vector(-(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2), 0, 0),
                    (eyeNut.InnerLength2 - eyeNut.InnerLength1 + eyeNut.Thickness1 / 2) / (eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2),
                    0,
                    -(Math.PI));
                complexCurves.Add(bottomArc);
                index += 1;
                outputs.Add(outputName + "BOT_CYL_1", bottomArc);
                //Add to the list of componet names
                objectColl.Add(outputName + "BOT_CYL_1");

                Line3d bottomline = new Line3d(new Position(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2, 0, eyeNut.OverLength1 - eyeNut.InnerLength1),
                    new Position(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2, 0, eyeNut.OverLength1));
                complexCurves.Add(bottomline);
                index += 1;
                outputs.Add(outputName + "BOT_CYL_2", bottomline);
                //Add to the list of componet names
                objectColl.Add(outputName + "BOT_CYL_2");

                //Loft the profile of the eyenut
                ComplexString3d complexPath = new ComplexString3d(complexCurves);

                //for origin I needed to add the missing curve to this complex curve
                Position startMissingPos = null;
                // The path ends at the top of the other leg. The sweep closes back to this point
                // along +Z.
                Position endMissingPos = new Position(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2, 0, eyeNut.OverLength1);
                Vector startMissingNormal = null;
                Vector endMissingNormal = new Vector(0, 0, 1);

                Collection<Surface3d> surfaces = new Collection<Surface3d>();
                // Sweeps the circle along the path. The sweep can return any number of surfaces,
                // and each one becomes its own output.
                surfaces = Surface3d.GetSweepSurfacesFromCurve(complexPath, topCircle, SurfaceSweepOptions.Mitered,
                                                                startMissingPos, startMissingNormal,
                                                                endMissingPos, endMissingNormal);

                foreach (Surface3d surface in surfaces)
                {
                    index += 1;
                    outputs.Add(outputName + "EyeNut" + index, surface);
                    objectColl.Add(outputName + "EyeNut" + index);
                }

                // Every named output, including the nut, gets the caller's matrix once and only
                // here. Applying the matrix earlier would transform some of them twice.
                foreach (string objectCollItem in objectColl)
                {
                    Geometry3d outputPipe = (Geometry3d)outputs[objectCollItem];
                    outputPipe.Transform(matrix);
                }
            }
            catch
            {
                // Outputs added before a failure stay in outputs and in objectColl, but may not
                // have been transformed.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(191, "Error in AddEyeNut"));
                }
            }
        }        
        #endregion
    }
}
