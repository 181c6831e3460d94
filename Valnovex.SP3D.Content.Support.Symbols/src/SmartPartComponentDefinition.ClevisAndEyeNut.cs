using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text;
//Need to reference SupportMiddleInteropWrapper
using Valnovex.SP3D.Support.Middle;
//Need to reference support.middle (previously .net3.5)
//Need to reference common.middle
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
//Need to reference ReferenceDataServicesInteropWrapper
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {

        #region Obdazo_Route

        /// <summary>
        /// Holds the values LoadClevisData reads from consecutive input indices, in declaration
        /// order. AddClevis uses the fields suffixed 2 for the two round-end cylinders and those
        /// suffixed 3 for the two side blocks.
        /// </summary>
        public struct ClevisInputs
        {
            public double Opening1;
            //2
            public double Diameter2;
            public double Thickness2;
            public double Gap2;
            //3
            public double Width3;
            /// <summary>
            /// LoadClevisData rejects a value that is not above zero, although AddClevis also
            /// substitutes Thickness2 when this is zero.
            /// </summary>
            public double thickness3;
            public double Gap3;
            //Overlengths
            public double OverLength1;
            public double OverLength2;
            //Pin1
            public double Pin1Diameter;
            public double Pin1Length;
            //Nut1
            public NutInputs nut;
        }
        //Loads clevis data
        public ClevisInputs LoadClevisData(int startIndex)
        {
            // Starts all zero, so any field not reached before an early return or an exception
            // stays 0.0 in the returned struct.
            ClevisInputs Clevis = new ClevisInputs();
            try
            {
                // Opening1 is read from startIndex itself and every later read pre-increments.
                // With startIndex = 10, Width3 is read from 14, Pin1Length from 20, and the nut
                // data starts at 21.
                Clevis.Opening1 = GetDoubleInputValue(startIndex);
                Clevis.Diameter2 = GetDoubleInputValue(++startIndex);
                Clevis.Thickness2 = GetDoubleInputValue(++startIndex);
                Clevis.Gap2 = GetDoubleInputValue(++startIndex);
                Clevis.Width3 = GetDoubleInputValue(++startIndex);
                // A non-positive Width3 sets an error and returns at once, so thickness3 and every
                // later field, the nut included, stay zero.
                if (Clevis.Width3 <= 0)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                        (92,
                              "Width3 value should not be less than or equal to zero"));
                    return Clevis;
                }
                Clevis.thickness3 = GetDoubleInputValue(++startIndex);
                // Same early return for thickness3. Here Gap3, the overlengths, the pin and the
                // nut are left at zero.
                if (Clevis.thickness3 <= 0)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                        (93,
                              "thickness3 value should not be less than or equal to zero"));
                    return Clevis;
                }
                Clevis.Gap3 = GetDoubleInputValue(++startIndex);
                Clevis.OverLength1 = GetDoubleInputValue(++startIndex);
                Clevis.OverLength2 = GetDoubleInputValue(++startIndex);
                Clevis.Pin1Diameter = GetDoubleInputValue(++startIndex);
                Clevis.Pin1Length = GetDoubleInputValue(++startIndex);
                Clevis.nut = LoadNutData(++startIndex);
            }
            catch
            {
                // Any exception while reading replaces the message with a generic load error. The
                // partly filled struct is still returned below.
                ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                    (76,
                          "Error in Loding Clevis Data"));
            }
            return Clevis;


        }
        /// <summary>
        /// Two values that LoadRodData reads from adjacent indices, diameter first.
        /// </summary>
        public struct RodInputs
        {
            public double RodDiameter;
            public double RodTakeOut;
        }
        //Load Rod Data
        public RodInputs LoadRodData(int startIndex)
        {
            RodInputs Rod = new RodInputs();
            // Unlike the other loaders there is no try/catch or validation here. Any exception
            // propagates to the caller, and a zero or negative diameter is returned as it is.
            Rod.RodDiameter = GetDoubleInputValue(startIndex);
            Rod.RodTakeOut = GetDoubleInputValue(++startIndex);
            return Rod;
        }
        /// <summary>
        /// Creates Clevis symbol
        /// </summary>
        /// <param name="Clevis">clevis inputs</param>
        /// <param name="matrix">transformation matrix</param>
        /// <param name="outputs">output dictionary</param>
        /// <param name="output">output name prefix</param>
        /// <remarks>Creates Clevis symbol</remarks>
        public void AddClevis(ClevisInputs Clevis, Matrix4X4 matrix, OutputDictionary outputs, string output)
        {
            // Builds up to five solids (pin, two round ends, two side blocks) plus the nut, each
            // transformed by matrix and added under output plus a suffix. Clevis is a struct
            // passed by value, so the Gap2, thickness3 and Gap3 adjustments below change only this
            // local copy.
            try
            {
                // Both flags start true and each is cleared once its geometry is added, so true
                // means that part was not drawn. The warning at the end fires only when neither
                // round ends nor side blocks were produced.
                bool isRoundEndpresent = true;
                bool isSideBlockPresent = true;
                if (Clevis.Pin1Diameter > 0 && Clevis.Pin1Length > 0)
                {
                    Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper SymHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    // Starting at y = -Pin1Length/2 and oriented along +Y places the pin
                    // symmetrically about the origin. With Pin1Length = 50 it runs from y = -25 to
                    // y = 25.
                    SymHelper.ActivePosition = new Position(0, -Clevis.Pin1Length / 2, 0);
                    SymHelper.SetOrientation(new Vector(0, 1, 0), new Vector(0, 0, 1));
                    Projection3d pin1 = SymHelper.CreateCylinder(null, Clevis.Pin1Diameter / 2, Clevis.Pin1Length);
                    pin1.Transform(matrix);
                    outputs.Add(output + "Bolt", pin1);
                }
                if (Clevis.Diameter2 > 0 && Clevis.Thickness2 > 0)
                {
                    // A negative Gap2 is clamped to zero with a warning rather than rejected. The
                    // clamped value also feeds the Gap3 default further down.
                    if (Clevis.Gap2 < 0)
                    {
                        ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeWarning, SmartPartLocalizer.GetString
                           (96,
                              "A negative GRIP(Gap2) was specified, a GRIP of zero was used instead AddClevis"));
                        Clevis.Gap2 = 0;
                    }
                    Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper SymHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    // The two round ends mirror each other. One starts at y = -Gap2/2 facing -Y
                    // and the other at +Gap2/2 facing +Y, so Gap2 separates their starting faces;
                    // Gap2 = 20 puts them at y = -10 and y = 10.
                    SymHelper.ActivePosition = new Position(0, -Clevis.Gap2 / 2, 0.0);
                    SymHelper.SetOrientation(new Vector(0, -1, 0), new Vector(0, 0, 1));
                    Valnovex.SP3D.Common.Middle.Projection3d roundendFront = SymHelper.CreateCylinder(null, Clevis.Diameter2 / 2, Clevis.Thickness2);
                    roundendFront.Transform(matrix);
                    outputs.Add(output + "RoundEnds1", roundendFront);

                    SymHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    SymHelper.ActivePosition = new Position(0, (Clevis.Gap2 / 2), 0.0);
                    SymHelper.SetOrientation(new Vector(0, 1, 0), new Vector(0, 0, 1));
                    Valnovex.SP3D.Common.Middle.Projection3d roundendBack = SymHelper.CreateCylinder(null, Clevis.Diameter2 / 2, Clevis.Thickness2);
                    roundendBack.Transform(matrix);
                    outputs.Add(output + "RoundEnds2", roundendBack);
                    isRoundEndpresent = false;
                }
                // Defaults apply only when Width3 is positive: a zero thickness3 borrows
                // Thickness2, and a non-positive Gap3 borrows Gap2. Gap2 was clamped only if round
                // ends were drawn, so the next check still catches a negative copy; Diameter2 = 0,
                // Gap2 = -5 and Gap3 = 0 give Gap3 = -5 and then 0.
                if (Clevis.Width3 > 0 && Clevis.thickness3 >= 0)
                {
                    if (Clevis.thickness3 == 0)
                        Clevis.thickness3 = Clevis.Thickness2;
                    if (Clevis.Gap3 <= 0)
                        Clevis.Gap3 = Clevis.Gap2;
                    if (Clevis.Gap3 < 0)
                        Clevis.Gap3 = 0;
                }
                // Whether the side blocks are drawn depends only on thickness3. Each block is
                // centred half a thickness beyond Gap3/2 on its side and is OverLength2 +
                // OverLength1 + Opening1 long from z = -OverLength2. With Gap3 = 20, thickness3 =
                // 10, OverLength2 = 10, OverLength1 = 5 and Opening1 = 40, the centres sit at y =
                // ±15 and each block is 55 long from z = -10.
                if (Clevis.thickness3 > 0)
                {
                    Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper SymHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    SymHelper.ActivePosition = new Position(0, -(Clevis.Gap3 / 2 + Clevis.thickness3 / 2), -Clevis.OverLength2);
                    SymHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    Valnovex.SP3D.Common.Middle.Projection3d sideBlock1 = SymHelper.CreateBox(null, Clevis.OverLength2 + Clevis.OverLength1 + Clevis.Opening1, Clevis.Width3, Clevis.thickness3);
                    sideBlock1.Transform(matrix);
                    outputs.Add(output + "SideBlocks1", sideBlock1);


                    SymHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                    SymHelper.ActivePosition = new Position(0, Clevis.Gap3 / 2 + Clevis.thickness3 / 2, -Clevis.OverLength2);
                    SymHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    Valnovex.SP3D.Common.Middle.Projection3d sideBlock2 = SymHelper.CreateBox(null, Clevis.OverLength2 + Clevis.OverLength1 + Clevis.Opening1, Clevis.Width3, Clevis.thickness3);
                    sideBlock2.Transform(matrix);
                    outputs.Add(output + "SideBlocks2", sideBlock2);
                    isSideBlockPresent = false;
                }

                Matrix4X4 nutM = new Matrix4X4();
                // The nut sits at the far end of the opening, on the part's local Z axis. Like
                // the other outputs, it is then placed with the caller's matrix.
                nutM.Origin = new Position(0, 0, Clevis.Opening1);
                nutM.MultiplyMatrix(matrix);
                // The nut's outputs are named from output + "Nut", so a prefix of "Clevis" yields
                // names beginning "ClevisNut". The nut is added whether or not any other part was
                // drawn.
                AddNut(Clevis.nut, nutM, outputs, output + "Nut");

                if (isRoundEndpresent && isSideBlockPresent)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeWarning, SmartPartLocalizer.GetString
                      (97,
                        " Clevis has neither Round Ends or Side Blocks AddCreateBoxClevis"));
                }
            }
            catch
            {
                // Keeps a message already set, such as the Gap2 warning, instead of replacing it
                // with the generic error.
                if (ToDoListMessage == null)
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                      (77,
                        "Error in AddClevis"));
            }
        }
        #endregion
        #region Obdazo_PipeSupport

        /// <summary>
        /// AddEyeNutInputs 
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <param name="additionalInputs"></param>
        /// 
        public void AddEyeNutInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Declares the six eye-nut values at startIndex through startIndex + 5, each
                // defaulting to 0.0, in the order LoadEyeNutData reads them. The nut inputs then
                // start at startIndex + 6, the same index LoadEyeNutData uses for its nut read.
                additionalInputs.Add(new InputDouble(startIndex, "InnerWidth1", "InnerWidth1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "InnerWidth2", "InnerWidth2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "InnerLength1", "InnerLength1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "InnerLength2", "InnerLength2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "OverLength1", "OverLength1", 0.0));
                startIndex += 1;
                // This provisional value is overwritten by AddNutInputs, whose endIndex becomes
                // this method's result on success.
                endIndex = startIndex;
                AddNutInputs(startIndex, out endIndex, additionalInputs);
            }
            catch
            {
                ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(195, "Error in adding EyeNut Inputs"));
                // Runs only in the catch, so the endIndex set by AddNutInputs is kept on success.
                endIndex = ++startIndex;
            }
        }
        /// <summary>
        ///AddEyeNutOutputs
        /// </summary>
        /// <param name="additionalOutputs"></param>
        /// 
        public void AddEyeNutOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                // The names equal what AddEyeNut produces for the nut prefix and its four curves
                // when its outputName is "EyeNut".
                additionalOutputs.Add(new OutputDefinition("EyeNutTOP_CYL_1", "EyeNutTOP_CYL_1"));
                additionalOutputs.Add(new OutputDefinition("EyeNutTOP_CYL_2", "EyeNutTOP_CYL_2"));
                additionalOutputs.Add(new OutputDefinition("EyeNutBOT_CYL_1", "EyeNutBOT_CYL_1"));
                additionalOutputs.Add(new OutputDefinition("EyeNutBOT_CYL_2", "EyeNutBOT_CYL_2"));
                additionalOutputs.Add(new OutputDefinition("EyeNutBOTTOM", "EyeNutBOTTOM"));
                additionalOutputs.Add(new OutputDefinition("EyeNutNut1", "EyeNutNut1"));
            }
            catch
            {
                // Leaves any earlier message in place.
                if (ToDoListMessage == null)
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(196, "Error in adding EyeNut outputs"));
            }
        }
        /// <summary>
        /// A struct for storing parameters related to eye nut.
        /// </summary>
        public struct EyeNutInputs
        {

            public double InnerWidth1;
            public double InnerWidth2;
            public double InnerLength1;
            public double InnerLength2;
            public double Thickness1;
            public double OverLength1;
            public NutInputs Nut;

        }
        /// <summary>
        /// LoadEyeNutData
        /// </summary>
        /// <param name="startIndex"></param>
        /// <returns></returns>
        /// 
        public EyeNutInputs LoadEyeNutData(int startIndex)
        {
            // Zero-initialised, so an early return leaves every field after the failed one at 0.0.
            EyeNutInputs eyeNut = new EyeNutInputs();
            try
            {

                eyeNut.InnerWidth1 = GetDoubleInputValue(startIndex);
                eyeNut.InnerWidth2 = GetDoubleInputValue(++startIndex);
                // Each value is checked as soon as it is read, so a failure stops reading there.
                // InnerWidth2 may be zero, but InnerLength2 and Thickness1 must be positive.
                // Together these keep InnerWidth2/2 + Thickness1/2 positive, which AddEyeNut
                // divides by.
                if (eyeNut.InnerWidth2 < 0)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                        (192,
                        "InnerWidth2 should not be less than zero"));
                    return eyeNut;
                }
                eyeNut.InnerLength1 = GetDoubleInputValue(++startIndex);
                eyeNut.InnerLength2 = GetDoubleInputValue(++startIndex);
                if (eyeNut.InnerLength2 <= 0)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                        (193,
                        "InnerLength2 should not be less than zero or zero"));
                    return eyeNut;
                }
                eyeNut.Thickness1 = GetDoubleInputValue(++startIndex);
                if (eyeNut.Thickness1 <= 0)
                {
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                        (35,
                        "Thickness1 value should not be less than zero"));
                    return eyeNut;
                }
                eyeNut.OverLength1 = GetDoubleInputValue(++startIndex);
                int endIndex;
                // The nut data starts one past OverLength1, matching the index AddEyeNutInputs
                // hands to AddNutInputs.
                eyeNut.Nut = LoadNutData(++startIndex, out endIndex);
                startIndex = endIndex;
            }
            catch
            {
                // Any exception overwrites earlier messages with a generic error and returns the
                // struct as filled so far.
                ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(194, "Error in loading EyeNut data"));
            }
            return eyeNut;
        }
        /// <summary>
        /// Add EyeNut Method
        /// </summary>
        public void AddEyeNut(EyeNutInputs eyeNut, OutputDictionary outputs, string outputName, out System.Collections.ArrayList objectColl)
        {
            // Created before the try so the caller always gets a list, possibly partial after a
            // failure. It holds each output name in the order it was added.
            objectColl = new System.Collections.ArrayList();
            try
            {
                // Counts added outputs so the swept surfaces get distinct numbered names. It
                // reaches 5 after the nut and four curves, so the first surface becomes EyeNut6.
                int outputCount = 0;

                // Unlike AddClevis there is no caller matrix. The nut, curves and surfaces are all
                // built in local coordinates, with the nut at z = OverLength1.
                Matrix4X4 nutM = new Matrix4X4();
                nutM.Origin = new Position(0, 0, eyeNut.OverLength1);
                AddNut(eyeNut.Nut, nutM, outputs, outputName + "Nut1");
                outputCount++;
                objectColl.Add(outputName + "Nut1");

                Collection<ICurve> curveColl = new Collection<ICurve>();

                // The sweep cross-section: radius Thickness1/2 with its normal along Z, centred at
                // the top of the left leg. It is output directly but is not part of the path. With
                // InnerWidth1 = 30 and Thickness1 = 10 it sits at x = -20 with radius 5.
                Circle3d circle1stTop = new Circle3d(new Position(-(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2), 0.0, eyeNut.OverLength1), new Vector(0, 0, 1), eyeNut.Thickness1 / 2);
                outputCount++;
                outputs.Add(outputName + "TOP_CYL_1", circle1stTop);
                objectColl.Add(outputName + "TOP_CYL_1");


                // Left leg of the path, from the circle centre down by InnerLength1 and across to
                // x = -(InnerWidth2/2 + Thickness1/2). It is both an output and the first curve of
                // the sweep path.
                Line3d line1stTop = new Line3d(new Position(-(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2), 0.0, eyeNut.OverLength1), new Position(-(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2), 0.0, eyeNut.OverLength1 - eyeNut.InnerLength1));
                curveColl.Add(line1stTop);
                outputCount++;
                outputs.Add(outputName + "TOP_CYL_2", line1stTop);
                objectColl.Add(outputName + "TOP_CYL_2");

                // Bottom arc centred at z = OverLength1 - InnerLength1, the left leg's lower end,
                // turning half a revolution from that end to its mirror point on +X. Major radius
                // is InnerWidth2/2 + Thickness1/2, and the minor radius InnerLength2 -
                // InnerLength1 + Thickness1/2 is passed as their ratio. InnerWidth2 = 20,
                // Thickness1 = 10, InnerLength1 = 40 and InnerLength2 = 55 give radii 15 and 20, a
                // ratio of about 1.33.
                EllipticalArc3d bottomPlate1 = new EllipticalArc3d(new Position(0, 0, -(eyeNut.InnerLength1 - eyeNut.OverLength1)), new Vector(0, -1, 0), new Vector(-(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2), 0, 0), (eyeNut.InnerLength2 - eyeNut.InnerLength1 + (eyeNut.Thickness1 / 2)) / (eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2), 0.0, -Math.PI);
                curveColl.Add(bottomPlate1);
                outputCount++;
                outputs.Add(outputName + "BOT_CYL_1", bottomPlate1);
                objectColl.Add(outputName + "BOT_CYL_1");

                // Right leg, mirroring the left one, runs from the arc's end back up to z =
                // OverLength1, closing the U-shaped path on the side opposite the circle.
                Line3d bottomPlate2 = new Line3d(new Position(eyeNut.InnerWidth2 / 2 + eyeNut.Thickness1 / 2, 0.0, eyeNut.OverLength1 - eyeNut.InnerLength1), new Position(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2, 0.0, eyeNut.OverLength1));
                curveColl.Add(bottomPlate2);

                outputCount++;
                outputs.Add(outputName + "BOT_CYL_2", bottomPlate2);
                objectColl.Add(outputName + "BOT_CYL_2");

                // Only the three path curves go into the complex string, in order left leg, arc,
                // right leg, so they join end to end.
                ComplexString3d complexPath = new ComplexString3d(curveColl);

                Position normal1Point = null;
                // The anchor equals the right leg's upper end, which is the last point of the
                // path. The profile X axis is +Z.
                Position profileAnchorPoint = new Position(eyeNut.InnerWidth1 / 2 + eyeNut.Thickness1 / 2, 0.0, eyeNut.OverLength1);
                Vector profileMidNormal = null;
                Vector profileXAxis = new Vector(0, 0, 1);
                Collection<Surface3d> collection = new Collection<Surface3d>();

                // Sweeps the circle along the path. The call can return several surfaces, and each
                // one becomes its own output.
                collection = Surface3d.GetSweepSurfacesFromCurve(complexPath, circle1stTop, SurfaceSweepOptions.SurfaceSweep_Natural,
                    normal1Point, profileMidNormal, profileAnchorPoint, profileXAxis);

                // Surface names use the literal "EyeNut" prefix rather than outputName and
                // continue the count, giving EyeNut6, EyeNut7 and so on.
                foreach (Surface3d surface in collection)
                {
                    outputCount++;
                    outputs.Add("EyeNut" + outputCount, surface);
                    objectColl.Add("EyeNut" + outputCount);
                }

            }
            catch
            {
                // Keeps any earlier message; otherwise records a generic error. The outputs added
                // before the failure remain in outputs and objectColl.
                if (ToDoListMessage == null)
                    ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString(191, "Error in AddEyeNut"));
            }
        }

        #endregion
        #region Obdazo_YokeClamp

        /// <summary>
        ///  AddYokeClampInputs 
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <param name="additionalInputs"></param>
        /// 

        public void AddYokeClampInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Thirty values at startIndex through startIndex + 29, each defaulting to 0.0.
                // With startIndex = 100, Multi2Location lands at 129 and the U-bolt inputs start
                // at 130.
                additionalInputs.Add(new InputDouble(startIndex, "Diameter1", "Diameter1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "PinOrLug", "PinOrLug", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Orientation", "Orientation", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "RodTakeOut", "RodTakeOut", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height3", "Height3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height4", "Height4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height5", "Height5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height6", "Height6", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length3", "Length3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length4", "Length4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length5", "Length5", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length6", "Length6", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length7", "Length7", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Diameter", "Pin1Diameter", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Gap1", "Gap1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height2", "Height2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Qty", "Multi1Qty", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1LocateBy", "Multi1LocateBy", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Location", "Multi1Location", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Qty", "Multi2Qty", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2LocateBy", "Multi2LocateBy", 0.0));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi2Location", "Multi2Location", 0.0));


                // The sub-groups chain through endIndex, but not uniformly. The U-bolt and strap
                // groups start one past the previous endIndex, while the nut group, called with an
                // extra argument of 4, starts exactly at the U-bolt's endIndex.
                AddUBoltInputs(++startIndex, out endIndex, additionalInputs);
                startIndex = endIndex;
                AddNutInputs(startIndex, 4, out endIndex, additionalInputs);
                startIndex = endIndex;
                AddStrapInputs(++startIndex, out endIndex, additionalInputs);
                startIndex = endIndex;
                // Height7 and TopBlockWidth are appended after the strap inputs, each one past the
                // previous index, so the indices of all earlier groups are unaffected by them.
                additionalInputs.Add(new InputDouble(++startIndex, "Height7", "Height7", 0.0, true));
                additionalInputs.Add(new InputDouble(++startIndex, "TopBlockWidth", "TopBlockWidth", 0.0, true));
            }
            catch
            {
                // Overwrites any existing message. endIndex is still assigned after the catch,
                // from the index reached before the exception.
                ToDoListMessage = new Valnovex.SP3D.Common.Middle.Services.ToDoListMessage(ToDoMessageTypes.ToDoMessageTypeError, SmartPartLocalizer.GetString
                    (197,
                    "Error in adding YokeClamp Inputs"));
            }
            // Returns the index of the last input added, TopBlockWidth, rather than the next free
            // index, as AddEyeNutInputs does.
            endIndex = startIndex;
        }
        #endregion
    }
}
