/*
 * Declares the input records of SmartPartComponentDefinition as nested public structs, plus one
 * static flag. Each struct groups the dimensions, angles, shape selectors and names for one kind
 * of support part. Small records such as NutInputs, PinInputs, PlateInputs, LineInputs and
 * UBoltInputs are embedded by value in larger ones, so assigning or passing a composite copies
 * every nested field as well. None of the structs declares a constructor or method, so a fresh
 * instance has zero in every number, false in every Boolean and null in every string; callers must
 * set each field they depend on.
 */
using System;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
	/// <summary>
	/// SmartPart component symbol definition class providing support for a generic 
	/// set of representation and ports using the structured geometric definition (SGD) approach.
	/// </summary>
	public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
	{
		/// <summary>
		/// Because this field is static, one value is shared by every SmartPartComponentDefinition
		/// instance. It starts as true when the type is initialized, and a change made through one
		/// instance is seen by all the others.
		/// </summary>
		private static bool isFirstTime = true;
        /// <summary>
        /// Holds an arc as two angles and a radius. A default ArcInputs has all three at zero, so
        /// its start equals its end and its radius is zero until the fields are set.
        /// </summary>
        public struct ArcInputs
        {
            public Double StartAngle;
            public Double EndAngle;
            public Double Radius;
        }
        /// <summary>
        /// The left and right groups have the same four fields (clip shape, gap, vertical offset,
        /// horizontal offset), so code for one side carries over to the other by swapping the
        /// prefix. The side clip shapes are held as names in strings and are null when unset, while
        /// BottomShape is an Int32 selector.
        /// </summary>
        public struct BeamClampInputs
        {
            public String LeftClipShape;
            public Double LeftClipGap;
            public Double LeftOffsetV;
            public Double LeftOffsetH;
            public String RightClipShape;
            public Double RightClipGap;
            public Double RightOffsetV;
            public Double RightOffsetH;
            public Int32 BottomShape;
            public Double Gap1;
        }
        /// <summary>
        /// Embeds NutInputs and BoltInputs by value, so one BeamClipInputs copy carries its nut and
        /// bolt data with it. ShapeType is an Int32 here, the same type as NutInputs.ShapeType.
        /// </summary>
        public struct BeamClipInputs
        {
            public Int32 ShapeType;
            public Double ClipWidth1;
            public Double ClipWidth2;
            public Double ClipWidth3;
            public Double ClipDepth;
            public Double ClipThickness;
            public Double ClipThickness1;
            public Double ClipThickness2;
            public Double ClipHeight1;
            public Double ClipHeight2;
            public Double BoltOffset;
            /// <summary>
            /// Nut is a nested struct, not a reference. Writing clip.Nut.ShapeWidth1 on a local
            /// variable changes only that variable's copy. Doing the same on a value returned from
            /// a method or property does not compile.
            /// </summary>
            public NutInputs Nut;
            public BoltInputs Bolt;
        }
        /// <summary>
        /// Flat record of numbered plate groups: Thickness, Length and Width 1 to 5, then the extra
        /// Width6, Width7, Width8 and Thickness6. The mid-plate top and bottom shapes are names in
        /// strings, while every other selector-like field here is a Double.
        /// </summary>
        public struct BlockClampInputs
        {
            public Double Diameter1;
            public Double Diameter2;
            public Double RodTakeOut;
            public Double Thickness1;
            public Double Length1;
            public Double Width1;
            public Double Thickness2;
            public Double Length2;
            public Double Width2;
            public String MidPlateBotShape;
            public String MidPlateTopShape;
            public Double Thickness3;
            public Double Length3;
            public Double Width3;
            public Double Thickness4;
            public Double Length4;
            public Double Width4;
            public Double Thickness5;
            public Double Length5;
            public Double Width5;
            public Double Width6;
            public Double Pin1Length;
            public Double Pin1Diameter;
            public Double Height1;
            public Double Height2;
            public Double Height3;
            public Double Offset1;
            public Double Offset2;
            public Double Offset3;
            public Double Offset4;
            /// <summary>
            /// Both Multi groups store their quantity as a Double. A whole count taken from
            /// Multi1Qty or Multi2Qty needs an explicit cast to an integer type, and that cast
            /// truncates, so 2.9 becomes 2.
            /// </summary>
            public Double Multi1Qty;
            public Double Multi1LocateBy;
            public Double Multi1Location;
            public Double Offset5;
            public Double Multi2Qty;
            public Double Multi2LocateBy;
            public Double Multi2Location;
            /// <summary>
            /// ShapeType is a Double here but an Int32 in NutInputs, BeamClipInputs and
            /// WBAHoleInputs. An Int32 converts to it implicitly, but moving the value the other
            /// way needs an explicit cast, which drops any fraction.
            /// </summary>
            public Double ShapeType;
            public Double Thickness6;
            public Double Width7;
            public Double Width8;
        }
        /// <summary>
        /// The bolt embedded as BeamClipInputs.Bolt. HeadType is the only Int32 selector, and the
        /// other four fields are Double dimensions.
        /// </summary>
        public struct BoltInputs
        {
            public Double BoltLength;
            public Double BoltDiameter;
            public Int32 HeadType;
            public Double HeadThickness;
            public Double HeadWidth;
        }
        /// <summary>
        /// Mixes plain Double dimensions with many embedded records, including twelve PlateInputs,
        /// three NutInputs, four PinInputs, a Rod1Inputs, a TurnbuckleInputs and a SteelMember.
        /// Assigning or passing it by value therefore copies a large block of data; passing it by
        /// ref avoids the copy and lets the callee change the caller's instance. Field names here
        /// are lower camel case, unlike most other structs in the class.
        /// </summary>
        public struct ConstantInputs
        {
            public Double rodDiameter;
            public Double holeDiameter;
            public Double gap1;
            public Double lugHoleOffset;
            public Double length;
            public Double offset1;
            public Double offset2;
            public Double offset3;
            public Double offset4;
            public Double offset5;
            public Double offset6;
            public Double length1;
            public Double length2;
            public Double plate1Offset;
            public Double plate2Offset;
            public Double plate3Offset;
            public Double plate4Offset;
            public Double frameOffset;
            public Double lever2Offset;
            public Double caseCLOffset;
            public Double pivotOffset;
            public Double topOffset;
            public Double topSpacing;
            public Double frameSpacing;
            public Double upThrustSpacing;
            public Double leverSpacing;
            public Double gussetSpacing;
            public Double columnSpacing;
            /// <summary>
            /// cCMin and cCMax, angleHigh and angleLow, and rodTakeOutHigh and rodTakeOutLow are
            /// paired bounds. The struct does not keep the low value at or below the high one, so
            /// any ordering must be checked by the code that fills or reads them.
            /// </summary>
            public Double cCMin;
            public Double cCMax;
            public Double angleHigh;
            public Double angleLow;
            public Double rodTakeOutHigh;
            public Double rodTakeOutLow;
            public Double gap2;
            /// <summary>
            /// Each of plate1 to plate4 is a complete PlateInputs with its own four corner groups,
            /// curved end and hole. Setting a corner on plate1 leaves the other plates unchanged.
            /// </summary>
            public PlateInputs plate1;
            public PlateInputs plate2;
            public PlateInputs plate3;
            public PlateInputs plate4;
            public NutInputs casing;
            public PlateInputs frame;
            public PlateInputs upThrustPlate;
            public PlateInputs lever;
            public PlateInputs earPlate;
            public PlateInputs gussetPlate;
            public PinInputs pivotPin;
            /// <summary>
            /// column uses the rod record, with its two end types and centre type, rather than a
            /// plate or pin record.
            /// </summary>
            public Rod1Inputs column;
            public PlateInputs columnPlate;
            public PinInputs columnPin;
            public NutInputs columnEnd;
            public ClevisInputs clevis;
            /// <summary>
            /// TurnbuckleInputs carries its own NutInputs, so this nut data sits two levels deep,
            /// reached as turnbuckle.Nut. It is separate from the nut, casing and columnEnd fields
            /// of this struct.
            /// </summary>
            public TurnbuckleInputs turnbuckle;
            public NutInputs nut;
            public PlateInputs lug;
            public PlateInputs lug2;
            public PinInputs pin;
            public PinInputs pin2;
            /// <summary>
            /// steel is embedded by value, so its Double properties are copied with the struct. Its
            /// strings are references to immutable text, so copies share the same string objects.
            /// </summary>
            public SteelMember steel;
            /// <summary>
            /// Attachments are named by strings and are null until set. Code comparing them should
            /// allow for null as well as for real names.
            /// </summary>
            public String topAttachment;
            public String structAttachment;
        }
        /// <summary>
        /// A plain point. A default CoordinatesInputs is the origin (0, 0, 0).
        /// </summary>
        public struct CoordinatesInputs
        {
            public Double X;
            public Double Y;
            public Double Z;
        }
        /// <summary>
        /// minLen and maxLen sit next to length as its bounds, but nothing here clamps length into
        /// that range. isStanchion is a flag stored as a Double rather than a Boolean, and
        /// botShape, topShape and repadShape are names held in strings.
        /// </summary>
        public struct DummyLegInputs
        {
            public String botShape;
            public String topShape;
            public Double length;
            public Double stanGap;
            public Double diameter1;
            public Double offset1;
            public Double offset2;
            public Double elbowRadius;
            public Double faceToCenter;
            public Double isStanchion;
            public String repadShape;
            public Double minLen;
            public Double maxLen;
        }
        /// <summary>
        /// Has a layout parallel to StanchionShapeInputs, with shape, size, steel section and
        /// bolt-row fields. This one has a single plateShape plus a diameter, where the stanchion
        /// record has plate1Shape and plate2Shape. The lowercase string keyword and String name the
        /// same type.
        /// </summary>
        public struct DummyLegShapeInputs
        {
            public Double dummyShape;
            public Double dummyHeight;
            public Double dummyWidth;
            public Double dummyDepth;
            public String steelName;
            public String steelType;
            public String steelStandard;
            public Double steelAngle;
            public Double steelCpoint;
            public string plateShape;
            public Double diameter;
            public Double includeBolts;
            public Double pinDia;
            public Double pinLen;
            /// <summary>
            /// BoltRow1 is a nested struct held by value, so each copy of this record carries its
            /// own bolt-row data.
            /// </summary>
            public BoltRowInputs BoltRow1;
        }
        /// <summary>
        /// TopShape is the only Int32 selector, and every other field is a Double. ActualRadius is
        /// a separate field from ElbowRadius; neither is derived from the other here, so both must
        /// be set.
        /// </summary>
        public struct ElbowLugInputs
        {
            public Double ElbowRadius;
            public Double FaceToCenter;
            public Int32 TopShape;
            public Double Angle1;
            public Double RodTakeOut;
            public Double Width1;
            public Double Width2;
            public Double Thickness1;
            public Double Angle2;
            public Double Angle3;
            public Double Angle4;
            public Double Gap1;
            public Double StiffenerOffset;
            public Double StiffenerHeight;
            public Double StiffenerLength;
            public Double Offset1;
            public Double ChamfLength;
            public Double TaperLength;
            public Double ActualRadius;
            public Double Pin1Diameter;
            public Double Pin1Length;
        }
        /// <summary>
        /// Extends the PipeOD, Width, Length and Thickness set of PipeRPadInputs with the elbow
        /// fields ElbowRadius, FaceToCenter and BendAngle. The shared fields keep the same names,
        /// so values can be copied across field by field.
        /// </summary>
        public struct ElbowRPadInputs
        {
            public Double PipeOD;
            public Double ElbowRadius;
            public Double FaceToCenter;
            public Double BendAngle;
            public Double Width;
            public Double Length;
            public Double Thickness;
        }
        /// <summary>
        /// Flat record of one pipe diameter, one rod diameter, two heights, two angles, three
        /// offsets and two width-and-thickness pairs, all Doubles.
        /// </summary>
        public struct GripClampInputs
        {
            public Double Diameter1;
            public Double Height1;
            public Double Height2;
            public Double RodDiameter;
            public Double Angle1;
            public Double Angle2;
            public Double Offset1;
            public Double Offset2;
            public Double Offset3;
            public Double Width1;
            public Double Thickness1;
            public Double Width2;
            public Double Thickness2;
        }
        /// <summary>
        /// Grouped into back-plate, web, vertical-plate and horizontal-plate dimensions. It also
        /// holds Int32 switches (SolidBaseVerPl, SolidVerHorPl, Connection1 to 4, Mirrored1 and 2,
        /// SecConfig) and two offsets plus GuideHeight.
        /// </summary>
        public struct GuideInputs
        {
            public Double Width1; //BackPlate
            public Double Length1;
            public Double Thickness1;
            public Double Offset1;
            public Double Width2; //Web
            public Double Length2;
            public Double Thickness2;
            public Double Offset2;
            public Double Gap1;
            /// <summary>
            /// Each secondary-angle section, vertical and horizontal, is named by three strings
            /// (standard, size and type). All three stay null until set.
            /// </summary>
            public String VerPlSecStand; //Vertical Plate Secondary Angle
            public String VerPlSecSize;
            public String VerPlSecType;
            public Double Width3; //Horizontal Plate
            public Double Length3;
            public Double Thickness3;
            public String HorPlSecStand; //Horizontal Plate Secondary Angle
            public String HorPlSecSize;
            public String HorPlSecType;
            public Int32 SolidBaseVerPl;
            public Int32 SolidVerHorPl;
            public Double Angle1;
            public Double Angle2;
            public Double Angle3;
            public Double Angle4;
            public Int32 Connection1;
            public Int32 Connection2;
            public Int32 Connection3;
            public Int32 Connection4;
            /// <summary>
            /// Mirrored1 and Mirrored2 are Int32 like the Connection fields rather than Boolean.
            /// Code testing them compares numbers, not true and false.
            /// </summary>
            public Int32 Mirrored1;
            public Int32 Mirrored2;
            public Int32 SecConfig;
            public Double CPXoffset;
            public Double CPYoffset;
            public Double GuideHeight;
        }
        /// <summary>
        /// Three rotations, a position given only in X and Y, and a Size. There is no Z position
        /// field in this record.
        /// </summary>
        public struct HolePortInputs
        {
            public Double Rotx;
            public Double Roty;
            public Double Rotz;
            public Double PosX;
            public Double PosY;
            public Double Size;
        }
        /// <summary>
        /// A segment given by its start and end points. A default LineInputs has both ends at the
        /// origin, so its length is zero until set.
        /// </summary>
        public struct LineInputs
        {
            public Double StartX;
            public Double StartY;
            public Double StartZ;
            public Double EndX;
            public Double EndY;
            public Double EndZ;
        }
        /// <summary>
        /// The most widely embedded record in this class. It appears in BeamClipInputs,
        /// ConstantInputs (casing, columnEnd, nut), StrutAInputs (shape1 to shape6), StrutBInputs,
        /// TurnbuckleInputs and YokeClampInputs (Nut1 to Nut4). A field added here enlarges all of
        /// those structs.
        /// </summary>
        public struct NutInputs
        {
            public Int32 ShapeType;
            public Double ShapeWidth1;
            public Double ShapeWidth2;
            public Double ShapeLength;
        }         
        /// <summary>
        /// A pin with its cotter. ConstantInputs embeds it as pivotPin, columnPin, pin and pin2,
        /// while other records such as ElbowLugInputs keep only flat Pin1Diameter and Pin1Length
        /// fields instead.
        /// </summary>
        public struct PinInputs
		{
			public Double PinDiameter;
			public Double PinLength;
			public Double CotterDiameter;
			public Double CotterLength;
			public Double CotterOffset;
		}
        /// <summary>
        /// Mostly Double dimensions. ClampCfg and ShapeType are selectors stored as Double, so
        /// reading them as whole numbers needs an explicit cast.
        /// </summary>
        public struct PipeClampInputs
        {
            public Double Diameter1;
            public Double Thickness1;
            public Double Width1;
            public Double Width2;
            public Double Height1;
            public Double Height2;
            public Double Gap1;
            public Double Gap2;
            public Double Angle1;
            public Double Pin1Diameter;
            public Double Pin1Length;
            public Double ClampCfg;
            public Double Angle3;
            public Double Width3;
            public Double Height3;
            public Double Length;
            public Double Dim1;
            public Double Dim2;
            public Double Thickness2;
            public Double Diameter4;
            public Double Width4;
            public Double ShapeType;
            public Double Thickness3;
            public Double Width5;
            public Double Width6;
            public Double Angle2;
            /// <summary>
            /// The six bolt rows are nested structs held by value. Copying a PipeClampInputs copies
            /// all six rows, and each row must be set on its own.
            /// </summary>
            public BoltRowInputs BoltRow1;
            public BoltRowInputs BoltRow2;
            public BoltRowInputs BoltRow3;
            public BoltRowInputs BoltRow4;
            public BoltRowInputs BoltRow5;
            public BoltRowInputs BoltRow6;
        }
        /// <summary>
        /// The four pad fields PipeOD, Width, Length and Thickness. ElbowRPadInputs repeats them
        /// with the same names and adds its elbow fields.
        /// </summary>
        public struct PipeRPadInputs
        {
            public Double PipeOD;
            public Double Width;
            public Double Length;
            public Double Thickness;
        }
        /// <summary>
        /// Describes a single corner: a name, a start point and direction, the corner type with its
        /// X, Y and radius, Alpha and Beta, a point, a Points count, and two Booleans for rounding
        /// in X and in Y.
        /// </summary>
        public struct PlateCorner
        {
            public String name;
            public Double startX;
            public Double startY;
            public Double dirX;
            public Double dirY;
            public Int32 CornerType;
            public Double CornerX;
            public Double CornerY;
            public Double CornerRad;
            public Double Alpha;
            public Double Beta;
            public Double pointX;
            public Double pointY;
            public Int32 Points;
            public Boolean RoundedX;
            public Boolean RoundedY;
        }
        /// <summary>
        /// Flattens four corners into the tl, tr, bl and br groups, each with an Int32 type plus
        /// Double X, Y and Rad. It also holds a curved end with radius and X/Y, an Int32 isconcave,
        /// and one hole with a diameter and two insets. A default instance has corner type 0 on
        /// every corner and zero hole dimensions.
        /// </summary>
        public struct PlateInputs
		{
			public Double width1;
			public Double length1;
			public Double thickness1;
			public Int32 tlCornerType;
			public Double tlCornerX;
			public Double tlCornerY;
			public Double tlCornerRad;
			public Int32 trCornerType;
			public Double trCornerX;
			public Double trCornerY;
			public Double trCornerRad;
			public Int32 blCornerType;
			public Double blCornerX;
			public Double blCornerY;
			public Double blCornerRad;
			public Int32 brCornerType;
			public Double brCornerX;
			public Double brCornerY;
			public Double brCornerRad;
			public Double curvedEndRad;
			public Double curvedEndX;
			public Double curvedEndY;
			public Int32 isconcave;
			public Double Hole1Diameter;
			public Double Hole1HInset;
			public Double Hole1VInset;
		}      
        /// <summary>
        /// InclStiffener is a switch stored as a Double. ClampName is a string that is null until
        /// set, and the remaining fields are Double angles, widths, heights and lengths.
        /// </summary>
        public struct ProtectSaddleInputs
        {
            public Double PipeOD;
            public Double Radius1;
            public Double Thickness1;
            public Double InclStiffener;
            public Double Thickness2;
            public Double Length1;
            public Double Angle1;
            public Double Angle2;
            public Double Angle3;
            public Double Angle4;
            public Double ToEdge;
            public Double Width1;
            public Double Width2;
            public Double Width3;
            public Double Width4;
            public Double Height1;
            public Double Height2;
            public Double Length2;
            public String ClampName;
            public Double Height3;
        }
        /// <summary>
        /// Its three Int32 fields select the type of each rod end and of the centre. The Doubles
        /// give the rod diameter, the lengths, one offset and an overlength at each end.
        /// </summary>
        public struct Rod1Inputs
        {
            public Double rodDiameter;
            public Double length;
            public Int32 rodEnd1Type;
            public Int32 rodEnd2Type;
            public Int32 rodCenterType;
            public Double offset1;
            public Double thickness1;
            public Double diameter1;
            public Double overLength1;
            public Double overLength2;
            public Double length1;
        }  
        /// <summary>
        /// RPAdjustPlateLength is the only Int64 field in these records. Assigning it to an Int32
        /// needs an explicit cast, and out-of-range values wrap unless the cast is in a checked
        /// context.
        /// </summary>
        public struct RoutePortInputs
        {
            public Double RPDiameter;
            public Double RPOffsetfromPipeCL;
            public Double RPOffsetAlongPipeCL;
            public Double RPRotationAroundPipe;
            public Int64 RPAdjustPlateLength;
            public Double XOffset;
            public Double YOffset;
            public Double ZOffset;
        }
        /// <summary>
        /// Multi1Qty is an Int32 here, unlike the Double Multi1Qty of BlockClampInputs,
        /// SpreaderBeamInputs and YokeClampInputs. Size is a string rather than a number.
        /// </summary>
        public struct ShieldInputs
        {
            public Double PipeOD;
            public String Size;
            public Double Thickness1;
            public Double Length1;
            public Double Angle1;
            public Double Angle2;
            public Double Width1;
            public Double Width2;
            public Double Thickness2;
            public Double Length2;
            public Double Angle3;
            public Double Angle4;
            public Double Width3;
            public Double Width4;
            /// <summary>
            /// This field is lowercase thickness3. C# names are case-sensitive, so writing
            /// Thickness3 against this struct does not compile.
            /// </summary>
            public Double thickness3;
            public Double Angle5;
            public Double Height1;
            public Double Length3;
            public Int32 Multi1Qty;
            public Double Multi1LocateBy;
            public Double Multi1Location;
            public Double Diameter1;
            public Double Offset1;
        }
        /// <summary>
        /// Four embedded LineInputs with six coordinates each, plus four angles, so a copy moves
        /// twenty-eight Doubles. A default instance has all four lines collapsed to the origin.
        /// </summary>
        public struct ShieldLineInputs
        {
            public LineInputs SideLine1;
            public LineInputs SideLine2;
            public LineInputs SideLine3;
            public LineInputs SideLine4;
            public Double Angle1;
            public Double Angle2;
            public Double Angle3;
            public Double Angle4;
        }
        /// <summary>
        /// HasExtension is a Boolean, while ExtensionType and Continous are Doubles. The three
        /// Section strings name the steel section and are null when unset.
        /// </summary>
        public struct ShoeInputs
        {
            public Double ShoeType;
            public Double ShoeHeight;
            public Double ShoeWidth;
            public Double SlopeAngle;
            public Double ShoeLength;
            public Double ShoeThickness1;
            public Double ShoeThickness2;
            public Double TopPlateThickness;
            public Double TopPlateLength;
            public Double TopPlateHeight;
            public Double TopPlateOffset;
            public Double TopPlateGap;
            public Double ShoeSpacing;
            public Double LegLowerSpacing;
            public String SectionName;
            public String SectionType;
            public String SectionStandard;
            /// <summary>
            /// A Boolean field defaults to false, so a new ShoeInputs reads as having no extension
            /// until this is set to true.
            /// </summary>
            public Boolean HasExtension;
            public Double ExtensionType;
            public Double VerticalPlateLength;
            public Double HorizontalPlateLength;
            public Double LegHeight;
            public Double Continous;
            public Double ExtensionPlateAxialOffset;
            public Double SteelCpoint;
            public Double SteelAngle;
            public Double ShoeSpacingFrm;
        }
        /// <summary>
        /// Six plates indexed 1 to 6, each with a Width, Height and Thickness and an X, Y and Z
        /// position under the same index, plus PipeDia and ShoeHeight shared by all of them. The
        /// six positions are independent fields, so moving one plate leaves the others unchanged.
        /// </summary>
        public struct SlidePlateInputs
        {
            public Double Width1;
            public Double Width2;
            public Double Width3;
            public Double Width4;
            public Double Width5;
            public Double Width6;
            public Double Height1;
            public Double Height2;
            public Double Height3;
            public Double Height4;
            public Double Height5;
            public Double Height6;
            public Double Thickness1;
            public Double Thickness2;
            public Double Thickness3;
            public Double Thickness4;
            public Double Thickness5;
            public Double Thickness6;
            public Double XPl1;
            public Double XPl2;
            public Double XPl3;
            public Double XPl4;
            public Double XPl5;
            public Double XPl6;
            public Double YPl1;
            public Double YPl2;
            public Double YPl3;
            public Double YPl4;
            public Double YPl5;
            public Double YPl6;
            public Double ZPl1;
            public Double ZPl2;
            public Double ZPl3;
            public Double ZPl4;
            public Double ZPl5;
            public Double ZPl6;
            public Double PipeDia;
            public Double ShoeHeight;
        }        
        /// <summary>
        /// Repeats one field set for the top, middle and bottom levels: an Int32 attachment
        /// selector with a shape name, a connection selector with a shape name, orientations for
        /// attachments 1 and 2, rotations for connections 1 and 2, and offset definitions. These
        /// are followed by length, steel section, stiffener and Multi fields.
        /// </summary>
        public struct SpreaderBeamInputs
        {
            public Double Diameter1;
            public Double ShoeHeight;
            public Int32 TopPlacementType;
            public Int32 BotPlacementType;
            public Int32 TopAtt;
            public String TopShape;
            public Int32 MiddleAtt;
            public String MiddleShape;
            public Int32 BottomAtt;
            public String BottomShape;
            public Int32 TopCon;
            public String TopConShape;
            public Int32 MiddleCon;
            public String MidConShape;
            public Int32 BottomCon;
            public String BotConShape;
            public Int32 TopOffsetDef;
            public Double TopOff1;
            public Double TopOff2;
            public Int32 BotOffsetDef;
            public Double BottomOff1;
            public Double BottomOff2;
            public Int32 MiddleOffsetDef;
            public Double MiddleOff;
            public Int32 TopAtt1Orient;
            public Int32 MidAtt1Orient;
            public Int32 BotAtt1Orient;
            public Int32 TopAtt2Orient;
            public Int32 MidAtt2Orient;
            public Int32 BotAtt2Orient;
            public Int32 TopCon1Rot;
            public Int32 TopCon2Rot;
            public Int32 MidCon1Rot;
            public Int32 MidCon2Rot;
            public Int32 BotCon1Rot;
            public Int32 BotCon2Rot;
            public Double Length;
            public String SteelName;
            public String SteelType;
            public String SteelStandard;
            public Double SteelAngle;
            /// <summary>
            /// SteelCpoint is an Int32 here but a Double in ShoeInputs, DummyLegShapeInputs and
            /// StanchionShapeInputs. A Double value needs an explicit cast before it can be stored
            /// in this field.
            /// </summary>
            public Int32 SteelCpoint;
            public String Stiffener;
            public Double Multi1Qty;
            public Double Multi1LocateBy;
            public Double Multi1Location;
            public String SpreaderBeamEndPlate;
            public Double EndPlateVerticalOffset;
        }
        /// <summary>
        /// Matches DummyLegShapeInputs field for field in shape, size, steel and bolt data, except
        /// that it names two plate shapes, plate1Shape and plate2Shape, and has no diameter field.
        /// </summary>
        public struct StanchionShapeInputs
        {
            public Double stanShape;
            public Double stanHeight;
            public Double stanWidth;
            public Double stanDepth;
            public String steelName;
            public String steelType;
            public String steelStandard;
            public Double steelAngle;
            public Double steelCpoint;
            public string plate1Shape;
            public string plate2Shape;
            public Double includeBolts;
            public Double pinDia;
            public Double pinLen;
            public BoltRowInputs BoltRow1;
        }          
        /// <summary>
        /// Offsets along three axes followed by rotations about three axes. A default instance
        /// leaves the port at its reference position with no rotation.
        /// </summary>
        public struct StandardPortInputs
        {
            public Double XOffset;
            public Double YOffset;
            public Double ZOffset;
            public Double Rotx;
            public Double Roty;
            public Double Rotz;
        }       
        /// <summary>
        /// Starts with identifying strings (standard, type, name, description, part number), then
        /// weight and general section dimensions. After those come groups of properties prefixed
        /// B2B_, HSS_, HSSR_, HSSC_, FB_ and AB_. Nothing here ties one group to another, and unset
        /// groups stay at zero.
        /// </summary>
        public struct SteelMember
        {
            public String sectionStandard;
            public String sectionType;
            public String sectionName;
            public String sectionDescription;
            public String partNumber;
            public Double unitWeight;
            public Double depth;
            public Double width;
            public Double webThickness;
            public Double webDepth;
            public Double flangeThickness;
            public Double flangeWidth;
            public Double centroidX;
            public Double centroidY;
            public Int32 B2B_Config;
            public Double B2B_Spacing;
            public Double B2B_SingleFlangeWidth;
            public Double HSS_NominalWallThickness;
            public Double HSS_DesignWallThickness;
            public Double HSSR_RatioWidthperThickness;
            public Double HSSR_RatioHeightperThickness;
            public Double HSSC_OuterDiameter;
            public Double HSSC_RatioDepthPerThickness;
            public Double FB_FlangeGage;
            public Double FB_WebGage;
            public Double AB_LongSideGage;
            public Double AB_LongSideGage1;
            public Double AB_LongSideGage2;
            public Double AB_ShortSideGage;
            public Double AB_ShortSideGage1;
            public Double AB_ShortSideGage2;
        }
        /// <summary>
        /// StrapOneSided is an Int32, while the UBoltOneSided field of UBoltInputs is a Double. The
        /// two need different handling when compared or copied.
        /// </summary>
        public struct StrapInputs
        {
            public Double StrapWidthInside;
            public Double StrapHeightInside;
            public Double StrapThickness;
            public Double StrapStockWidth;
            public Double StrapFlatSpot;
            public Double StrapTopGap;
            public Double StrapWidthWings;
            public Int32 StrapOneSided;
            public Double StrapSplitGap;
            public Double StrapSplitExtension;
        }
        /// <summary>
        /// Carries six NutInputs shapes, a location given by loc1X, loc1Y and loc1Z, and
        /// direction1. stretchShape and rodEndType are the two Int32 selectors.
        /// </summary>
        public struct StrutAInputs
        {
            public Double length;
            public Int32 stretchShape;
            public Int32 rodEndType;
            public Double thickness1;
            public Double length1;
            public Double diameter1;
            public Double gap1;
            public Double angle1;
            public NutInputs shape1;
            public NutInputs shape2;
            public NutInputs shape3;
            public NutInputs shape4;
            public NutInputs shape5;
            public NutInputs shape6;
            public Double loc1X;
            public Double loc1Y;
            public Double loc1Z;
            public Double direction1;
        }
        /// <summary>
        /// A smaller counterpart of StrutAInputs with the same length, end type, thickness,
        /// length1, diameter and gap fields. It has one embedded Nut and no stretch shape, angle,
        /// location or direction.
        /// </summary>
        public struct StrutBInputs
        {
            public Double length;
            public Int32 rodEndType;
            public Double thickness1;
            public Double length1;
            public Double diameter1;
            public Double gap1;
            public NutInputs Nut;
        }
        /// <summary>
        /// A flat Double record with numbered widths, heights, diameters and thicknesses, plus a
        /// rod diameter and RodTakeOut, PipeOD, one gap and one pin.
        /// </summary>
        public struct SwivelInputs
        {
            public Double RodDiameter;
            public Double RodTakeOut;
            public Double PipeOD;
            public Double Width1;
            public Double Width2;
            public Double Width3;
            public Double Thickness1;
            public Double Height1;
            public Double Diameter1;
            public Double Gap1;
            public Double Width4;
            public Double Height2;
            public Double Diameter2;
            public Double Thickness2;
            public Double Pin1Diameter;
            public Double Pin1Length;
            public Double Height3;
        }         
        /// <summary>
        /// Two openings, the second plate's size and one diameter, with the nut embedded by value
        /// as Nut.
        /// </summary>
        public struct TurnbuckleInputs
        {
            public Double Opening1;
            public Double Length2;
            public Double Width2;
            public Double Thickness2;
            public Double Opening2;
            public Double Diameter1;
            public NutInputs Nut;
        }
        /// <summary>
        /// Embedded in YokeClampInputs as UBolt. Every field is a Double, including UBoltOneSided.
        /// </summary>
        public struct UBoltInputs
        {
            public Double UBoltWidth;
            public Double UBoltCenterToEnd;
            public Double UBoltRodDia;
            public Double UBoltDia2;
            public Double UBoltDia2Start;
            public Double UBoltFlatSpot;
            public Double UBoltTopGap;
            public Double UBoltOneSided;
        }         
        /// <summary>
        /// Holds corner groups only for TL and TR, each with an Int32 type and Double X, Y and
        /// radius. These are spelled TLCornerRadius and TRCornerRadius rather than the Rad used in
        /// PlateInputs.
        /// </summary>
        public struct WBABoltInputs
        {
            public Double Gap1;
            public Double Thickness1;
            public Double Height1;
            public Double Width1;
            public Double Offset1;
            public Double Width2;
            public Double Length2;
            public Double Thickness2;
            public Double Offset2;
            public Double Gap2;
            public Double Width3;
            public Double Length3;
            public Double Thickness3;
            public Double Offset3;
            public Double Pin1Diameter;
            public Double Pin1Length;
            public Double Height2;
            public Int32 TLCornerType;
            public Double TLCornerX;
            public Double TLCornerY;
            public Double TLCornerRadius;
            public Int32 TRCornerType;
            public Double TRCornerX;
            public Double TRCornerY;
            public Double TRCornerRadius;
        }
        /// <summary>
        /// WBAHoleConfig, SimpShapeType and ShapeType are Int32 selectors, and the rest are Double
        /// offsets, gaps and numbered plate sizes.
        /// </summary>
        public struct WBAHoleInputs
        {
            public Int32 WBAHoleConfig;
            public Double Offset1;
            public Double Gap1;
            public Double Thickness1;
            public Double Height1;
            public Double Width1;
            public Double Offset2;
            public Double Width2;
            public Double Length1;
            public Double Thickness2;
            public Double Width3;
            public Double Length2;
            public Double Thickness3;
            public Double Width4;
            public Double Length3;
            public Double Thickness4;
            public Double Offset3;
            public Int32 SimpShapeType;
            public Double Width5;
            public Double Thickness5;
            public Int32 ShapeType;
        }
        /// <summary>
        /// Embeds a UBoltInputs, four NutInputs and a StrapInputs, all by value, next to its
        /// numbered heights, lengths and widths. PinOrLug and Orientation are selector values
        /// stored as Doubles, as are the Multi quantities.
        /// </summary>
        public struct YokeClampInputs
        {
            public Double Diameter1;
            public Double PinOrLug;
            public Double Orientation;
            public Double RodTakeOut;
            public Double Height3;
            public Double Height4;
            public Double Height5;
            public Double Height6;
            public Double Length3;
            public Double Length4;
            public Double Length5;
            public Double Length6;
            public Double Length7;
            public Double Width3;
            public Double Width4;
            public Double Pin1Diameter;
            public Double Pin1Length;
            public Double Gap1;
            public Double Height1;
            public Double Width1;
            public Double Length1;
            public Double Height2;
            public Double Width2;
            public Double Length2;
            public Double Multi1Qty;
            public Double Multi1LocateBy;
            public Double Multi1Location;
            public Double Multi2Qty;
            public Double Multi2LocateBy;
            public Double Multi2Location;
            /// <summary>
            /// UBolt and Strap are whole nested records. To change one field on an element in a
            /// collection or on a value returned from a method, read the yoke into a local variable
            /// first, change it, then store it back.
            /// </summary>
            public UBoltInputs UBolt;
            public NutInputs Nut1;
            public NutInputs Nut2;
            public NutInputs Nut3;
            public NutInputs Nut4;
            public StrapInputs Strap;
            public Double Height7;
            public Double TopBlockWidth;
        }
	}
	
}
