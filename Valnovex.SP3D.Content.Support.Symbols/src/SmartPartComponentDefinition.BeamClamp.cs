namespace Valnovex.SP3D.Content.Support.Symbols
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Support.Middle;
    using Valnovex.SP3D.Common.Middle.Services;

    /// <summary>
    /// Recreate support smart parts using rules and ORS instead of built in code
    /// Replay all Inputs related to support smart parts
    /// </summary>
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Reads Hardware type and calculates dimensions
        /// </summary>
        /// <param name="refShapeName">Shape Name received from catalog</param>
        /// <param name="numberOfNuts">number of shapes to read</param>
        /// <returns>nut inputs</returns>
        public NutInputs LoadNutDataByQuery(string refShapeName, int numberOfNuts)
        {
            // A default NutInputs is returned unchanged when the name is empty or "No Value", or
            // when the lookup fails before any field is set.
            NutInputs ret = new NutInputs();

            try
            {
                if ((refShapeName != "") && (refShapeName != "No Value"))
                {
                    //Get Part Type
                    Catalog catalog = (Catalog)MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    // The shape is looked up by name in the active plant's catalog, so
                    // refShapeName must match a catalog object name.
                    BusinessObject boRefShape = (catalog).GetNamedObject(refShapeName);

                    // Indexes run from 1 to numberOfNuts, so zero or a negative count reads
                    // nothing. Each index i selects the interface "IJUAhsShape" + i and properties
                    // prefixed "Shape" + i.
                    for (int i = 1; i <= numberOfNuts; i++)
                    {
                        ret.ShapeType = ((PropertyValueCodelist)boRefShape.GetPropertyValue("IJUAhsShape" + i, "Shape" + i + "Type")).PropValue;
                        // PropValue.Value is read directly, so a property with no value throws and
                        // lands in the catch below.
                        ret.ShapeWidth1 = ((PropertyValueDouble)boRefShape.GetPropertyValue("IJUAhsShape" + i, "Shape" + i + "Width1")).PropValue.Value;
                        ret.ShapeWidth2 = ((PropertyValueDouble)boRefShape.GetPropertyValue("IJUAhsShape" + i, "Shape" + i + "Width2")).PropValue.Value;
                        ret.ShapeLength = ((PropertyValueDouble)boRefShape.GetPropertyValue("IJUAhsShape" + i, "Shape" + i + "Length")).PropValue.Value;
                    }
                }
            }
            catch
            {
                // Only the first error is recorded, so a message already raised earlier in the
                // same symbol run is not replaced.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                                    SmartPartLocalizer.GetString(281, "Error in LoadNutDataByQuery"));
                }
            }

            return ret;
        }

        /// <summary>
        /// Load Beam clamp Data
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <returns></returns>
        public BeamClampInputs LoadBeamClampData(int startIndex, out int endIndex)
        {
            // Ten inputs are read in a fixed order, and this order must match the order of the
            // part's inputs. Each read uses ++startIndex, so the first read uses startIndex
            // itself.
            BeamClampInputs beamClamp = new BeamClampInputs();

            try
            {
                beamClamp.LeftClipShape = this.GetStringInputValue(startIndex);
                beamClamp.LeftClipGap = this.GetDoubleInputValue(++startIndex);
                beamClamp.LeftOffsetV = this.GetDoubleInputValue(++startIndex);
                beamClamp.LeftOffsetH = this.GetDoubleInputValue(++startIndex);

                beamClamp.RightClipShape = this.GetStringInputValue(++startIndex);
                beamClamp.RightClipGap = this.GetDoubleInputValue(++startIndex);
                beamClamp.RightOffsetV = this.GetDoubleInputValue(++startIndex);
                beamClamp.RightOffsetH = this.GetDoubleInputValue(++startIndex);

                // The bottom shape arrives as a double and is cast to int, which truncates toward
                // zero (2.9 becomes 2).
                beamClamp.BottomShape = (int)this.GetDoubleInputValue(++startIndex);
                beamClamp.Gap1 = this.GetDoubleInputValue(++startIndex);
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                                    SmartPartLocalizer.GetString(282, "Error in LoadBeamClampData"));
                }
            }
            // endIndex is the index of the last input read, not the next free one. For startIndex
            // 5, inputs 5 to 14 are read and endIndex is 14. If a read throws, it is the index of
            // the read that failed.
            endIndex = startIndex;
            return beamClamp;
        }

        /// <summary>
        /// Add bolt with head from instance input
        /// </summary>
        /// <param name="bolt">bolt instance input</param>
        /// <param name="matrix">matrix</param>
        /// <param name="outputs">collection of outputs</param>
        /// <param name="outputName">output name</param>
        public void AddBoltWithHead(BoltInputs bolt, Matrix4X4 matrix, OutputDictionary outputs, string outputName)
        {
            try
            {
                // Reuses the nut geometry to draw the bolt head, filling only length, width and
                // type.
                NutInputs nut = new NutInputs();

                // the bolt cylinder
                SymbolGeometryHelper SymbolGeometryHelper = new Valnovex.SP3D.Common.Middle.Services.SymbolGeometryHelper();
                // Nothing is added unless both length and diameter are positive, so a zero-sized
                // bolt produces no outputs.
                if (bolt.BoltLength > 0.0 && bolt.BoltDiameter > 0.0)
                {
                    SymbolGeometryHelper.ActivePosition = new Position(0, 0, 0);
                    SymbolGeometryHelper.SetOrientation(new Vector(0, 0, 1), new Vector(1, 0, 0));
                    // The shank runs from the origin with radius BoltDiameter / 2 and length
                    // BoltLength - HeadThickness. The head takes up the rest of the overall bolt
                    // length.
                    Projection3d boltCylinder = (Projection3d)SymbolGeometryHelper.CreateCylinder(null,
                                                    bolt.BoltDiameter / 2, bolt.BoltLength - bolt.HeadThickness);
                    boltCylinder.Transform(matrix);
                    outputs.Add(outputName + "Bolt", boltCylinder);

                    // the hexagon head
                    if (bolt.HeadWidth > 0.0 && bolt.HeadThickness > 0.0)
                    {
                        // The head thickness becomes the nut length, so the head sits on top of
                        // the shank.
                        nut.ShapeLength = bolt.HeadThickness;
                        nut.ShapeWidth1 = bolt.HeadWidth;
                        nut.ShapeType = bolt.HeadType;

                        Matrix4X4 boltMatrix = new Matrix4X4();
                        // The head is first placed in the bolt's local frame at the top of the
                        // shank, at z = BoltLength - HeadThickness. It is then moved by the
                        // caller's matrix below, the same transform applied to the shank.
                        boltMatrix.Origin = new Position(0, 0, bolt.BoltLength - bolt.HeadThickness);

                        AddNut(nut, boltMatrix, outputs, outputName + "Nut");
                        // The head is read back from outputs under the same key passed to AddNut,
                        // so that key must not change between the two calls.
                        Projection3d head = (Projection3d)outputs[outputName + "Nut"];
                        head.Transform(matrix);
                    }
                }
            }
            catch
            {
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                                    SmartPartLocalizer.GetString(283, "Error in AddBoltWithHead"));
                    return;
                }
            }
        }
        /// <summary>
        /// Add BeamClamp elements to output
        /// </summary>
        /// <param name="beamClamp">beamClamp instance input</param>
        /// <param name="flangeThickness">beam flange thickness</param>
        /// <param name="flangeWidth">beam flange width</param>
        /// <param name="height3">height3 is the height of pipe clamp</param>
        /// <param name="matrix">matrix</param>
        /// <param name="outputs">collection of outputs</param>
        /// <param name="outputName">output name</param>
        public void AddBeamClamp(BeamClampInputs beamClamp, double flangeThickness, double flangeWidth, double height3,
                                    Matrix4X4 matrix, OutputDictionary outputs, string outputName, List<string> objectColl = null, double beamClampXLocation = 0)
        {
            try
            {
                // Each clip starts as an empty BeamClipInputs, and only a clip whose shape name is
                // not empty is loaded and drawn.
                BeamClipInputs LeftBeamClip = new BeamClipInputs();
                BeamClipInputs RightBeamClip = new BeamClipInputs();

                // xlocation is the clip's vertical bolt offset, measured from the top of the
                // flange.
                double xlocation = 0.0;
                Matrix4X4 tempMatrix = new Matrix4X4();
                StringBuilder strOutputname = new StringBuilder();

                if (beamClamp.LeftClipShape != "")
                {
                    //Get Part Type
                    LeftBeamClip = this.LoadBeamClipDataByQuery(beamClamp.LeftClipShape);
                    //Calculate Shape properties
                    if (LeftBeamClip.ShapeType >= 7)
                    {
                        // For shape types 7 and above, no dimensions are derived here and the clip
                        // only takes the horizontal offset as its bolt offset.
                        LeftBeamClip.BoltOffset = beamClamp.LeftOffsetH;
                    }
                    else if ((LeftBeamClip.ShapeType == 5) || (LeftBeamClip.ShapeType == 6))
                    {
                        //This will be consit in shape 5 and 6
                        if (LeftBeamClip.ClipWidth1 == 0)
                            LeftBeamClip.ClipWidth1 = flangeWidth / 2 - beamClamp.Gap1 / 2 + beamClamp.LeftClipGap;

                        // Width1 is defaulted before Width2 because shape 6 copies Width1 into
                        // Width2. Example: flangeWidth 0.2, Gap1 0.02 and LeftClipGap 0.005 give
                        // Width1 = 0.1 - 0.01 + 0.005 = 0.095.
                        if (LeftBeamClip.ClipWidth2 == 0)
                        {
                            if (LeftBeamClip.ShapeType == 6)
                                LeftBeamClip.ClipWidth2 = LeftBeamClip.ClipWidth1;
                            else
                                LeftBeamClip.ClipWidth2 = flangeWidth / 2 - beamClamp.Gap1 / 2 + beamClamp.LeftClipGap + LeftBeamClip.ClipThickness;
                        }
                        else if (LeftBeamClip.ShapeType == 6)
                        {
                            // When shape 6 has an explicit Width2, Width2 + Width3 must reach the
                            // flange half-width plus gap and thickness. Otherwise Width2 is raised
                            // to close the shortfall. Example: target 0.1 + 0.005 + 0.01 = 0.115,
                            // Width2 0.05 and Width3 0.04 give a sum of 0.09, so Width2 becomes
                            // 0.075.
                            if (LeftBeamClip.ClipWidth2 + LeftBeamClip.ClipWidth3 < (flangeWidth / 2) + beamClamp.LeftClipGap + LeftBeamClip.ClipThickness)
                            {
                                // This acknowledgement is assigned without the null check used in
                                // the catch blocks, so it replaces any message already set.
                                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageAcknowledgement, SmartPartLocalizer.GetString(291,
                                        "Width1 and Width 2 value are not enough to create the Overlap with Other Beam clip"));

                                LeftBeamClip.ClipWidth2 = (flangeWidth / 2) + beamClamp.LeftClipGap + LeftBeamClip.ClipThickness - LeftBeamClip.ClipWidth3;
                            }
                        }
                        // Width3 is defaulted after the Width2 check above, so that check uses
                        // Width3 as loaded from the catalog.
                        if (LeftBeamClip.ClipWidth3 == 0 && LeftBeamClip.ShapeType == 6)
                            LeftBeamClip.ClipWidth3 = beamClamp.Gap1 + LeftBeamClip.ClipThickness;

                        // A zero Height1 defaults to the flange plus one clip thickness above and
                        // below. For example, 0.015 + 2 × 0.01 = 0.035.
                        if (LeftBeamClip.ClipHeight1 == 0)
                            LeftBeamClip.ClipHeight1 = flangeThickness + 2 * LeftBeamClip.ClipThickness;

                        // Only shape 5 takes a default Height2, sized from height3 plus two clip
                        // thicknesses.
                        if (LeftBeamClip.ShapeType == 5)
                        {
                            if (LeftBeamClip.ClipHeight2 == 0)
                                LeftBeamClip.ClipHeight2 = height3 + 2 * LeftBeamClip.ClipThickness;
                        }
                    }
                    // The bolt offset is computed only for a clip with a bolt length and a shape
                    // type other than 7. Otherwise it stays 0. Each formula subtracts the clip's
                    // thicknesses and the flange from Height1.
                    if (LeftBeamClip.Bolt.BoltLength != 0 && LeftBeamClip.Bolt.BoltLength != 0 && LeftBeamClip.ShapeType != 7)
                    {
                        // The shape 5 and 6 branches below share one formula. With the defaulted
                        // Height1 from the example above, 0.035 - 2 × 0.01 - 0.015 = 0.
                        if (LeftBeamClip.ShapeType == 1)
                            xlocation = LeftBeamClip.ClipHeight1 - LeftBeamClip.ClipThickness1 - LeftBeamClip.ClipThickness2 - flangeThickness;
                        else if ((LeftBeamClip.ShapeType == 2) ||
                            (LeftBeamClip.ShapeType == 3))
                            xlocation = LeftBeamClip.ClipHeight1 - LeftBeamClip.ClipThickness1 - flangeThickness;
                        else if (LeftBeamClip.ShapeType == 4)
                            xlocation = LeftBeamClip.ClipHeight1 - LeftBeamClip.ClipThickness - LeftBeamClip.ClipHeight2 - flangeThickness;
                        else if (LeftBeamClip.ShapeType == 5)
                            xlocation = LeftBeamClip.ClipHeight1 - 2 * LeftBeamClip.ClipThickness - flangeThickness;
                        else if (LeftBeamClip.ShapeType == 6)
                            xlocation = LeftBeamClip.ClipHeight1 - 2 * LeftBeamClip.ClipThickness - flangeThickness;
                    }
                    else
                        xlocation = 0;

                    tempMatrix = new Matrix4X4();
                    // The left clip sits at beamClampXLocation along the beam, flangeWidth / 2 +
                    // LeftClipGap out from the centre, and raised by xlocation plus the flange
                    // thickness.
                    tempMatrix.Origin = new Position(beamClampXLocation, flangeWidth / 2 + beamClamp.LeftClipGap, xlocation + flangeThickness);
                    AddBeamClip(LeftBeamClip, flangeThickness, tempMatrix, outputs, outputName + "LeftClip", objectColl);
                }

                if (beamClamp.RightClipShape != "")
                {
                    // The right clip repeats the left clip's defaulting and bolt-offset rules,
                    // using the right-side gap and offset values.
                    RightBeamClip = this.LoadBeamClipDataByQuery(beamClamp.RightClipShape);
                    if (RightBeamClip.ShapeType >= 7)
                    {
                        RightBeamClip.BoltOffset = beamClamp.RightOffsetH;
                    }
                    else if ((RightBeamClip.ShapeType == 5) ||
                        (RightBeamClip.ShapeType == 6))
                    {
                        //This will be consit in shape 5 and 6
                        if (RightBeamClip.ClipWidth1 == 0)
                            RightBeamClip.ClipWidth1 = flangeWidth / 2 - beamClamp.Gap1 / 2 + beamClamp.RightClipGap;

                        if (RightBeamClip.ClipWidth2 == 0)
                        {
                            if (RightBeamClip.ShapeType == 6)
                                RightBeamClip.ClipWidth2 = RightBeamClip.ClipWidth1;
                            else
                                RightBeamClip.ClipWidth2 = flangeWidth / 2 - beamClamp.Gap1 / 2 + beamClamp.RightClipGap + RightBeamClip.ClipThickness;
                        }
                        else if (RightBeamClip.ShapeType == 6)
                        {
                            if (RightBeamClip.ClipWidth2 + RightBeamClip.ClipWidth3 < (flangeWidth / 2) + beamClamp.RightClipGap + RightBeamClip.ClipThickness)
                            {
                                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageAcknowledgement, SmartPartLocalizer.GetString(291,
                                                        "Width1 and Width 2 value are not enough to create the Overlap with Other Beam clip"));

                                RightBeamClip.ClipWidth2 = (flangeWidth / 2) + beamClamp.RightClipGap + RightBeamClip.ClipThickness - RightBeamClip.ClipWidth3;
                            }
                        }
                        if (RightBeamClip.ClipWidth3 == 0 && RightBeamClip.ShapeType == 6)
                            RightBeamClip.ClipWidth3 = beamClamp.Gap1 + RightBeamClip.ClipThickness;

                        if (RightBeamClip.ClipHeight1 == 0)
                            RightBeamClip.ClipHeight1 = flangeThickness + 2 * RightBeamClip.ClipThickness;

                        if (RightBeamClip.ShapeType == 5)
                        {
                            if (RightBeamClip.ClipHeight2 == 0)
                                RightBeamClip.ClipHeight2 = height3 + 2 * RightBeamClip.ClipThickness;
                        }
                    }

                    // xlocation is reset so the right clip never takes the left clip's value.
                    xlocation = 0;
                    if (RightBeamClip.Bolt.BoltLength != 0 && RightBeamClip.Bolt.BoltLength != 0 && RightBeamClip.ShapeType != 7)
                    {
                        if (RightBeamClip.ShapeType == 1)
                            xlocation = RightBeamClip.ClipHeight1 - RightBeamClip.ClipThickness1 - RightBeamClip.ClipThickness2 - flangeThickness;
                        else if ((RightBeamClip.ShapeType == 2) ||
                            (RightBeamClip.ShapeType == 3))
                            xlocation = RightBeamClip.ClipHeight1 - RightBeamClip.ClipThickness1 - flangeThickness;
                        else if (RightBeamClip.ShapeType == 4)
                            xlocation = RightBeamClip.ClipHeight1 - RightBeamClip.ClipThickness - RightBeamClip.ClipHeight2 - flangeThickness;
                        else if (RightBeamClip.ShapeType == 5)
                            xlocation = RightBeamClip.ClipHeight1 - 2 * RightBeamClip.ClipThickness - flangeThickness;
                        else if (RightBeamClip.ShapeType == 6)
                            xlocation = RightBeamClip.ClipHeight1 - 2 * RightBeamClip.ClipThickness - flangeThickness;
                    }
                    else
                        xlocation = 0;
                    tempMatrix = new Matrix4X4();
                    // A half turn about z negates x and y, which faces the right clip toward the
                    // opposite flange edge.
                    tempMatrix.Rotate(Math.PI, new Vector(0, 0, 1));
                    // The offset is passed through the rotated matrix before translating, so the
                    // clip lands in the flipped frame. x is negated first, so after the half turn
                    // the right clip ends at the same beamClampXLocation as the left one.
                    tempMatrix.Translate(tempMatrix.Transform(new Vector(-beamClampXLocation, flangeWidth / 2 + beamClamp.RightClipGap, xlocation + flangeThickness)));
                    AddBeamClip(RightBeamClip, flangeThickness, tempMatrix, outputs, outputName + "RightClip", objectColl);
                }
            }
            catch
            {
                // Any exception leaves the outputs that were already added in place. Only the
                // first error message is recorded.
                if (this.ToDoListMessage == null)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError,
                                                    SmartPartLocalizer.GetString(284, "Error in AddBeamClamp"));
                    return;
                }
            }
        }
    }
}
