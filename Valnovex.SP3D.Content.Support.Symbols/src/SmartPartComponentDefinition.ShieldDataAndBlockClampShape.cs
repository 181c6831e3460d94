namespace Valnovex.SP3D.Content.Support.Symbols {
    using System;
    using System.Collections.Generic;
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.ReferenceData.Middle;
    using Valnovex.SP3D.Support.Middle;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {

        /// <summary>
        /// Fills a ShieldInputs from 23 consecutive inputs. PipeOD is read at startIndex itself and
        /// Offset1 at startIndex + 22. For example, startIndex 10 reads PipeOD at 10, Size at 11
        /// and Offset1 at 32. The slot order must match AddShieldInputs exactly, or values land in
        /// the wrong fields.
        /// </summary>
        public  SmartPartComponentDefinition.ShieldInputs LoadShieldData(int startIndex)
        {
            // Created before the try, so the caller gets an object back even after an early return
            // or an exception.
            ShieldInputs shield = new ShieldInputs();
            try
            {
                // PipeOD uses startIndex without incrementing; every later read pre-increments, so
                // each field takes the next slot.
                shield.PipeOD = GetDoubleInputValue(startIndex);
                // A zero PipeOD stops loading at once. Every later field keeps the value a new
                // ShieldInputs has, and this assignment replaces any message already set.
                if (shield.PipeOD == 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(376, "PipeOD value should not be zero"));
                    return shield;
                }
                // Size is the only string slot in the block; every other slot is read as a double.
                shield.Size = GetStringInputValue(++startIndex /* SIZE_INDEX */);
                shield.Thickness1 = GetDoubleInputValue(++startIndex /* THICKNESS1_INDEX */);
                shield.Length1 = GetDoubleInputValue(++startIndex /* LENGTH1_INDEX */);
                shield.Angle1 = GetDoubleInputValue(++startIndex /* ANGLE1_INDEX */);
                shield.Angle2 = GetDoubleInputValue(++startIndex /* ANGLE2_INDEX */);
                shield.Width1 = GetDoubleInputValue(++startIndex /* WIDTH1_INDEX */);
                shield.Width2 = GetDoubleInputValue(++startIndex /* WIDTH2_INDEX */);
                shield.Thickness2 = GetDoubleInputValue(++startIndex /* THICKNESS2_INDEX */);
                shield.Length2 = GetDoubleInputValue(++startIndex /* LENGTH2_INDEX */);
                shield.Angle3 = GetDoubleInputValue(++startIndex /* ANGLE3_INDEX */);
                shield.Angle4 = GetDoubleInputValue(++startIndex /* ANGLE4_INDEX */);
                shield.Width3 = GetDoubleInputValue(++startIndex /* WIDTH3_INDEX */);
                shield.Width4 = GetDoubleInputValue(++startIndex /* WIDTH4_INDEX */);
                shield.thickness3 = GetDoubleInputValue(++startIndex /* THICKNESS3_INDEX */);
                shield.Angle5 = GetDoubleInputValue(++startIndex /* ANGLE5_INDEX */);
                shield.Height1 = GetDoubleInputValue(++startIndex /* HEIGHT1_INDEX */);
                shield.Length3 = GetDoubleInputValue(++startIndex /* LENGTH3_INDEX */);
                // The quantity comes in as a double and the cast truncates toward zero, so 2.7
                // becomes 2 and -1.5 becomes -1.
                shield.Multi1Qty = (int)GetDoubleInputValue(++startIndex /* MULTI1QTY_INDEX */);
                shield.Multi1LocateBy = GetDoubleInputValue(++startIndex /* MULTI1LOCATEBY_INDEX */);
                shield.Multi1Location = GetDoubleInputValue(++startIndex /* MULTI1LOCATION_INDEX */);
                shield.Diameter1 = GetDoubleInputValue(++startIndex /* DIAMETER1_INDEX */);
                // Last slot of the block, at startIndex + 22; a new field must be appended here
                // and in AddShieldInputs at the same position.
                shield.Offset1 = GetDoubleInputValue(++startIndex /* OFFSET1_INDEX */);
            }
            catch
            {
                // A failed read leaves the fields after it unset, and the partly filled shield is
                // still returned. The existing-message check keeps an earlier, more specific
                // error.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(224, "Error in loadShieldData"));
                }
            }
            return shield;
        }

        /// <summary>
        /// Appends the 23 shield inputs to additionalInputs, with PipeOD at startIndex and each
        /// later input one index higher. endIndex is returned as the first free index after the
        /// block, so another block of inputs can start there. For example, startIndex 10 adds
        /// indices 10 to 32 and sets endIndex to 33.
        /// </summary>
        public void AddShieldInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Each input gets its index, then the same text twice, then a default value. Most
                // doubles default to 0, so LoadShieldData rejects a shield whose PipeOD is left at
                // its default.
                additionalInputs.Add(new InputDouble(startIndex, "PipeOD", "PipeOD", 0));
                // The string input defaults to "No Value" rather than an empty string.
                additionalInputs.Add(new InputString(++startIndex, "Size", "Size", "No Value"));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle1", "Angle1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle2", "Angle2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle3", "Angle3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle4", "Angle4", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness3", "Thickness3", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle5", "Angle5", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Length3", "Length3", 0));
                // Multi1Qty and Multi1LocateBy default to 1, unlike the other numeric inputs,
                // which default to 0.
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Qty", "Multi1Qty", 1));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1LocateBy", "Multi1LocateBy", 1));
                additionalInputs.Add(new InputDouble(++startIndex, "Multi1Location", "Multi1Location", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1", 0));
                additionalInputs.Add(new InputDouble(++startIndex, "Offset1", "Offset1", 0));
                
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(222, "Error in adding Shield inputs"));
                }
            }
            // The pre-increment moves one past the last index used. endIndex is assigned after the
            // catch as well, so the out parameter is always set even when an Add throws.
            endIndex = ++startIndex;
        }

        /// <summary>
        /// Declares 20 output names, using the same string for both arguments. It adds shield1PLT1
        /// and shield1PLT2, then a PLT1/PLT2 pair for each of shield1Num0 to shield1Num8.
        /// </summary>
        public  void AddShieldOutputs(List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("shield1PLT1", "shield1PLT1"));
                additionalOutputs.Add(new OutputDefinition("shield1PLT2", "shield1PLT2"));
                // The bound is inclusive (<= 8), so the loop runs nine times and adds 18 names.
                for (int outNum = 0; outNum <= 8; outNum++)
                {
                    additionalOutputs.Add(new OutputDefinition("shield1Num" + outNum + "PLT1", "shield1Num" + outNum +
                                                              "PLT1"));
                    additionalOutputs.Add(new OutputDefinition("shield1Num" + outNum + "PLT2", "shield1Num" + outNum +
                                                             "PLT2"));
                }
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(223, "Error in AddShieldOutputs."));
                }
            }
        }

        /// <summary>
        /// Adds up to four bodies to outputs, each keyed by outputName plus a suffix. The top and
        /// bottom full plates are boxes built only from positive dimensions. The MiddleTop and
        /// MiddleBot plates are shapes loaded by name through LoadPlateDataByQuery and always
        /// added. Each body is first rotated and moved in local space and then moved by the
        /// caller's matrix, so matrix places the whole clamp.
        /// </summary>
        public void AddBlockClampShape(BlockClampInputs blockClamp, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                SymbolGeometryHelper helper = new SymbolGeometryHelper();
                Matrix4X4 matRot = new Matrix4X4();
                Projection3d body;

                //Topplate (Full Plate)

                if (blockClamp.Width1 > 0 && blockClamp.Length1 > 0 && blockClamp.Thickness1 > 0)
                {
                    // Offsetting by half the width and half the length centres the box on the XY
                    // origin. The Z corner is Height1 - Thickness1; for example, Height1 80 and
                    // Thickness1 10 give a corner Z of 70. A width of 100 and length of 60 give an
                    // X, Y corner of (-50, -30).
                    helper.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(-blockClamp.Width1 / 2, -blockClamp.Length1 / 2, ((blockClamp.Height1) - (blockClamp.Thickness1)));
                    body = helper.CreateBox(null, blockClamp.Width1, blockClamp.Length1, blockClamp.Thickness1, 9);
                    // Turns the box three quarters about Z before the caller's matrix is applied;
                    // applying the two in the other order would rotate about a different point.
                    matRot.Rotate(3 * (System.Math.PI) / 2, new Vector(0, 0, 1));
                    body.Transform(matRot);
                    body.Transform(matrix);
                    outputs.Add(outputName + "TopPlate", body);
                }

                //Bottomplate (Full Plate)
                if (blockClamp.Width2 > 0 && blockClamp.Length2 > 0 && blockClamp.Thickness2 > 0)
                {
                    // A new helper and rotation matrix are used for the bottom plate, so nothing
                    // left over from the top plate's calls carries into it.
                    helper = new SymbolGeometryHelper();
                    // The bottom plate's corner sits at -Height2; for example, Height2 80 puts it
                    // at Z -80.
                    helper.ActivePosition = new Valnovex.SP3D.Common.Middle.Position(-blockClamp.Width2 / 2, -blockClamp.Length2 / 2, -blockClamp.Height2);
                    body = helper.CreateBox(null, blockClamp.Width2, blockClamp.Length2, blockClamp.Thickness2, 9);
                    matRot = new Matrix4X4();
                    matRot.Rotate(3 * (System.Math.PI) / 2, new Vector(0, 0, 1));
                    body.Transform(matRot);
                    body.Transform(matrix );
                    outputs.Add(outputName + "BotPlate", body);
                }


                #region Middle Plates

                #region LoadData From DB
                // Both middle plates are loaded by shape name whether or not the full plates were
                // drawn; their fields decide which placement branch below is taken.
                PlateInputs midPlateTop = LoadPlateDataByQuery(blockClamp.MidPlateTopShape);
                PlateInputs midPlateBot = LoadPlateDataByQuery(blockClamp.MidPlateBotShape);
                #endregion

                Matrix4X4 midMatrix;
                Projection3d middleObj;

                #region MidPlateTop

                // The first three branches apply only when the top full plate has all three
                // dimensions exactly zero. They then choose by the loaded plate's curvedEndY sign,
                // and then by curvedEndY and curvedEndRad both being zero. Anything else,
                // including curvedEndY 0 with a nonzero curvedEndRad, falls to the final else.
                if ((blockClamp.Width1 == 0) && (blockClamp.Length1 == 0) && (blockClamp.Thickness1 == 0)
                    && (midPlateTop.curvedEndY > 0))
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    // AddPlate stores the plate under outputName + "MiddleTop". It is then read
                    // back and cast to Projection3d so the transforms below can be applied to it;
                    // a body of any other type makes the cast throw, which is caught below.
                    AddPlate(midPlateTop, midMatrix,outputs,outputName+"MiddleTop");
                    middleObj =(Projection3d)outputs[outputName + "MiddleTop"];                  
                    midMatrix.SetIdentity();

                    // The plate is placed in order: rotate three quarters about X, shift, turn a
                    // quarter about Z, then apply the caller's matrix.
                    midMatrix.Rotate((3 * System.Math.PI) / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // For example, width1 40, thickness1 10, length1 50 and curvedEndY 15 give a
                    // shift of (-20, -5, 65).
                    midMatrix.Translate(new Vector(-midPlateTop.width1 / 2, -midPlateTop.thickness1 / 2, midPlateTop.length1 + midPlateTop.curvedEndY));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);
                    middleObj.Transform(matrix);

                }
                else if ((blockClamp.Width1 == 0) && (blockClamp.Length1 == 0) && (blockClamp.Thickness1 == 0)
                    && (midPlateTop.curvedEndY < 0))
                {

                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateTop, midMatrix, outputs, outputName + "MiddleTop");
                    middleObj = (Projection3d)outputs[outputName + "MiddleTop"];
                    midMatrix.SetIdentity();

                    midMatrix.Rotate((3 * System.Math.PI) / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // This branch runs the same steps as the positive case, so a negative
                    // curvedEndY lowers the shift; with length1 50 and curvedEndY -15, Z is 35.
                    midMatrix.Translate(new Vector(-midPlateTop.width1 / 2, -midPlateTop.thickness1 / 2, midPlateTop.length1 + midPlateTop.curvedEndY));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);

                    middleObj.Transform(matrix);
                }
                else if ((blockClamp.Width1 == 0) && (blockClamp.Length1 == 0) && (blockClamp.Thickness1 == 0)
                    && (midPlateTop.curvedEndY == 0 && midPlateTop.curvedEndRad == 0))
                {
                    // A square-ended plate with a nonzero trCornerY is shifted by its full width,
                    // and its Z uses the size of trCornerY whatever its sign.
                    if (midPlateTop.trCornerY != 0)
                    {
                        midMatrix = new Matrix4X4();
                        midMatrix.SetIdentity();
                        AddPlate(midPlateTop, midMatrix, outputs, outputName + "MiddleTop");
                        middleObj = (Projection3d)outputs[outputName + "MiddleTop"];
                        midMatrix.SetIdentity();

                        midMatrix.Rotate((3 * System.Math.PI) / 2, new Vector(1, 0, 0));
                        middleObj.Transform(midMatrix);
                        midMatrix = new Matrix4X4();
                        // For example, width1 40, thickness1 10, length1 50 and trCornerY -8 give
                        // (-40, -5, 58).
                        midMatrix.Translate(new Vector(-midPlateTop.width1, -midPlateTop.thickness1 / 2, midPlateTop.length1 + System.Math.Abs(midPlateTop.trCornerY)));
                        middleObj.Transform(midMatrix);
                        midMatrix = new Matrix4X4();
                        midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                        middleObj.Transform(midMatrix);
                        middleObj.Transform(matrix);
                    }
                    else
                    {
                        midMatrix = new Matrix4X4();
                        midMatrix.SetIdentity();
                        AddPlate(midPlateTop, midMatrix, outputs, outputName + "MiddleTop");
                        middleObj = (Projection3d)outputs[outputName + "MiddleTop"];
                        midMatrix.SetIdentity();

                        midMatrix.Rotate((3 * System.Math.PI) / 2, new Vector(1, 0, 0));
                        middleObj.Transform(midMatrix);
                        midMatrix = new Matrix4X4();
                        // With no corner offset, the clamp's Diameter1 sets the gap; for example,
                        // Diameter1 60 and length1 50 give Z 80.
                        midMatrix.Translate(new Vector(-midPlateTop.width1 / 2, -midPlateTop.thickness1 / 2, midPlateTop.length1 + blockClamp.Diameter1 / 2));
                        middleObj.Transform(midMatrix);
                        midMatrix = new Matrix4X4();
                        midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                        middleObj.Transform(midMatrix);
                        middleObj.Transform(matrix);
                    }
                }
                else
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateTop, midMatrix, outputs, outputName + "MiddleTop");
                    middleObj = (Projection3d)outputs[outputName + "MiddleTop"];
                    midMatrix.SetIdentity();

                    midMatrix.Rotate((3 * System.Math.PI) / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // In this branch the shift comes from the top full plate's own dimensions,
                    // matching the position used for the TopPlate box.
                    midMatrix.Translate(new Vector(-blockClamp.Width1 / 2, -blockClamp.Length1 / 2, (blockClamp.Height1 - blockClamp.Thickness1)));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);
                    middleObj.Transform(matrix);
                }
                #endregion
                #region MidPlateBot

                if ((blockClamp.Width2 == 0) && (blockClamp.Length2 == 0) && (blockClamp.Thickness2 == 0)
                    && (midPlateBot.curvedEndY > 0))
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateBot, midMatrix, outputs, outputName + "MiddleBot");
                    middleObj = (Projection3d)outputs[outputName + "MiddleBot"];
                    midMatrix.SetIdentity();

                    // The bottom middle plate turns a quarter about X, the opposite sense to the
                    // top plate's three quarters, and its shifts point down.
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // For example, width1 40, thickness1 10, length1 50 and curvedEndY 15 give
                    // (-20, 5, -65).
                    midMatrix.Translate(new Vector(-midPlateBot.width1 / 2, midPlateBot.thickness1 / 2, -midPlateBot.length1 - midPlateBot.curvedEndY));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);

                    middleObj.Transform(matrix);
                }
                else if ((blockClamp.Width2 == 0) && (blockClamp.Length2 == 0) && (blockClamp.Thickness2 == 0)
                    && (midPlateBot.curvedEndY < 0))
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateBot, midMatrix, outputs, outputName + "MiddleBot");
                    middleObj = (Projection3d)outputs[outputName + "MiddleBot"];
                    midMatrix.SetIdentity();

                    midMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Translate(new Vector(-midPlateBot.width1 / 2, midPlateBot.thickness1 / 2, -midPlateBot.length1 - midPlateBot.curvedEndY));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);

                    middleObj.Transform(matrix);
                }
                else if ((blockClamp.Width2 == 0) && (blockClamp.Length2 == 0) && (blockClamp.Thickness2 == 0)
                    && (midPlateBot.curvedEndY == 0 && midPlateBot.curvedEndRad == 0))
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateBot, midMatrix, outputs, outputName + "MiddleBot");
                    middleObj = (Projection3d)outputs[outputName + "MiddleBot"];
                    midMatrix.SetIdentity();

                    midMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // Unlike the top plate, this square-ended case has no trCornerY check and
                    // always uses half of Diameter1; for example, length1 50 and Diameter1 60 give
                    // Z -80.
                    midMatrix.Translate(new Vector(-midPlateBot.width1 / 2, midPlateBot.thickness1 / 2, -midPlateBot.length1 - blockClamp.Diameter1 / 2));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);
                    middleObj.Transform(matrix);
                }
                else
                {
                    midMatrix = new Matrix4X4();
                    midMatrix.SetIdentity();
                    AddPlate(midPlateBot, midMatrix, outputs, outputName + "MiddleBot");
                    middleObj = (Projection3d)outputs[outputName + "MiddleBot"];
                    midMatrix.SetIdentity();

                    midMatrix.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    // Uses the bottom full plate's dimensions; for example, Width2 100, Length2
                    // 60, Thickness2 10 and Height2 80 give (-50, 30, -70).
                    midMatrix.Translate(new Vector(-blockClamp.Width2 / 2, blockClamp.Length2 / 2, (blockClamp.Thickness2-blockClamp.Height2)));
                    middleObj.Transform(midMatrix);
                    midMatrix = new Matrix4X4();
                    midMatrix.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                    middleObj.Transform(midMatrix);
                    middleObj.Transform(matrix);
                }
                #endregion
                #endregion

            }
            catch
            {
                // Bodies added before the failure stay in outputs; the message is set only if no
                // earlier error was recorded.
                if (this.ToDoListMessage == null)
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(154, "Error in AddBlockClampShape"));
                return;
            }
        }

    }

}
