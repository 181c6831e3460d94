/*
 * Defines a variable spring support symbol that computes load and travel figures, writes them to
 * the occurrence and draws a stack of optional parts along the z axis. ConstructOutputs reads the
 * numeric inputs and loads shape data for each named part. It derives installed load, variability
 * and travels from the spring rate, stores them as occurrence properties, then places three ports
 * and each part whose shape name is given. The outputs it fills must match the names declared on
 * the aspect and in AdditionalOutputs. Weight and centre of gravity are copied from catalog
 * properties.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Content.Support.Symbols;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    [SymbolVersion("1.0.0.0")]
    [CacheOption(CacheOptionType.NonCached)]
    public class VariableTypeB : SmartPartComponentDefinition, ICustomWeightCG
    {
        [InputCatalogPart(1)]
        public InputCatalogPart m_PartInput = null;

        /// <summary>
        /// Dimension and load inputs run from 2 to 18 and shape names from 19 to 26, all numbered
        /// after the catalog part at 1.
        /// </summary>
        [InputDouble(2, "RodDiameter", "RodDiameter", 0.0)]
        public InputDouble m_dRodDiameter = null;

        [InputDouble(3, "Height1", "Height1", 0.0)]
        public InputDouble m_dHeight1 = null;

        [InputDouble(4, "Offset1", "Offset1", 0.0)]
        public InputDouble m_dOffset1 = null;

        [InputDouble(5, "Offset2", "Offset2", 0.0)]
        public InputDouble m_dOffset2 = null;

        [InputDouble(6, "Length1", "Length1", 0.0)]
        public InputDouble m_dLength1 = null;

        [InputDouble(7, "RodTakeOut", "RodTakeOut", 0.0)]
        public InputDouble m_dRodTakeOut = null;

        [InputDouble(8, "OperatingLoad", "OperatingLoad", 0.0)]
        public InputDouble m_dOperatingLoad = null;

        [InputDouble(9, "Movement", "Movement", 0.0)]
        public InputDouble m_dMovement = null;

        /// <summary>
        /// ConstructOutputs casts this value to int. A value of 1 adds the spring force to the
        /// operating load and 2 subtracts it; any other value leaves the installed load at 0.
        /// </summary>
        [InputDouble(10, "MovementDirection", "MovementDirection", 1.0)]
        public InputDouble m_oMovementDirection = null;

        [InputDouble(11, "SpringRate", "SpringRate", 0.0)]
        public InputDouble m_dSpringRate = null;

        [InputDouble(12, "MaxVariability", "MaxVariability", 0.0)]
        public InputDouble m_dMaxVariability = null;

        [InputDouble(13, "MinWorkingLoad", "MinWorkingLoad", 0.0)]
        public InputDouble m_dMinWorkingLoad = null;

        [InputDouble(14, "MaxWorkingLoad", "MaxWorkingLoad", 0.0)]
        public InputDouble m_dMaxWorkingLoad = null;

        [InputDouble(15, "MinOvertravelLoad", "MinOvertravelLoad", 0.0)]
        public InputDouble m_dMinOvertravelLoad = null;

        [InputDouble(16, "MaxOvertravelLoad", "MaxOvertravelLoad", 0.0)]
        public InputDouble m_dMaxOvertravelLoad = null;

        [InputDouble(17, "MinLimitStopTravel", "MinLimitStopTravel", 0.0)]
        public InputDouble m_dMinLimitStopTravel = null;

        [InputDouble(18, "MaxLimitStopTravel", "MaxLimitStopTravel", 0.0)]
        public InputDouble m_dMaxLimitStopTravel = null;

        /// <summary>
        /// Each shape input defaults to "No Value". That text, or an empty string, means the part
        /// is not drawn.
        /// </summary>
        [InputString(19, "LugShape", "LugShape", "No Value")]
        public InputString m_oLugShape = null;

        [InputString(20, "Plate1Shape", "Plate1Shape", "No Value")]
        public InputString m_oPlate1Shape = null;

        [InputString(21, "Plate2Shape", "Plate2Shape", "No Value")]
        public InputString m_oPlate2Shape = null;

        [InputString(22, "CasingShape", "CasingShape", "No Value")]
        public InputString m_oCasingShape = null;

        [InputString(23, "ColumnShape", "ColumnShape", "No Value")]
        public InputString m_oColumnShape = null;

        [InputString(24, "ColumnEndShape", "ColumnEndShape", "No Value")]
        public InputString m_oColumnEndShape = null;

        [InputString(25, "TurnbuckleShape", "TurnbuckleShape", "No Value")]
        public InputString m_oTurnbuckleShape = null;

        [InputString(26, "Nut3Shape", "Nut3Shape", "No Value")]
        public InputString m_oNut3Shape = null;

        /// <summary>
        /// Hole, Surface1 and RodEnd1 are fixed outputs, while the part geometry outputs come from
        /// AdditionalOutputs.
        /// </summary>
        [SymbolOutput("Hole", "Hole")]
        [Aspect("Symbolic", "Simple Physical Aspect", AspectID.SimplePhysical)]
        [SymbolOutput("Surface1", "Surface1")]
        [SymbolOutput("RodEnd1", "RodEnd1")]
        public AspectDefinition m_Symbolic = null;

        /// <summary>
        /// Provides additional variable outputs
        /// </summary>
        /// <param name="aspectName">The name of the aspect for which to create outputs</param>
        /// <returns>Enumerator of additional outputs</returns>
        public override IEnumerable<OutputDefinition> AdditionalOutputs(String aspectName)
        {
            // These names must match the ones ConstructOutputs writes. Lug, Column, ColumnEnd and
            // Casing are written directly and the rest through the Nut, Plate and Turnbuckle
            // helpers. The 2 matches the two plates drawn as Plate1 and Plate2.
            List<OutputDefinition> outputs = new List<OutputDefinition>();

            outputs.Add(new OutputDefinition("Lug", "Lug"));

            AddNutOutputs(outputs);

            AddPlateOutputs(2, outputs);

            AddRod1Outputs("Column", outputs);

            outputs.Add(new OutputDefinition("ColumnEnd", "ColumnEnd"));

            AddTurnbuckleOutputs(outputs);

            outputs.Add(new OutputDefinition("Casing", "Casing"));

            return outputs;
        }

        protected override void ConstructOutputs()
        {
            try
            {
                Part partInput = null;
                partInput = m_PartInput.Value as Part;
                double rodDiameter = m_dRodDiameter.Value;
                double height1 = m_dHeight1.Value;
                double offset1 = m_dOffset1.Value;
                double offset2 = m_dOffset2.Value;
                double length1 = m_dLength1.Value;
                double rodTakeOut = m_dRodTakeOut.Value;
                double operatingLoad = m_dOperatingLoad.Value;
                double movement = m_dMovement.Value;
                double movementDirection = m_oMovementDirection.Value;
                double springRate = m_dSpringRate.Value;
                double maxVariability = m_dMaxVariability.Value;
                double minWorkingLoad = m_dMinWorkingLoad.Value;
                double maxWorkingLoad = m_dMaxWorkingLoad.Value;
                double minOvertravelLoad = m_dMinOvertravelLoad.Value;
                double maxOvertravelLoad = m_dMaxOvertravelLoad.Value;
                double minLimitStopTravel = m_dMinLimitStopTravel.Value;
                double maxLimitStopTravel = m_dMaxLimitStopTravel.Value;

                //error handling for giving default value of 0.25
                if (maxVariability <= 0) maxVariability = 0.25;

                String lugShape = m_oLugShape.Value;
                String plate1Shape = m_oPlate1Shape.Value;
                String plate2Shape = m_oPlate2Shape.Value;
                String casingShape = m_oCasingShape.Value;
                String columnShape = m_oColumnShape.Value;
                String columnEndShape = m_oColumnEndShape.Value;
                String turnbuckleShape = m_oTurnbuckleShape.Value;
                String nut3Shape = m_oNut3Shape.Value;

                // Every shape is looked up even when its name is "No Value". The checks for a
                // blank name happen only later, when parts are drawn.
                NutInputs nut3 = LoadNutDataByQuery(nut3Shape, 1);
                PlateInputs lug = LoadPlateDataByQuery(lugShape);
                PlateInputs plate1 = LoadPlateDataByQuery(plate1Shape);
                PlateInputs plate2 = LoadPlateDataByQuery(plate2Shape);
                Rod1Inputs column = LoadRodDataByQuery(columnShape);
                NutInputs columnEnd = LoadNutDataByQuery(columnEndShape, 1);
                TurnbuckleInputs turnbuckle = LoadTurnbuckleDataByQuery(turnbuckleShape);
                NutInputs casing = LoadNutDataByQuery(casingShape, 1);

                // The turnbuckle length is its opening plus two nut lengths, and the contact
                // length removes Offset2 from each end. For example, opening 0.10 and nut 0.02
                // give 0.14, and Offset2 0.01 then gives 0.12.
                double turnbuckleLength = (turnbuckle.Opening1 + (turnbuckle.Nut.ShapeLength * 2));
                double turnbuckleNutContactLength = turnbuckleLength - (2 * offset2);
                // The casing is stretched to fill the height between the two plates; for example,
                // Height1 0.30 with 0.02 plates gives 0.26.
                casing.ShapeLength = height1 - plate1.thickness1 - plate2.thickness1;

                // With a turnbuckle, the column is Length1 less the turnbuckle length plus one
                // Offset2. Without one, it is Length1 less the column end.
                if (turnbuckleShape != "" && turnbuckleShape != "No Value")
                    column.length = length1 - turnbuckleLength + offset2;
                else
                    column.length = length1 - columnEnd.ShapeLength;

                // All results start at 0, so an unmatched movement direction leaves installedLoad
                // at 0 for every check below.
                double installedLoad = 0.0;
                double variability = 0.0;
                double operatingTravel = 0.0;
                double installedTravel = 0.0;
                double installedRodTakeOut = 0.0;
                // This check runs before any division by the spring rate below. When it fails, no
                // property is written and no port or part is drawn.
                if (springRate <= 0)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                              SmartPartLocalizer.GetString(378,"The Spring Rate must be greater than zero."));
                    return;
                }

                // For example, operating load 1000, spring rate 50 and movement 4 give 1200 for
                // direction 1 and 800 for direction 2.
                switch ((int)movementDirection)
                {
                    case 1:
                        installedLoad = operatingLoad + springRate * movement;
                        break;
                    case 2:
                        installedLoad = operatingLoad - springRate * movement;
                        break;
                   
                }

                // Each warning replaces the one before, so only the last condition met remains on
                // the message. The below-minimum tests in both load checks require a non-negative
                // operating load, so a negative operating load gets no below-minimum warning.
                if (operatingLoad < minWorkingLoad && operatingLoad >= 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(379,"The Operating Load is below the minimum working range."));
                else if (operatingLoad > maxWorkingLoad)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(380,"The Operating Load is above the maximum working range."));

                if (installedLoad < minWorkingLoad && operatingLoad >= 0)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                       SmartPartLocalizer.GetString(381,"The Installed Load is below the minimum working range."));
                else if (installedLoad > maxWorkingLoad)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                       SmartPartLocalizer.GetString(382,"The Installed Load is above the maximum working range."));

                // Variability is the spring force over the operating load; for example, 4 × 50 /
                // 1000 = 0.2, which is under the 0.25 default. A load of zero or less yields 0
                // instead of dividing.
                if (operatingLoad > 0)
                    variability = (movement * springRate) / operatingLoad;
                else
                    variability = 0.0;

                if (variability > maxVariability)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(383,"Variability has exceeded the maximum allowable value."));

                // The installed load is clamped to the overtravel range, then converted to travel
                // measured from the minimum working load. For example, minimum working load 500,
                // overtravel range 400 to 1400 and rate 50 give 14 for a load of 1200. A load of
                // 300 is clamped to 400 and gives -2.
                if (installedLoad < minOvertravelLoad)
                    installedTravel = (minOvertravelLoad - minWorkingLoad) / springRate;
                else if (installedLoad > maxOvertravelLoad)
                    installedTravel = (maxOvertravelLoad - minWorkingLoad) / springRate;
                else
                    installedTravel = (installedLoad - minWorkingLoad) / springRate;

                // Each limit stop applies only when it exceeds the travel at the minimum
                // overtravel load, which is -2 in the example above. Travel is then raised to the
                // lower stop or capped at the upper one.
                if (minLimitStopTravel > (minOvertravelLoad - minWorkingLoad) / springRate)
                {
                    if (installedTravel < minLimitStopTravel)
                        installedTravel = minLimitStopTravel;
                }

                if (maxLimitStopTravel > (minOvertravelLoad - minWorkingLoad) / springRate)
                {
                    if (installedTravel > maxLimitStopTravel)
                        installedTravel = maxLimitStopTravel;
                }


                // Operating travel repeats the same clamping and limit-stop steps, using the
                // operating load instead of the installed load.
                if (operatingLoad < minOvertravelLoad)
                    operatingTravel = (minOvertravelLoad - minWorkingLoad) / springRate;
                else if (operatingLoad > maxOvertravelLoad)
                    operatingTravel = (maxOvertravelLoad - minWorkingLoad) / springRate;
                else
                    operatingTravel = (operatingLoad - minWorkingLoad) / springRate;

                if (minLimitStopTravel > (minOvertravelLoad - minWorkingLoad) / springRate)
                {
                    if (operatingTravel < minLimitStopTravel)
                        operatingTravel = minLimitStopTravel;
                }

                if (maxLimitStopTravel > (minOvertravelLoad - minWorkingLoad) / springRate)
                {
                    if (operatingTravel > maxLimitStopTravel)
                        operatingTravel = maxLimitStopTravel;
                }


                // The installed rod take-out sets how far RodEnd1, and every part placed from it,
                // sits below Hole.
                installedRodTakeOut = rodTakeOut + installedTravel;


                // A failure while writing these properties is swallowed, so ports and geometry are
                // still produced.
                try
                {
                    SupportComponent oSupportOccurrence = (SupportComponent)this.Occurrence;
                    oSupportOccurrence.SetPropertyValue(installedLoad, "IJUAhsInstalledLoad", "InstalledLoad");
                    oSupportOccurrence.SetPropertyValue(variability, "IJUAhsVariability", "Variability");
                    oSupportOccurrence.SetPropertyValue(operatingTravel, "IJUAhsOperatingTravel", "OperatingTravel");
                    oSupportOccurrence.SetPropertyValue(installedTravel, "IJUAhsInstalledTravel", "InstalledTravel");
                    oSupportOccurrence.SetPropertyValue(installedRodTakeOut, "IJUAhsInstalledRodTakeOut", "InstalledRodTakeOut");

                }
                catch { }


                // All three ports lie on the z axis, measured from Hole at Height1/2 + Offset1.
                // RodEnd1 is lower by the installed rod take-out, and Surface1 is lower again by
                // Offset2. For example, Height1 0.30, Offset1 0.05, take-out 0.10 and Offset2 0.01
                // give 0.20, 0.10 and 0.09.
                Port port3 = new Port(OccurrenceConnection, partInput, "RodEnd1", new Position(0, 0, height1 / 2 + offset1 - installedRodTakeOut),
                    new Vector(1, 0, 0), new Vector(0, 0, 1));
                m_Symbolic.Outputs["RodEnd1"] = port3;

                Port port4 = new Port(OccurrenceConnection, partInput, "Hole", new Position(0, 0, height1 / 2 + offset1),
                    new Vector(1, 0, 0), new Vector(0, 0, 1));
                m_Symbolic.Outputs["Hole"] = port4;

                Port port5 = new Port(OccurrenceConnection, partInput, "Surface1", new Position(0, 0, height1 / 2 + offset1 - installedRodTakeOut - offset2),
                    new Vector(1, 0, 0), new Vector(0, 0, 1));
                m_Symbolic.Outputs["Surface1"] = port5;


                // The lug is turned a quarter turn about x, then offset by half its width and
                // thickness. This centres it on the axis at height Height1/2.
                Matrix4X4 orientation = new Matrix4X4();
                if (lugShape != "" && lugShape != "No Value")
                {
                    orientation.Rotate(Math.PI / 2, new Vector(1, 0, 0));
                    orientation.Translate(new Vector(-lug.width1 / 2, lug.thickness1 / 2, height1 / 2));
                    AddPlate(lug, orientation, m_Symbolic.Outputs, "Lug");
                }

                if (nut3Shape != "" && nut3Shape != "No Value")
                {
                    // A new matrix is built for each part, so the lug's rotation and offset are
                    // not applied again.
                    orientation = new Matrix4X4();
                    // The nut's origin is one nut length below Surface1 height.
                    orientation.Translate(new Vector(0, 0, height1 / 2 + offset1 - installedRodTakeOut - offset2 - nut3.ShapeLength));
                    AddNut(nut3, orientation, m_Symbolic.Outputs, "Nut");
                }
                if (plate1Shape != "" && plate1Shape != "No Value")
                {
                    orientation = new Matrix4X4();
                    // Both plates are centred in x and y. Plate1 lies just under Height1/2 and
                    // Plate2 starts at -Height1/2, bracketing the casing length computed earlier.
                    orientation.Translate(new Vector(-plate1.width1 / 2, -plate1.length1 / 2, height1 / 2 - plate1.thickness1));
                    AddPlate(plate1, orientation, m_Symbolic.Outputs, "Plate1");
                }
                if (plate2Shape != "" && plate2Shape != "No Value")
                {
                    orientation = new Matrix4X4();
                    orientation.Translate(new Vector(-plate2.width1 / 2, -plate2.length1 / 2, -height1 / 2));
                    AddPlate(plate2, orientation, m_Symbolic.Outputs, "Plate2");
                }
                if (casingShape != "" && casingShape != "No Value")
                {
                    // A casing with ShapeType 3 is additionally turned π/6 about z. Both cases
                    // start on top of Plate2.
                    if (casing.ShapeType == 3)
                    {
                        orientation = new Matrix4X4();
                        orientation.Rotate(Math.PI / 6, new Vector(0, 0, 1));
                        orientation.Translate(new Vector(0, 0, -height1 / 2 + plate2.thickness1));
                        AddNut(casing, orientation, m_Symbolic.Outputs, "Casing");
                    }
                    else
                    {
                        orientation = new Matrix4X4();
                        orientation.Translate(new Vector(0, 0, -height1 / 2 + plate2.thickness1));
                        AddNut(casing, orientation, m_Symbolic.Outputs, "Casing");
                    }
                }
                if (columnEndShape != "" && columnEndShape != "No Value")
                {
                    orientation = new Matrix4X4();
                    // The column end starts at Surface1 height.
                    orientation.Translate(new Vector(0, 0, height1 / 2 + offset1 - installedRodTakeOut - offset2));
                    AddNut(columnEnd, orientation, m_Symbolic.Outputs, "ColumnEnd");
                }
                if (columnShape != "" && columnShape != "No Value")
                {
                    // With a turnbuckle, the column starts one contact length above RodEnd1, which
                    // is also where the turnbuckle is placed. Without one, it starts on top of the
                    // column end, at Surface1 plus the column end's length.
                    if (turnbuckleShape != "" && turnbuckleShape != "No Value")
                    {
                        orientation = new Matrix4X4();
                        orientation.Translate(new Vector(0, 0, height1 / 2 + offset1 - installedRodTakeOut + turnbuckleNutContactLength));
                        AddRod(column, orientation, m_Symbolic.Outputs, "Column");
                    }
                    else
                    {
                        orientation = new Matrix4X4();
                        orientation.Translate(new Vector(0, 0, height1 / 2 + offset1 - installedRodTakeOut - offset2 + columnEnd.ShapeLength));
                        AddRod(column, orientation, m_Symbolic.Outputs, "Column");
                    }
                }
                if (turnbuckleShape != "" && turnbuckleShape != "No Value")
                {
                    orientation = new Matrix4X4();
                    orientation.Translate(new Vector(0, 0, height1 / 2 + offset1 - installedRodTakeOut + turnbuckleNutContactLength));
                    // The turnbuckle also receives the contact length computed from its opening,
                    // nut length and Offset2.
                    AddTurnbuckle(turnbuckle, turnbuckleNutContactLength, orientation, m_Symbolic.Outputs, "Turnbuckle");
                }
            }
            catch
            {
                // An earlier warning is kept, so an exception raised after a warning leaves only
                // that warning on the message.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                    SmartPartLocalizer.GetString(4,
                    "Error in ConstructOutputs of VariableTypeB.cs."));
            }
        }

        #region ICustomWeightCG Members

        /// <summary>
        /// Works the same way as the GripClamp version: each property falls back to 0 on its own.
        /// Any other failure raises a warning only if no message exists.
        /// </summary>
        void ICustomWeightCG.EvaluateWeightCG(BusinessObject supportComponentBO)
        {
            try
            {
                Valnovex.SP3D.ReferenceData.Middle.Part oCatalogPart = (Valnovex.SP3D.ReferenceData.Middle.Part)supportComponentBO.GetRelationship("madeFrom", "part").TargetObjects[0];

                double mass;
                try
                {
                    mass = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryWeight")).PropValue.Value;
                }
                catch
                {
                    mass = 0;
                }
                double cogX;
                try
                {
                    cogX = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogX")).PropValue.Value;
                }
                catch
                {
                    cogX = 0;
                }
                double cogY;
                try
                {
                    cogY = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogY")).PropValue.Value;
                }
                catch
                {
                    cogY = 0;
                }

                double cogZ;
                try
                {
                    cogZ = (double)((PropertyValueDouble)oCatalogPart.GetPropertyValue("IJCatalogWtAndCG", "DryCogZ")).PropValue.Value;
                }
                catch
                {
                    cogZ = 0;
                }

                SupportComponent supportOccurrence = (SupportComponent)supportComponentBO;
                supportOccurrence.SetWeightAndCOG(mass, cogX, cogY, cogZ);
            }
            catch
            {
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageWarning,
                    SmartPartLocalizer.GetString(23,
                    "Error in Weight CG of VariableTypeB.cs."));
            }
        }

        #endregion
    }
}
