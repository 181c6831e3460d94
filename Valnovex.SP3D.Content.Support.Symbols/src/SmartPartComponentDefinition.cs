using System;
using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using System.Collections.ObjectModel;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Cached Local Variables
        /// <summary>
        /// These fields are static, so every instance of the class shares them and they keep their
        /// values between calls. The table-name strings start empty, and the other fields start at
        /// their type defaults: null for the string and the collections, zero for the doubles.
        /// </summary>
        static string previousSizeTableName = string.Empty;
        static string previousTravelTableName = string.Empty;
        static string previousLoadTableName = string.Empty;
        static string previousSize;
        static double previousTotalTravel;
        static double previousLoad;
        static ReadOnlyCollection<PropertyValue> sizeAttributes;
        static ReadOnlyCollection<PropertyValue> travelAttributes;
        static ReadOnlyCollection<PropertyValue> loadAttributes;
        static ReadOnlyCollection<BusinessObject> loadParts;
        static ReadOnlyCollection<BusinessObject> travelParts;
        static ReadOnlyCollection<BusinessObject> sizeParts;
        
        #endregion

        #region Mid_Port Rotation Region

        /// <summary>
        /// Calculates Rotation along x or y or z axes for the Hole Placement points
        /// </summary>
        /// <param name="myPort"></param>
        /// <param name="xAxis"></param>
        /// <param name="zAxis"></param> 
        public void HoleRotatePort(HolePortInputs myPort, Vector xAxis, Vector zAxis)
        {

            // Only one rotation is ever applied. Rotx wins whenever it is non-zero, Roty is used
            // only when Rotx is zero, and Rotz only when both are zero. Angles go straight into
            // Math.Sin and Math.Cos, so they are in radians.
            try
            {
                if (myPort.Rotx != 0)
                {
                    xAxis.Set(1, 0, 0);
                    // The divisor is cos²+sin², which equals 1, so zAxis is effectively (0, sin
                    // Rotx, cos Rotx) and xAxis stays on X. Example: Rotx = π/2 gives zAxis ≈ (0,
                    // 1, 0).
                    zAxis.Set(0, (Math.Sin(myPort.Rotx) / (Math.Cos(myPort.Rotx) * Math.Cos(myPort.Rotx) + Math.Sin(myPort.Rotx) * Math.Sin(myPort.Rotx))), (Math.Cos(myPort.Rotx) / (Math.Cos(myPort.Rotx) * Math.Cos(myPort.Rotx) + Math.Sin(myPort.Rotx) * Math.Sin(myPort.Rotx))));
                }
                else if (myPort.Roty != 0 && myPort.Rotx ==0)
                {
                    // The divisor again equals 1. xAxis becomes (cos Roty, 0, sin Roty), and zAxis
                    // uses the angle plus π/2, which comes to (−sin Roty, 0, cos Roty). Example:
                    // Roty = π/2 gives xAxis ≈ (0, 0, 1) and zAxis ≈ (−1, 0, 0).
                    xAxis.Set((Math.Cos(myPort.Roty) / (Math.Cos(myPort.Roty) * Math.Cos(myPort.Roty) + Math.Sin(myPort.Roty) * Math.Sin(myPort.Roty))), 0, (Math.Sin(myPort.Roty) / (Math.Cos(myPort.Roty) * Math.Cos(myPort.Roty) + Math.Sin(myPort.Roty) * Math.Sin(myPort.Roty))));
                    zAxis.Set((Math.Cos(Math.PI / 2 + myPort.Roty) / (Math.Cos(Math.PI / 2 + myPort.Roty) * Math.Cos(Math.PI / 2 + myPort.Roty) + Math.Sin(Math.PI / 2 + myPort.Roty) * Math.Sin(Math.PI / 2 + myPort.Roty))), 0, (Math.Sin(Math.PI / 2 + myPort.Roty) / (Math.Cos(Math.PI / 2 + myPort.Roty) * Math.Cos(Math.PI / 2 + myPort.Roty) + Math.Sin(Math.PI / 2 + myPort.Roty) * Math.Sin(Math.PI / 2 + myPort.Roty))));
                }
                else if (myPort.Rotz != 0 && myPort.Rotx == 0 && myPort.Roty == 0)
                {
                    // This is a rotation in the XY plane: xAxis = (cos Rotz, sin Rotz, 0) and Z is
                    // unchanged. Example: Rotz = π/2 gives xAxis ≈ (0, 1, 0).
                    xAxis.Set((Math.Cos(myPort.Rotz) / (Math.Cos(myPort.Rotz) * Math.Cos(myPort.Rotz) + Math.Sin(myPort.Rotz) * Math.Sin(myPort.Rotz))), (Math.Sin(myPort.Rotz) / (Math.Cos(myPort.Rotz) * Math.Cos(myPort.Rotz) + Math.Sin(myPort.Rotz) * Math.Sin(myPort.Rotz))), 0);
                    zAxis.Set(0, 0, 1);
                }
                else
                {
                    // When all three angles are exactly zero, the axes are reset to the unrotated
                    // X and Z.
                    xAxis.Set(1, 0, 0);
                    zAxis.Set(0, 0, 1);
                }                
            }
            catch
            {
                // The method returns nothing. Its result lives only in the two Vector arguments it
                // sets. If an exception occurs, they may keep whatever values were set before it.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(365, "Error in HoleRotatePort"));
            }
        }


        /// <summary>
        /// Calculates Rotation along x or y or z axes for the standard Ports
        /// </summary>
        /// <param name="myPort"></param>
        /// <param name="xAxis"></param>
        /// <param name="zAxis"></param> 
        public void RotatePort(StandardPortInputs myPort, Vector xAxis, Vector zAxis)
        {

            // This method follows the same precedence and formulas as HoleRotatePort, but for
            // StandardPortInputs. A change to one usually belongs in both.
            try
            {
                if (myPort.Rotx != 0)
                {
                    xAxis.Set( 1,  0, 0);
                    zAxis.Set( 0, (Math.Sin(myPort.Rotx) / (Math.Cos(myPort.Rotx) * Math.Cos(myPort.Rotx) + Math.Sin(myPort.Rotx) * Math.Sin(myPort.Rotx))), (Math.Cos(myPort.Rotx) / (Math.Cos(myPort.Rotx) * Math.Cos(myPort.Rotx) + Math.Sin(myPort.Rotx) * Math.Sin(myPort.Rotx))));
                }
                else if (myPort.Roty != 0 && myPort.Rotx == 0)
                {
                    xAxis.Set((Math.Cos(myPort.Roty) / (Math.Cos(myPort.Roty) * Math.Cos(myPort.Roty) + Math.Sin(myPort.Roty) * Math.Sin(myPort.Roty))), 0, (Math.Sin(myPort.Roty) / (Math.Cos(myPort.Roty) * Math.Cos(myPort.Roty) + Math.Sin(myPort.Roty) * Math.Sin(myPort.Roty))));
                    zAxis.Set((Math.Cos(Math.PI / 2 + myPort.Roty) / (Math.Cos(Math.PI / 2 + myPort.Roty) * Math.Cos(Math.PI / 2 + myPort.Roty) + Math.Sin(Math.PI / 2 + myPort.Roty) * Math.Sin(Math.PI / 2 + myPort.Roty))), 0, (Math.Sin(Math.PI / 2 + myPort.Roty) / (Math.Cos(Math.PI / 2 + myPort.Roty) * Math.Cos(Math.PI / 2 + myPort.Roty) + Math.Sin(Math.PI / 2 + myPort.Roty) * Math.Sin(Math.PI / 2 + myPort.Roty))));
                }
                else if (myPort.Rotz != 0 && myPort.Rotx == 0 && myPort.Roty == 0)
                {
                    xAxis.Set((Math.Cos(myPort.Rotz) / (Math.Cos(myPort.Rotz) * Math.Cos(myPort.Rotz) + Math.Sin(myPort.Rotz) * Math.Sin(myPort.Rotz))), (Math.Sin(myPort.Rotz) / (Math.Cos(myPort.Rotz) * Math.Cos(myPort.Rotz) + Math.Sin(myPort.Rotz) * Math.Sin(myPort.Rotz))), 0);
                    zAxis.Set(0, 0, 1);
                }
                else
                {
                    xAxis.Set(1, 0, 0);
                    zAxis.Set(0, 0, 1);
                }
                 

            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(364, "Error in RotatePort"));
            }
        }

        #endregion

       
        #region Pipe Clamp Region

        /// <summary>
        /// Loads Input Data for Route Ports
        /// </summary>
        /// <param name="startIndex"></param> 
        public RoutePortInputs LoadRoutePortData(int startIndex)
        {
            // Reads five consecutive inputs starting at startIndex, in the order
            // AddRoutePortInputs registers them. Example: startIndex 10 reads diameter at 10,
            // offset from the centre line at 11, offset along it at 12, rotation at 13 and
            // plate-length flag at 14.
            RoutePortInputs myPort = new RoutePortInputs();

            try
            {
                myPort.RPDiameter = GetDoubleInputValue(startIndex);
                myPort.RPOffsetfromPipeCL = GetDoubleInputValue(++startIndex);
                myPort.RPOffsetAlongPipeCL = GetDoubleInputValue(++startIndex);
                myPort.RPRotationAroundPipe = GetDoubleInputValue(++startIndex);
                // The double input is cast to int, which truncates toward zero, so 1.9 becomes 1.
                myPort.RPAdjustPlateLength = (int)GetDoubleInputValue(++startIndex);
                // The X, Y and Z offsets are not inputs. They always start at zero here.
                myPort.XOffset = 0;
                myPort.YOffset = 0;
                myPort.ZOffset = 0;
                startIndex++;
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(361, "Error in LoadRoutePortData"));
            }
            // If a read failed, the record is returned partly filled, with the unread fields at
            // their defaults.
            return myPort;
        }


        /// <summary>
        /// Adding RoutePort Inputs
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <param name="additionalInputs"></param>
        public void AddRoutePortInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Registers five double inputs at startIndex through startIndex+4, each with
                // default 0. Their order must match the reads in LoadRoutePortData.
                additionalInputs.Add(new InputDouble(startIndex, "RPDiameter", "RPDiameter", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "RPOffsetfromPipeCL", "RPOffsetfromPipeCL", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "RPOffsetalongPipe", "RPOffsetalongPipe", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "RPRotationAroundPipe", "RPRotationAroundPipe", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "RPAdjustPlateLength", "RPAdjustPlateLength", 0,false));
                startIndex++;
                
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(362, "Error in adding RoutePort inputs"));
            }
            // endIndex is one past the last route input. Example: startIndex 10 registers 10–14
            // and returns 15.
            endIndex = startIndex;
        }

        /// <summary>
        /// Adding RoutePort Outputs
        /// </summary>
        /// <param name="aspectName"></param>
        /// <param name="additionalOutputs"></param>
        public void AddRoutePortOutputs(string aspectName, List<OutputDefinition> additionalOutputs)          
        {
            try
            {
                // Adds a single output named Route, whatever aspectName is passed.
                additionalOutputs.Add(new OutputDefinition("Route", "Route"));
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(371, "Error in adding RoutePort outputs"));
            }
        }

        #endregion


        #region Hole Port Region
        /// <summary>
        /// Loads Input Data for Hole Ports
        /// </summary>
        public HolePortInputs[] LoadHolePortData(int startIndex, int numberOfHolePorts)
        {
            // A negative count makes this allocation throw before the try block, so that error
            // reaches the caller instead of the to-do list. A count of zero returns an empty
            // array.
            HolePortInputs[] holePoints = new HolePortInputs[numberOfHolePorts];

            try
            {
                // Each hole uses a stride of six indexes. Five values are read, and the sixth slot
                // is skipped by the two increments below. Example: startIndex 20 reads 20–24 for
                // the first hole and starts the second hole at 26.
                for (int i = 0; i < numberOfHolePorts; i++)
                {
                    holePoints[i].Rotx = GetDoubleInputValue(startIndex);
                    holePoints[i].Roty = GetDoubleInputValue(++startIndex);
                    holePoints[i].Rotz = GetDoubleInputValue(++startIndex);
                    holePoints[i].PosX = GetDoubleInputValue(++startIndex);
                    holePoints[i].PosY = GetDoubleInputValue(++startIndex);
                    startIndex++;
                    // Size is not read from the inputs. It is set to 0 for every hole.
                    holePoints[i].Size = 0;
                    startIndex++;
                }
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(360, "Error in LoadHolePortData"));
            }
            // If an exception occurs partway through, holes after the failing one keep their
            // default field values.
            return holePoints;
        }

        #endregion
      
        #region Pin Region
        /// <summary>
        /// Registers pin diameter, pin length, cotter diameter, cotter length and cotter offset at
        /// startIndex through startIndex+4, each with default 0.0.
        /// </summary>
        public void AddPinInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Pin1Diameter", "Pin1Diameter",0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Pin1Length", "Pin1Length",0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "CotterDia", "CotterDia",0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "CotterLength", "CotterLength",0.0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "CotterOffset", "CotterOffset",0.0, false));
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(90, "Error in adding Pin inputs"));
            }
            // No final increment is made here, so endIndex is the index of the last pin input, not
            // one past it. Example: startIndex 5 registers 5–9 and returns 9.
            endIndex = startIndex;
        }

        /// <summary>
        /// Adds three outputs: the pin and two cotter pins.
        /// </summary>
        public void AddPinOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("PinPin", "PinPin"));
                additionalOutputs.Add(new OutputDefinition("PinCotterPin1", "PinCotterPin1"));
                additionalOutputs.Add(new OutputDefinition("PinCotterPin2", "PinCotterPin2"));               
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(91, "Error in adding Pin outputs"));
            }
        }

        /// <summary>
        /// Reads the five pin inputs in the order AddPinInputs registers them.
        /// </summary>
        public PinInputs LoadPinData(int startIndex)
        {
            PinInputs pinInputs = new PinInputs();

            try
            {
                // Each of the first four values must be positive. The first non-positive one sets
                // its error and returns at once, leaving the later fields at zero.
                pinInputs.PinDiameter = GetDoubleInputValue(startIndex);
                if (pinInputs.PinDiameter <= 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(18, "Pin Diameter value should not be less than or equal to zero"));
                    // Example: a diameter of 0 returns immediately, so the length and cotter
                    // values are never read.
                    return pinInputs;
                }
                pinInputs.PinLength = GetDoubleInputValue(++startIndex);
                if (pinInputs.PinLength <= 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(20, "Pin Length value should not be less than or equal to zero"));
                    return pinInputs;
                }
                
                pinInputs.CotterDiameter = GetDoubleInputValue(++startIndex);
                if (pinInputs.CotterDiameter <= 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(19, "Cotter Diameter value should not be less than or equal to zero"));
                    return pinInputs;
                }
                pinInputs.CotterLength = GetDoubleInputValue(++startIndex);
                if (pinInputs.CotterLength <= 0)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(21, "Cotter Length value should not be less than or equal to zero"));
                    return pinInputs;
                }
                // Only the cotter offset is read without a check, so it may be zero or negative.
                pinInputs.CotterOffset = GetDoubleInputValue(++startIndex);                
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(22, "Error in Loading Pin Data"));
            }
            return pinInputs;
        }
        #endregion
        #region Nut Region
        public void AddNutInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                // Registers shape type with default 1, then two widths and a length with default
                // 0.
                additionalInputs.Add(new InputDouble(startIndex, "Shape1Type", "Shape1Type", 1,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Shape1Width1", "Shape1Width1", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Shape1Width2", "Shape1Width2", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Shape1Length", "Shape1Length", 0,false));            
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(11, "Error in adding Nut inputs"));
            }
            // As with the pin block, endIndex is the last nut index, startIndex+3, not one past
            // it.
            endIndex = startIndex;
        }

        /// <summary>
        /// Adds one output, named Nut.
        /// </summary>
        public void AddNutOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("Nut", "Nut"));
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(12, "Error in AddNutOutputs."));
            }
        }

        /// <summary>
        /// Reads the four nut inputs in the order AddNutInputs registers them.
        /// </summary>
        public NutInputs LoadNutData(int startIndex)
        {
            NutInputs nutInputs = new NutInputs();

            try
            {
                // The cast truncates toward zero, so 2.7 becomes 2 and −0.5 becomes 0.
                nutInputs.ShapeType =(int) GetDoubleInputValue(startIndex);
                // −1 is mapped to 0 before the range check, so it is accepted as shape 0.
                if (nutInputs.ShapeType == -1)
                    nutInputs.ShapeType = 0;
                // Any other value outside 0–3 sets an error and returns before the widths and
                // length are read.
                if (nutInputs.ShapeType < 0 || nutInputs.ShapeType > 3)
                {
                    base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(14, "ShapeType code list value should be between 0 and 3"));
                    return nutInputs;
                }
                nutInputs.ShapeWidth1 = GetDoubleInputValue(++startIndex);
                nutInputs.ShapeWidth2 = GetDoubleInputValue(++startIndex);
                nutInputs.ShapeLength = GetDoubleInputValue(++startIndex);

            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(10, "Error in loading Nut data"));
            }
            return nutInputs;
        }
        #endregion
        #region TurnBuckle Region

        /// <summary>
        /// Registers six turnbuckle inputs at startIndex through startIndex+5. The nut block
        /// follows at startIndex+6.
        /// </summary>
        public void AddTurnbuckleInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Opening1", "Opening1", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Opening2", "Opening2", 0,false));
                additionalInputs.Add(new InputDouble(++startIndex, "Diameter1", "Diameter1", 0, false));
                // endIndex comes from AddNutInputs. Example: startIndex 0 puts the turnbuckle
                // values at 0–5 and the nut at 6–9, and returns 9.
                AddNutInputs(++startIndex, out endIndex, additionalInputs);                
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(88, "Error in adding Turnbuckle inputs"));
                // The out parameter must be assigned on every path. If an exception occurs, it is
                // set to the index reached when the error happened.
                endIndex = startIndex;
            }
        }

        /// <summary>
        /// Adds five outputs: two side blocks, the centre tube and two nuts.
        /// </summary>
        public void AddTurnbuckleOutputs(List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("TurnbuckleSideBlock1", "TurnbuckleSideBlock1"));
                additionalOutputs.Add(new OutputDefinition("TurnbuckleSideBlock2", "TurnbuckleSideBlock2"));
                additionalOutputs.Add(new OutputDefinition("TurnbuckleCenterTube", "TurnbuckleCenterTube"));
                additionalOutputs.Add(new OutputDefinition("TurnbuckleNut1", "TurnbuckleNut1"));
                additionalOutputs.Add(new OutputDefinition("TurnbuckleNut2", "TurnbuckleNut2"));
            }
            catch
            {
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(89, "Error in AddTurnbuckleOutputs"));
            }
        }

       

        /// <summary>
        /// Reads the six turnbuckle values, then the nested nut, in the order AddTurnbuckleInputs
        /// registers them.
        /// </summary>
        public TurnbuckleInputs LoadTurnbuckleData(int startIndex)
        {
            TurnbuckleInputs turnbuckleInputs = new TurnbuckleInputs();

            try
            {

                turnbuckleInputs.Opening1 = GetDoubleInputValue(startIndex);
                turnbuckleInputs.Length2 = GetDoubleInputValue(++startIndex);
                turnbuckleInputs.Width2 = GetDoubleInputValue(++startIndex);
                turnbuckleInputs.Thickness2 = GetDoubleInputValue(++startIndex);
                turnbuckleInputs.Opening2 = GetDoubleInputValue(++startIndex);
                turnbuckleInputs.Diameter1 = GetDoubleInputValue(++startIndex);
                // The nut starts at the seventh index. LoadNutData catches and reports its own
                // errors, so a bad nut value still returns the turnbuckle with a partly filled
                // Nut.
                turnbuckleInputs.Nut = LoadNutData(++startIndex);
                return turnbuckleInputs;
            }
            catch
            {
                // Fields not read before the exception keep their defaults in the returned record.
                base.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(31, "Error in loading Turnbuckle data"));
                return turnbuckleInputs;
            }

        }
        #endregion
    }
}
