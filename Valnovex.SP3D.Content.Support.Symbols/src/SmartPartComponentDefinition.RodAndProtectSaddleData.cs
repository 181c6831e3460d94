namespace Valnovex.SP3D.Content.Support.Symbols
{
	using Valnovex.SP3D.Common.Middle;
	using Valnovex.SP3D.Common.Middle.Services;
	using Valnovex.SP3D.Support.Middle;
	using System;
	using System.Collections.Generic;
    using System.Collections.ObjectModel;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Adds up to six shapes: the rod body, one fitting at each end chosen by rodEnd1Type and
        /// rodEnd2Type, and one or two centre fittings chosen by rodCenterType. A type of 1 or
        /// less, or any value above 5 (above 4 for the centre), adds nothing for that slot. Both
        /// ends and the centre share the same diameter1, thickness1, length1 and offset1 sizes.
        /// Shapes added before a failure stay in the outputs.
        /// </summary>
        public void AddRod(SmartPartComponentDefinition.Rod1Inputs rod, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                SymbolGeometryHelper symbolGeometryHelper = new SymbolGeometryHelper();
                // Only a negative diameter1 is rejected here, and only when at least one fitting
                // type differs from 1; a diameter1 of zero passes this check.
                if (rod.diameter1 < 0 && (rod.rodEnd1Type != 1 || rod.rodEnd2Type != 1 || rod.rodCenterType != 1))
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(375, "Diameter1 should be greater than zero"));
                }
                else if (rod.rodDiameter == 0.0)
                {
                    // Only an exact zero rodDiameter is rejected; in either error branch nothing
                    // is added to outputs.
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(186, "RodDiameter should be greater than zero"));
                }
                else
                {
                    // The body runs from z = -overLength1 to z = length + overLength2. For
                    // example, length 500, overLength1 20 and overLength2 30 give a start at -20
                    // and a height of 550, so the body ends at 530. It is skipped only when the
                    // three lengths add up to exactly zero.
                    if (rod.length + rod.overLength1 + rod.overLength2 != 0.0)
                    {
                        symbolGeometryHelper = new SymbolGeometryHelper();
                        symbolGeometryHelper.ActivePosition = new Position(0, 0, -rod.overLength1);
                        symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                        Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.rodDiameter / 2, rod.length + rod.overLength1 + rod.overLength2);
                        projection3d.Transform(matrix);
                        outputs.Add(outputName + "ROD", projection3d);
                    }
                    // End 1 fittings sit at the rod's local origin (z = 0), not at the start of
                    // any overLength1 extension.
                    if (rod.rodEnd1Type > 1)
                    {
                        // Type 2 is a cross cylinder of radius diameter1/2 that is as long as the
                        // rod is thick. Its start at -rodDiameter/2 centres it on the axis.
                        if (rod.rodEnd1Type == 2)
                        {
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            symbolGeometryHelper.ActivePosition = new Position(0, 0, -rod.rodDiameter / 2);
                            symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(0, 1, 0));
                            Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                            Matrix4X4 matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            // The quarter-turns about Y and then Z are applied before the
                            // placement matrix, so they act in the rod's local frame and turn the
                            // cylinder crosswise. Swapping their order gives a different
                            // orientation, because rotations don't commute.
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            projection3d.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            projection3d.Transform(matrix4X);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType1", projection3d);
                        }
                        else if (rod.rodEnd1Type == 3)
                        {
                            // Type 3 is a flat plate whose profile is a half arc followed by three
                            // lines, extruded through thickness1.
                            Collection<ICurve> collection = new Collection<ICurve>();
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            symbolGeometryHelper.ActivePosition = new Position(0, 0, 0);
                            symbolGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            Matrix4X4 matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            // The arc is built at the origin and moved by five separate steps: a
                            // half-turn about Z, quarter-turns about Y and X, a shift to x =
                            // -thickness1/2, and a last quarter-turn about Z. That last turn
                            // carries the shifted arc from x = -thickness1/2 onto y =
                            // -thickness1/2, the plane the three lines use.
                            matrix4X.Rotate(System.Math.PI, new Vector(0, 0, 1));
                            Arc3d value = symbolGeometryHelper.CreateArc(null, rod.diameter1 / 2, System.Math.PI);
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(1, 0, 0));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Translate(new Vector(-rod.thickness1 / 2, 0, 0));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            value.Transform(matrix4X);
                            collection.Add(value);
                            // The lines trace a U in the plane y = -thickness1/2: up one side at x
                            // = +diameter1/2 to z = length1, across, and back down at x =
                            // -diameter1/2 to z = 0. For example, diameter1 40 and length1 60 give
                            // a 40-wide profile reaching z = 60.
                            Line3d value2 = new Line3d(new Position(rod.diameter1 / 2, -rod.thickness1 / 2, 0), new Position(rod.diameter1 / 2, -rod.thickness1 / 2, rod.length1));
                            collection.Add(value2);
                            value2 = new Line3d(new Position(rod.diameter1 / 2, -rod.thickness1 / 2, rod.length1), new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, rod.length1));
                            collection.Add(value2);
                            value2 = new Line3d(new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, rod.length1), new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, 0));
                            collection.Add(value2);
                            // The curves are chained in the order arc, side, top, side, so the arc
                            // must come first to join the open ends of the U.
                            ComplexString3d curve = new ComplexString3d(collection);
                            // The extrusion runs along +Y by thickness1 from y = -thickness1/2, so
                            // the plate is centred on the rod axis. With thickness1 10 it spans y
                            // = -5 to 5.
                            Vector vector = new Vector(0, rod.thickness1, 0);
                            Projection3d projection3d = new Projection3d(curve, vector, vector.Length, true);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType1", projection3d);
                        }
                        else if (rod.rodEnd1Type == 4)
                        {
                            // Type 4 is a collar cylinder from z = -thickness1 up to z = 0, just
                            // below the rod origin; with thickness1 15 it spans -15 to 0. It is
                            // omitted when thickness1 is zero.
                            if (rod.thickness1 != 0.0)
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(0, 0, -rod.thickness1);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.thickness1);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "EndType1", projection3d);
                            }
                        }
                        else if (rod.rodEnd1Type == 5 && rod.thickness1 != 0.0)
                        {
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            symbolGeometryHelper.ActivePosition = new Position(0, 0, -rod.thickness1);
                            symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                            Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.thickness1);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType1", projection3d);
                        }
                    }
                    // End 2 fittings sit at z = length, the far end of the nominal rod, again
                    // ignoring overLength2.
                    if (rod.rodEnd2Type > 1)
                    {
                        if (rod.rodEnd2Type == 2)
                        {
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            // The X offset of -length is given before the quarter-turn about Y.
                            // That turn carries it onto the rod axis, so the cross cylinder lands
                            // at the far end instead of at the origin as for end 1.
                            symbolGeometryHelper.ActivePosition = new Position(-rod.length, 0, -rod.rodDiameter / 2);
                            symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(0, 1, 0));
                            Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                            Matrix4X4 matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            projection3d.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            projection3d.Transform(matrix4X);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType2", projection3d);
                        }
                        else if (rod.rodEnd2Type == 3)
                        {
                            Collection<ICurve> collection = new Collection<ICurve>();
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            symbolGeometryHelper.ActivePosition = new Position(0, 0, 0);
                            symbolGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                            Matrix4X4 matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI, new Vector(0, 0, 1));
                            Arc3d value = symbolGeometryHelper.CreateArc(null, rod.diameter1 / 2, System.Math.PI);
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            // End 2 uses three quarter-turns about X instead of one, which flips
                            // the arc. The translation also lifts it by length, so the plate opens
                            // toward the rod from its far end.
                            matrix4X.Rotate(3 * System.Math.PI / 2, new Vector(1, 0, 0));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Translate(new Vector(-rod.thickness1 / 2, 0, rod.length));
                            value.Transform(matrix4X);
                            matrix4X = new Matrix4X4();
                            matrix4X.SetIdentity();
                            matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                            value.Transform(matrix4X);
                            collection.Add(value);
                            // The U here runs from z = length back down to z = length - length1.
                            // For example, length 500 and length1 60 give a plate spanning z = 440
                            // to 500.
                            Line3d value2 = new Line3d(new Position(rod.diameter1 / 2, -rod.thickness1 / 2, rod.length), new Position(rod.diameter1 / 2, -rod.thickness1 / 2, -rod.length1 + rod.length));
                            collection.Add(value2);
                            value2 = new Line3d(new Position(rod.diameter1 / 2, -rod.thickness1 / 2, -rod.length1 + rod.length), new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, -rod.length1 + rod.length));
                            collection.Add(value2);
                            value2 = new Line3d(new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, -rod.length1 + rod.length), new Position(-rod.diameter1 / 2, -rod.thickness1 / 2, rod.length));
                            collection.Add(value2);
                            ComplexString3d curve = new ComplexString3d(collection);
                            Vector vector = new Vector(0, rod.thickness1, 0);
                            Projection3d projection3d = new Projection3d(curve, vector, vector.Length, true);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType2", projection3d);
                        }
                        else if (rod.rodEnd2Type == 4)
                        {
                            // The end 2 collar starts at z = length and extends outward to length
                            // + thickness1; with length 500 and thickness1 15 it spans 500 to 515.
                            if (rod.thickness1 != 0.0)
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(0, 0, rod.length);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.thickness1);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "EndType2", projection3d);
                            }
                        }
                        else if (rod.rodEnd2Type == 5 && rod.thickness1 != 0.0)
                        {
                            symbolGeometryHelper = new SymbolGeometryHelper();
                            symbolGeometryHelper.ActivePosition = new Position(0, 0, rod.length);
                            symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                            Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.thickness1);
                            projection3d.Transform(matrix);
                            outputs.Add(outputName + "EndType2", projection3d);
                        }
                    }
                    // All centre fittings write "CenterType1", and type 4 also writes
                    // "CenterType2". An offset1 of exactly zero means the fitting is centred on
                    // the rod's midpoint; any other value places it at z = offset1.
                    if (rod.rodCenterType > 1)
                    {
                        if (rod.rodCenterType == 2)
                        {
                            // Type 2 is a round sleeve. Centred, it starts at length/2 -
                            // length1/2, so length 500 and length1 100 give z = 200 to 300. A
                            // length1 of zero skips it, but a negative length1 is still passed on.
                            if (rod.offset1 == 0.0)
                            {
                                if (rod.length1 != 0.0)
                                {
                                    symbolGeometryHelper = new SymbolGeometryHelper();
                                    symbolGeometryHelper.ActivePosition = new Position(0, 0, rod.length / 2 - rod.length1 / 2);
                                    symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                    Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.length1);
                                    projection3d.Transform(matrix);
                                    outputs.Add(outputName + "CenterType1", projection3d);
                                }
                            }
                            else if (rod.length1 != 0.0)
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(0, 0, rod.offset1);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.length1);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "CenterType1", projection3d);
                            }
                        }
                        else if (rod.rodCenterType == 3)
                        {
                            // Type 3 is a square block, and unlike type 2 it needs length1
                            // strictly greater than zero.
                            if (rod.offset1 == 0.0)
                            {
                                if (rod.length1 > 0.0)
                                {
                                    symbolGeometryHelper = new SymbolGeometryHelper();
                                    // The corner is shifted by -diameter1/2 in X and Y so that the
                                    // diameter1 by diameter1 cross-section is centred on the axis.
                                    // With diameter1 40 it spans -20 to 20 in both directions.
                                    symbolGeometryHelper.ActivePosition = new Position(-rod.diameter1 / 2, -rod.diameter1 / 2, rod.length / 2 - rod.length1 / 2);
                                    symbolGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                    Projection3d projection3d = symbolGeometryHelper.CreateBox(null, rod.diameter1, rod.diameter1, rod.length1, 9);
                                    projection3d.Transform(matrix);
                                    outputs.Add(outputName + "CenterType1", projection3d);
                                }
                            }
                            else if (rod.length1 > 0.0)
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(-rod.diameter1 / 2, -rod.diameter1 / 2, rod.offset1);
                                symbolGeometryHelper.SetOrientation(new Vector(1, 0, 0), new Vector(0, 1, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateBox(null, rod.diameter1, rod.diameter1, rod.length1, 9);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "CenterType1", projection3d);
                            }
                        }
                        else if (rod.rodCenterType == 4)
                        {
                            // Type 4 places two cross cylinders near each other along the rod. The
                            // first is turned only about Y and the second about Y and then Z, so
                            // they stand at right angles to each other. No length1 check applies
                            // here.
                            if (rod.offset1 == 0.0)
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                // The X offsets become positions along the rod after the Y
                                // quarter-turn. With length 500, diameter1 60 and rodDiameter 20,
                                // the two offsets are -260 and -240, spaced diameter1/2 -
                                // rodDiameter/2 = 20 apart around the midpoint.
                                symbolGeometryHelper.ActivePosition = new Position(-rod.length / 2 - rod.diameter1 / 4 + rod.rodDiameter / 4, 0, -rod.rodDiameter / 2);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                                Matrix4X4 matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                projection3d.Transform(matrix4X);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "CenterType1", projection3d);
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(-rod.length / 2 + rod.diameter1 / 4 - rod.rodDiameter / 4, 0, -rod.rodDiameter / 2);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d2 = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                                matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                projection3d2.Transform(matrix4X);
                                matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                                projection3d2.Transform(matrix4X);
                                projection3d2.Transform(matrix);
                                outputs.Add(outputName + "CenterType2", projection3d2);
                            }
                            else
                            {
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                // With an offset, the two offsets are -offset1 - diameter1 +
                                // rodDiameter/2 and -offset1 - diameter1/2. For example, offset1
                                // 100, diameter1 60 and rodDiameter 20 give -150 and -130.
                                symbolGeometryHelper.ActivePosition = new Position(-rod.offset1 - rod.diameter1 + rod.rodDiameter / 2, 0, -rod.rodDiameter / 2);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                                Matrix4X4 matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                projection3d.Transform(matrix4X);
                                projection3d.Transform(matrix);
                                outputs.Add(outputName + "CenterType1", projection3d);
                                symbolGeometryHelper = new SymbolGeometryHelper();
                                symbolGeometryHelper.ActivePosition = new Position(-rod.offset1 - rod.diameter1 / 2, 0, -rod.rodDiameter / 2);
                                symbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                                Projection3d projection3d2 = symbolGeometryHelper.CreateCylinder(null, rod.diameter1 / 2, rod.rodDiameter);
                                matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 1, 0));
                                projection3d2.Transform(matrix4X);
                                matrix4X = new Matrix4X4();
                                matrix4X.SetIdentity();
                                matrix4X.Rotate(System.Math.PI / 2, new Vector(0, 0, 1));
                                projection3d2.Transform(matrix4X);
                                projection3d2.Transform(matrix);
                                outputs.Add(outputName + "CenterType2", projection3d2);
                            }
                        }
                    }
                    return;
                }
                return;
            }
            catch
            {
                // Any exception from the geometry calls or from outputs.Add lands here. The
                // generic text is used only if no more specific message was set earlier, and
                // shapes already added are not removed.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(229, "Error in AddRod"));
                }
                return;
            }
        }

        /// <summary>
        /// Registers the two saddle output names in the caller's list. The list is only appended
        /// to, so calling this twice adds each name twice.
        /// </summary>
        public void AddProtectSaddleOutputs(string aspectName, List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("Saddle1PRTSADDLE", "Saddle1PRTSADDLE"));
                additionalOutputs.Add(new OutputDefinition("Saddle1FOOTING", "Saddle1FOOTING"));
            }
            catch
            {
                // Only a failure of the list itself can reach this block. The existing message is
                // kept if one is set.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(210, "Error in adding ProtectSaddle outputs"));
                }
                return;
            }
        }

        public SmartPartComponentDefinition.ProtectSaddleInputs LoadProtectSaddle(int startIndex)
        {
            // Fields the reads never reach keep this default value, for example after an early
            // stop on a zero Length1.
            SmartPartComponentDefinition.ProtectSaddleInputs result = default(SmartPartComponentDefinition.ProtectSaddleInputs);
            try
            {
                result.PipeOD = base.GetDoubleInputValue(startIndex);
                result.Radius1 = base.GetDoubleInputValue(++startIndex);
                result.Thickness1 = base.GetDoubleInputValue(++startIndex);
                // Integer flags are stored as doubles in the inputs and truncated by the cast; a
                // value of 1.9 becomes 1.
                result.InclStiffener = (int)base.GetDoubleInputValue(++startIndex);
                result.Thickness2 = base.GetDoubleInputValue(++startIndex);
                result.Length1 = base.GetDoubleInputValue(++startIndex);
                // A zero Length1 stops the reading here. Angle1 and every later field are left
                // unread, but the result is still returned.
                if (result.Length1 == 0.0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(201, "Length1 value should not be zero"));
                }
                else
                {
                    result.Angle1 = base.GetDoubleInputValue(++startIndex);
                    result.Angle2 = base.GetDoubleInputValue(++startIndex);
                    result.Angle3 = base.GetDoubleInputValue(++startIndex);
                    result.Angle4 = base.GetDoubleInputValue(++startIndex);
                    result.ToEdge = (int)base.GetDoubleInputValue(++startIndex);
                    result.Width1 = base.GetDoubleInputValue(++startIndex);
                    result.Width2 = base.GetDoubleInputValue(++startIndex);
                    result.Width3 = base.GetDoubleInputValue(++startIndex);
                    result.Width4 = base.GetDoubleInputValue(++startIndex);
                    result.Height1 = base.GetDoubleInputValue(++startIndex);
                    result.Height2 = base.GetDoubleInputValue(++startIndex);
                    result.Length2 = base.GetDoubleInputValue(++startIndex);
                    // ClampName and Height3 are optional trailing inputs. A failed read falls back
                    // to null or 0.0 without setting any message.
                    try
                    {
                        // startIndex is incremented before the read is attempted, so a failed
                        // ClampName read still leaves Height3 reading its own slot.
                        result.ClampName = base.GetStringInputValue(++startIndex);
                    }
                    catch
                    {
                        result.ClampName = null;
                    }
                    try
                    {
                        result.Height3 = base.GetDoubleInputValue(++startIndex);
                    }
                    catch
                    {
                        result.Height3 = 0.0;
                    }
                }
            }
            catch
            {
                // Values read before the failure stay in the returned result. The generic message
                // is used only when no earlier message exists.
                if (base.ToDoListMessage == null)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(211, "Error in LoadProtectSaddle"));
                }
            }
            return result;
        }
    }
}
