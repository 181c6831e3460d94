using System;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Content.Support.Symbols;
using Valnovex.SP3D.Common.Middle.Services;


namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Internal Functions

        #region AddGussetsWithChamferByRow

        /// <summary>
        /// Adds one chamfered plate per position in a row, each stored under outputName + index +
        /// row and then moved by matrix; any exception stops the loop, and plates already added
        /// stay in outputs.
        /// </summary>
        public void AddGussetsWithChamferByRow(double width, double qty, double locateBy, double location, double plateWidth, double plateHeight, double plateThickness, double chamferWidth, double chamferHeight, Matrix4X4 matrix, OutputDictionary outputs, string outputName, int row)
        {
            try
            {
                SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                // qty is truncated for the array size: 2.7 gives two slots, and the loop bound i
                // <= 1.7 still visits only 0 and 1. A qty of 0 adds nothing, while a negative qty
                // makes the array constructor throw, which the catch below turns into a message.
                double[] multiPositions = new double[(int)qty];

                for(int i = 0; i <= (qty-1); ++i)
                {
                    // MultiPosition is recomputed on every pass and only element i is kept; it
                    // must return at least qty entries or the index throws into the catch.
                    multiPositions[i] = MultiPosition(width, qty, locateBy, location, plateThickness)[i];
                }

                PlateInputs plate;
                plate = new PlateInputs();
                plate.width1 = plateWidth;
                plate.length1 = plateHeight;
                plate.thickness1 = plateThickness;
                // The top-right corner takes type 3, with chamferWidth and chamferHeight as its X
                // and Y sizes. The same PlateInputs is reused for every plate, so all plates in
                // the row share size and chamfer.
                plate.trCornerType = 3;
                plate.trCornerX = chamferWidth;
                plate.trCornerY = chamferHeight;

                // One matrix serves every plate; SetIdentity at the start of each pass stops
                // rotations and translations from piling up across iterations.
                Matrix4X4 mat = new Matrix4X4();
                for (int i = 0; i <= (qty-1); ++i)
                {
                    // Even rows place a plate at X = width/2 - pos + t/2, odd rows at X = -width/2
                    // + pos + t/2. With width 100, pos 20 and t 10, an even row gives 35 and an
                    // odd row -25, so positions are counted from opposite ends depending on the
                    // row.
                    if (row % 2 == 0)
                    {
                        mat.SetIdentity();
                        mat.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        mat.Rotate(3 * Math.PI / 2, new Vector(0, 0, 1));
                        mat.Translate(new Vector(-(-width / 2 + multiPositions[i] - plateThickness / 2), 0, 0));
                        // The key is built by string concatenation: outputName "G" with i 1 and
                        // row 2 becomes "G12". The plate is read back under that key and cast to
                        // Projection3d; if the entry is missing or of another type, the exception
                        // lands in the catch.
                        AddPlate(plate, mat, outputs, outputName + i + row);
                        Projection3d prj3dOut = (Projection3d)outputs[outputName + i + row];
                        // The caller's matrix is applied after the local placement, so it moves
                        // the whole row as one unit.
                        prj3dOut.Transform(matrix);
                    }
                    else
                    {
                        mat.SetIdentity();
                        mat.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                        mat.Rotate(3 * Math.PI / 2, new Vector(0, 0, 1));
                        mat.Translate(new Vector(-width / 2 + multiPositions[i] + plateThickness / 2, 0, 0));
                        AddPlate(plate, mat, outputs, outputName + i + row);
                        Projection3d prj3dOut = (Projection3d)outputs[outputName + i + row];
                        prj3dOut.Transform(matrix);
                    }
                }
            }
            catch
            {
                // The message is set only when none exists, so an earlier error is kept rather
                // than replaced.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(176, "Error in AddGussetsWithChamferByRow"));
            }
        }
        #endregion

        #region AddSlidePlate

        /// <summary>
        /// Adds the first slide plate unconditionally and plates 2 to 6 only when their sizes are
        /// given. Each plate is a box moved by matrix and stored under output + "SlidePlate" + its
        /// number.
        /// </summary>
        public void AddSlidePlate(SlidePlateInputs myShape, Matrix4X4 matrix, OutputDictionary outputcoll, string output)
        {
            try
            {
                SymbolGeometryHelper geomHelper = new SymbolGeometryHelper();
                // The box position is offset by half its size: Width1 200 with XPl1 30 gives X =
                // -70, and Height1 100 with YPl1 0 gives Y = -50. Z is taken from ZPl1 unchanged.
                geomHelper.ActivePosition = new Position(-(myShape.Width1 / 2 - myShape.XPl1), -(myShape.Height1 / 2 - myShape.YPl1), myShape.ZPl1);
                geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));

                // The first plate is created even when all of its dimensions are zero.
                Projection3d prjSlidePlate = geomHelper.CreateBox(null, myShape.Width1, myShape.Height1, myShape.Thickness1, 9);
                prjSlidePlate.Transform(matrix);
                // With output "S", the key becomes "SSlidePlate1".
                outputcoll.Add(output + "SlidePlate" + 1, prjSlidePlate);

                // Plate 2 is built when any one of its width, height or thickness is nonzero. A
                // plate with only a thickness set is therefore still passed to CreateBox with zero
                // width and height.
                if (myShape.Width2 != 0 || myShape.Height2 != 0 || myShape.Thickness2 != 0)
                {
                    // A fresh helper is created so the position and orientation set for the
                    // previous plate cannot carry over.
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(-(myShape.Width2 / 2 - myShape.XPl2), -(myShape.Height2 / 2 - myShape.YPl2), myShape.ZPl2);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d prjSlidePlate2 = geomHelper.CreateBox(null, myShape.Width2, myShape.Height2, myShape.Thickness2, 9);
                    prjSlidePlate2.Transform(matrix);
                    outputcoll.Add(output + "SlidePlate" + 2, prjSlidePlate2);
                }

                // Plates 3 to 6 follow the same pattern as plate 2, each with its own size and
                // offset fields and its own numbered key.
                if (myShape.Width3 != 0 || myShape.Height3 != 0 || myShape.Thickness3 != 0)
                {
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(-(myShape.Width3 / 2 - myShape.XPl3), -(myShape.Height3 / 2 - myShape.YPl3), myShape.ZPl3);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d prjSlidePlate3 = geomHelper.CreateBox(null, myShape.Width3, myShape.Height3, myShape.Thickness3, 9);
                    prjSlidePlate3.Transform(matrix);
                    outputcoll.Add(output + "SlidePlate" + 3, prjSlidePlate3);
                }

                if (myShape.Width4 != 0 || myShape.Height4 != 0 || myShape.Thickness4 != 0)
                {
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(-(myShape.Width4 / 2 - myShape.XPl4), -(myShape.Height4 / 2 - myShape.YPl4), myShape.ZPl4);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d prjSlidePlate4 = geomHelper.CreateBox(null, myShape.Width4, myShape.Height4, myShape.Thickness4, 9);
                    prjSlidePlate4.Transform(matrix);
                    outputcoll.Add(output + "SlidePlate" + 4, prjSlidePlate4);
                }

                if (myShape.Width5 != 0 || myShape.Height5 != 0 || myShape.Thickness5 != 0)
                {
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(-(myShape.Width5 / 2 - myShape.XPl5), -(myShape.Height5 / 2 - myShape.YPl5), myShape.ZPl5);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d prjSlidePlate5 = geomHelper.CreateBox(null, myShape.Width5, myShape.Height5, myShape.Thickness5, 9);
                    prjSlidePlate5.Transform(matrix);
                    outputcoll.Add(output + "SlidePlate" + 5, prjSlidePlate5);
                }

                if (myShape.Width6 != 0 || myShape.Height6 != 0 || myShape.Thickness6 != 0)
                {
                    geomHelper = new SymbolGeometryHelper();
                    geomHelper.ActivePosition = new Position(-(myShape.Width6 / 2 - myShape.XPl6), -(myShape.Height6 / 2 - myShape.YPl6), myShape.ZPl6);
                    geomHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                    Projection3d prjSlidePlate6 = geomHelper.CreateBox(null, myShape.Width6, myShape.Height6, myShape.Thickness6, 9);
                    prjSlidePlate6.Transform(matrix);
                    outputcoll.Add(output + "SlidePlate" + 6, prjSlidePlate6);
                }
            }
            catch
            {
                // Boxes added before the failure remain in outputcoll; only the first message is
                // recorded.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(180, "Error in AddSlidePlate"));
            }
        }
        #endregion

        #region LoadGuideDataByQuery

        public GuideInputs LoadGuideDataByQuery(string guideName)
        {
            GuideInputs inputs = new GuideInputs();

            // These fields are preset so that every return path, including the early ones, carries
            // "No Value" instead of null.
            inputs.VerPlSecSize = "No Value";
            inputs.VerPlSecStand = "No Value";
            inputs.VerPlSecType = "No Value";
            inputs.HorPlSecSize = "No Value";
            inputs.HorPlSecStand = "No Value";
            inputs.HorPlSecType = "No Value";

            try
            {
                // An empty name or "No Value" returns the defaults with no catalog access and no
                // message.
                if (guideName == "" || guideName == "No Value")
                {
                    return inputs;
                }

                // If the catalog lookup fails, or yields null, the first property read below
                // throws and control goes to the outer catch.
                Catalog oSPCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                BusinessObject guideFactory = oSPCatalog.GetNamedObject(guideName);

                // Width1 through Gap1 have no try block of their own, so a missing property aborts
                // the whole load through the outer catch, leaving every later field at its
                // default.
                inputs.Width1 = ((PropertyValueDouble) guideFactory.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
                inputs.Length1 = ((PropertyValueDouble) guideFactory.GetPropertyValue("IJUAhsLength1", "Length1")).PropValue.Value;
                if (inputs.Length1 == 0)
                {
                    // This assignment replaces any existing message, unlike the outer catch.
                    // Returning here leaves Thickness1 and every later field at their GuideInputs
                    // defaults.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(201, "Length1 value can not be zero"));
                    return inputs;
                }
                inputs.Thickness1 = (((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value);
                inputs.Width2 = (((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value);
                inputs.Length2 = (((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsLength2", "Length2")).PropValue.Value);
                inputs.Thickness2 = (((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value);
                inputs.Gap1 = (((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsGap1", "Gap1")).PropValue.Value);

                // VerPlSecStand is optional. VerPlSecSize and VerPlSecType below are not wrapped,
                // so a missing property aborts through the outer catch, while a null value maps to
                // "No Value".
                try
                {
                    inputs.VerPlSecStand = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsVerPlSecStand", "VerPlSecStand")).PropValue;
                }
                catch
                {
                    inputs.VerPlSecStand = "No Value";
                }
                if (inputs.VerPlSecStand == null) inputs.VerPlSecStand = "No Value";
                inputs.VerPlSecSize = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsVerPlSecSize", "VerPlSecSize")).PropValue;
                if (inputs.VerPlSecSize == null) inputs.VerPlSecSize = "No Value";
                inputs.VerPlSecType = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsVerPlSecType", "VerPlSecType")).PropValue;
                if (inputs.VerPlSecType == null) inputs.VerPlSecType = "No Value";
                
                // Angle1 and Angle2 are optional and fall back to 0 when the read throws.
                try
                {
                    inputs.Angle1 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsAngle1", "Angle1")).PropValue.Value;
                }
                catch
                {
                    inputs.Angle1 = 0;
                }
                try
                {
                    inputs.Angle2 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsAngle2", "Angle2")).PropValue.Value;
                }
                catch
                {
                    inputs.Angle2 = 0;
                }
                
                try
                {
                    // Connection1 and Connection2 must lie between 1 and 15. Unlike Connection3,
                    // Connection4 and the Mirrored values, -1 is not remapped here, so it fails
                    // the check. When the read throws, the value becomes 0 with no range check.
                    inputs.Connection1 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsConnection1", "Connection1")).PropValue;
                    if (inputs.Connection1 < 1 || inputs.Connection1 > 15)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                        // Returning from inside the try skips every field read after this one.
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Connection1 = 0;
                }
                try
                {
                    inputs.Connection2 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsConnection2", "Connection2")).PropValue;
                    if (inputs.Connection2 < 1 || inputs.Connection2 > 15)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Connection2 = 0;
                }
                
                try
                {
                    inputs.Mirrored1 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsMirrored1", "Mirrored1")).PropValue;
                    // -1 is treated as 1 before the range check: -1 becomes 1 and passes, while 3
                    // fails and returns with a message.
                    if (inputs.Mirrored1 == -1)
                        inputs.Mirrored1 = 1;
                    if (inputs.Mirrored1 < 1 || inputs.Mirrored1 > 2)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(175, "Mirrored code list value should be between 1 and 2"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Mirrored1 = 0;
                }
                try
                {
                    inputs.Mirrored2 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsMirrored2", "Mirrored2")).PropValue;
                    if (inputs.Mirrored2 == -1)
                        inputs.Mirrored2 = 1;
                    if (inputs.Mirrored2 < 1 || inputs.Mirrored2 > 2)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(175, "Mirrored code list value should be between 1 and 2"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Mirrored2 = 0;
                }
                
                try
                {
                    // SecConfig must be 1 or 2 and has no -1 remapping; a read failure leaves 0.
                    inputs.SecConfig = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsSecConfig", "SecConfig")).PropValue;
                    if (inputs.SecConfig < 1 || inputs.SecConfig > 2)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(167, "SecConfig code list value should be between 1 and 2"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.SecConfig = 0;
                }
                
                // Width3, Length3, Thickness3 and Offset1 are optional and default to 0.
                try
                {
                    inputs.Width3 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
                }
                catch
                {
                    inputs.Width3 = 0;
                }
                try
                {
                    inputs.Length3 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsLength3", "Length3")).PropValue.Value;
                }
                catch
                {
                    inputs.Length3 = 0;
                }
                try
                {
                    inputs.Thickness3 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
                }
                catch
                {
                    inputs.Thickness3 = 0;
                }
                try
                {
                    inputs.Offset1 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
                }
                catch
                {
                    inputs.Offset1 = 0;
                }

                // For the horizontal-plate strings, both a null value and a failed read give "No
                // Value".
                try
                {
                    inputs.HorPlSecStand = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsHorPlSecStand", "HorPlSecStand")).PropValue;
                    if (inputs.HorPlSecStand == null) inputs.HorPlSecStand = "No Value";
                }
                catch
                {
                    inputs.HorPlSecStand = "No Value";
                }
                
                try
                {
                    inputs.HorPlSecSize = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsHorPlSecSize", "HorPlSecSize")).PropValue;
                    if (inputs.HorPlSecSize == null) inputs.HorPlSecSize = "No Value";
                }
                catch
                {
                    inputs.HorPlSecSize = "No Value";
                }

                try
                {
                    inputs.HorPlSecType = ((PropertyValueString)guideFactory.GetPropertyValue("IJUAhsHorPlSecType", "HorPlSecType")).PropValue;
                    if (inputs.HorPlSecType == null) inputs.HorPlSecType = "No Value";
                }
                catch
                {
                    inputs.HorPlSecType = "No Value";
                }

                 try
                {
                    inputs.Angle3 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsAngle3", "Angle3")).PropValue.Value;
                }
                catch
                {
                    inputs.Angle3 = 0;
                }
                 try
                {
                    inputs.Angle4 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsAngle4", "Angle4")).PropValue.Value;
                }
                catch
                {
                    inputs.Angle4 = 0;
                }
                try
                {
                    // Connection3 and Connection4 map -1 to 1 and then apply the same 1 to 15
                    // range as Connection1.
                    inputs.Connection3 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsConnection3", "Connection3")).PropValue;
                    if (inputs.Connection3 == -1)
                        inputs.Connection3 = 1;
                    if (inputs.Connection3 < 1 || inputs.Connection3 > 15)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Connection3 = 0;
                }
                try
                {
                    inputs.Connection4 = ((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsConnection4", "Connection4")).PropValue;
                    if (inputs.Connection4 == -1)
                        inputs.Connection4 = 1;
                    if (inputs.Connection4 < 1 || inputs.Connection4 > 15)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(174, "Connection code list value should be between 1 and 15"));
                        return inputs;
                    }
                }
                catch
                {
                    inputs.Connection4 = 0;
                }
                
                try
                {
                    inputs.Offset2 = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsOffset2", "Offset2")).PropValue.Value;
                }
                catch
                {
                    inputs.Offset2 = 0;
                }
                // Unlike the other optional reads, a failure here returns at once with no message,
                // so SolidVerHorPl, CPXoffset, CPYoffset and GuideHeight keep their defaults.
                try
                {
                    inputs.SolidBaseVerPl = (int)((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsSolidBaseVerPl", "SolidBaseVerPl")).PropValue;
                    if (inputs.SolidBaseVerPl == -1)
                        inputs.SolidBaseVerPl = 1;
                    if (inputs.SolidBaseVerPl < 1 || inputs.SolidBaseVerPl > 2)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(160, "SolidBaseVerPl code list value should be between 1 and 2"));
                        return inputs;
                    }
                }
                catch
                {
                    return inputs;
                }
                try
                {
                    // A read failure here also returns at once with no message, skipping the
                    // offsets and GuideHeight.
                    inputs.SolidVerHorPl = (int)((PropertyValueCodelist)guideFactory.GetPropertyValue("IJUAhsSolidVerHorPl", "SolidVerHorPl")).PropValue;
                    if (inputs.SolidVerHorPl == -1)
                        inputs.SolidVerHorPl = 1;
                    if (inputs.SolidVerHorPl < 1 || inputs.SolidVerHorPl > 2)
                    {
                        ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(161, "SolidVerHorPl code list value should be between 1 and 2"));
                        return inputs;
                    }
                }
                catch
                {
                    return inputs;
                }
                // CPXoffset, CPYoffset and GuideHeight are optional and default to 0.
                try
                {
                    inputs.CPXoffset = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsCPXOffset", "CPXoffset")).PropValue.Value;
                }
                catch
                {
                    inputs.CPXoffset = 0;
                }
                try
                {
                    inputs.CPYoffset = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsCPYOffset", "CPYoffset")).PropValue.Value;
                }
                catch
                {
                    inputs.CPYoffset = 0;
                }
                try
                {
                    inputs.GuideHeight = ((PropertyValueDouble)guideFactory.GetPropertyValue("IJUAhsGuideHeight", "GuideHeight")).PropValue.Value;
                }
                catch
                {
                    inputs.GuideHeight = 0;
                }
            }
            catch
            {
                // A message is set only if none exists yet, so one already present on the
                // definition is kept.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(185, "Error in LoadGuideDataByQuery"));
                return inputs;
            }
            return inputs;
        }

        #endregion

        
        #endregion


    }
}
