namespace Valnovex.SP3D.Content.Support.Symbols
{
	using Valnovex.SP3D.Support.Middle;
	using System.Collections.Generic;
    using System.Text;
	using Valnovex.SP3D.Common.Middle;
	using Valnovex.SP3D.Common.Middle.Services;

	public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
	{

        /// <summary>
        /// Appends 22 plate inputs at indices startIndex through startIndex+21 and sets endIndex to
        /// startIndex+22, the first free index for the next block. For example, startIndex 5 fills
        /// 5 to 26 and returns endIndex 27. The four corner types default to 1 and every other
        /// input defaults to 0.
        /// </summary>
        public void AddPlateInputs(int startIndex, out int endIndex, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
        {
            try
            {
                // The first input uses startIndex as given, and each later one advances it with
                // startIndex += 1, so the indices stay contiguous with no gaps.
                additionalInputs.Add(new InputDouble(startIndex, "Width1", "Width1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length1", "Length1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness1", "Thickness1", 0, false));
                // Each corner has a group of four inputs (type, X, Y, radius), in the order
                // top-left, top-right, bottom-left, bottom-right; LoadPlateData reads them in
                // exactly this order.
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerType", "TLCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerX", "TLCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerY", "TLCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerRadius", "TLCornerRadius", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerType", "TRCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerX", "TRCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerY", "TRCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerRadius", "TRCornerRadius", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BLCornerType", "BLCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BLCornerX", "BLCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BLCornerY", "BLCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BLCornerRadius", "BLCornerRadius", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BRCornerType", "BRCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BRCornerX", "BRCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BRCornerY", "BRCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "BRCornerRadius", "BRCornerRadius", 0, false));
                // The three curved-end values form the last block; LoadPlateData reaches them only
                // when all four corner types pass validation.
                additionalInputs.Add(new InputDouble(startIndex += 1, "CurvedEndRad", "CurvedEndRad", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "CurvedEndX", "CurvedEndX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "CurvedEndY", "CurvedEndY", 0, false));
                // Here startIndex holds the index of the last added input, so it is advanced once
                // to make endIndex the next unused index rather than an occupied one.
                startIndex = startIndex + 1;
                endIndex = startIndex;
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(80, "Error in adding Plate inputs"));
                endIndex = startIndex;


            }
        }
        /// <summary>
        /// Adds a single output definition for the plate body, with Plate as both its name and its
        /// second argument.
        /// </summary>
        public void AddPlateOutputs(string aspectName, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("Plate", "Plate"));
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(81, "Error in AddPlateOutputs."));
            }
        }


        /// <summary>
        /// Reads six doubles per standard port in the order AddStandardPortInputs registered them:
        /// X, Y and Z offsets, then X, Y and Z rotations. Port i (counted from 0) reads indices
        /// startIndex+6i through startIndex+6i+5. With startIndex 10 and two ports, port 0 reads 10
        /// to 15 and port 1 reads 16 to 21. A count of zero yields an empty array.
        /// </summary>
        public StandardPortInputs[] LoadStandardPortData(int startIndex, int numberOfStandardPorts)
        {
            StandardPortInputs[] stdPortInputs = new StandardPortInputs[numberOfStandardPorts];
            try
            {
                for (int i = 0; i < numberOfStandardPorts; i++)
                {
                    stdPortInputs[i].XOffset = this.GetDoubleInputValue(startIndex);
                    stdPortInputs[i].YOffset = this.GetDoubleInputValue(startIndex += 1);
                    stdPortInputs[i].ZOffset = this.GetDoubleInputValue(startIndex += 1);
                    stdPortInputs[i].Rotx = this.GetDoubleInputValue(startIndex += 1);
                    stdPortInputs[i].Roty = this.GetDoubleInputValue(startIndex += 1);
                    stdPortInputs[i].Rotz = this.GetDoubleInputValue(startIndex += 1);

                    // Steps past the Rotz value so the next port begins at the following index;
                    // without this step, consecutive ports would share one index.
                    startIndex = startIndex + 1;
                }
            }
            catch
            {
                // If a read fails midway, the error is recorded and the array is still returned,
                // with the ports already read filled in and the remaining entries untouched.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(366, "Error in LoadStandardPortData"));
            }
            return stdPortInputs;
        }

		/// <summary>
		/// Add the multiple standard port inputs
		/// </summary>
		public void AddStandardPortInputs(int startIndex, int numberOfStandardPorts, out int endIndex, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
		{
			// Registers six inputs per port, named P1xOffset through P1Rotz for port 1, P2xOffset
			// onward for port 2, and so on, numbering from 1. endIndex becomes startIndex plus six
			// times the port count; for three ports starting at 40, the inputs use 40 to 57 and
			// endIndex is 58. With zero ports nothing is added and endIndex equals startIndex.
			try
			{
				for (int portNumber = 1; portNumber <= numberOfStandardPorts; portNumber++)
				{
					additionalInputs.Add(new InputDouble(startIndex, "P" + portNumber + "xOffset", "P" + portNumber + "xOffset", 0, false));
					additionalInputs.Add(new InputDouble(startIndex += 1, "P" + portNumber + "yOffset", "P" + portNumber + "yOffset", 0, false));
					additionalInputs.Add(new InputDouble(startIndex += 1, "P" + portNumber + "zOffset", "P" + portNumber + "zOffset", 0, false));
					additionalInputs.Add(new InputDouble(startIndex += 1, "P" + portNumber + "Rotx", "P" + portNumber + "Rotx", 0, false));
					additionalInputs.Add(new InputDouble(startIndex += 1, "P" + portNumber + "Roty", "P" + portNumber + "Roty", 0, false));
					additionalInputs.Add(new InputDouble(startIndex += 1, "P" + portNumber + "Rotz", "P" + portNumber + "Rotz", 0, false));
					// Moves past the Rotz input so the next port's xOffset gets a fresh index.
					startIndex = startIndex + 1;
				}
			}
			catch
			{
				this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(367, "Error in adding StandardPort inputs"));
			}
			// Assigned after the try/catch so endIndex is set on both paths; after a failure it
			// holds the index reached when the exception occurred.
			endIndex = startIndex;
		}


		/// <summary>
		/// Add the multiple standard port outputs
		/// </summary>
		public void AddStandardPortOutputs(string aspectName, int numberOfStandardPorts, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
		{
			// Adds one output per port, named Port1 through PortN to match the P1 to PN numbering
			// of the inputs; zero ports adds nothing.
			try
			{
				for (int portNumber = 1; portNumber <= numberOfStandardPorts; portNumber++)
					additionalOutputs.Add(new OutputDefinition("Port" + portNumber, "Port" + portNumber));
			}
			catch
			{
				this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(368, "Error in adding StandardPort outputs"));
			}
		}



        /// <summary>
        /// Add the multiple Hole ports input  description
        /// </summary>
        public void AddHolePortInputs(int startIndex, int numberOfHolePorts, out int endIndex, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
        {
            // Registers six inputs per hole port, named HP1Rotx through HP1Size: the X, Y and Z
            // rotations first, then PosX, PosY and Size. Unlike standard ports, the rotations come
            // first and there is no Z position. Each hole port takes six consecutive indices, so
            // endIndex ends at startIndex plus six times numberOfHolePorts.
            try
            {
                for (int portNumber = 1; portNumber <= numberOfHolePorts; portNumber++)
                {
                    additionalInputs.Add(new InputDouble(startIndex, "HP" + portNumber + "Rotx", "HP" + portNumber + "Rotx", 0, false));
                    additionalInputs.Add(new InputDouble(startIndex += 1, "HP" + portNumber + "Roty", "HP" + portNumber + "Roty", 0, false));
                    additionalInputs.Add(new InputDouble(startIndex += 1, "HP" + portNumber + "Rotz", "HP" + portNumber + "Rotz", 0, false));
                    additionalInputs.Add(new InputDouble(startIndex += 1, "HP" + portNumber + "PosX", "HP" + portNumber + "PosX", 0, false));
                    additionalInputs.Add(new InputDouble(startIndex += 1, "HP" + portNumber + "PosY", "HP" + portNumber + "PosY", 0, false));
                    additionalInputs.Add(new InputDouble(startIndex += 1, "HP" + portNumber + "Size", "HP" + portNumber + "Size", 0, false));
                    // Advances past the Size input so the next hole port starts on a new index.
                    startIndex = startIndex + 1;
                }
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(369, "Error in adding HolePort inputs"));
            }
            // Assigned after the try/catch so the out parameter is set even when adding inputs
            // throws.
            endIndex = startIndex;
        }




        /// <summary>
        /// Add the multiple Hole ports output description
        /// </summary>
        public void AddHolePortOutputs(string aspectName, int numberOfHolePorts, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            // Adds outputs Hole1 through HoleN, one per hole port, numbered from 1 like the HP
            // inputs.
            try
            {
                for (int portNumber = 1; portNumber <= numberOfHolePorts; portNumber++)
                    additionalOutputs.Add(new OutputDefinition("Hole" + portNumber, "Hole" + portNumber));
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(370, "Error in adding HolePort outputs"));
            }
        }


        public PlateInputs LoadPlateData(int startIndex)
        {
            PlateInputs out_PlateInput = new PlateInputs();
            try
            {
                out_PlateInput.width1 = this.GetDoubleInputValue(startIndex);

                // Zero is rejected as well as negatives, so each of the three plate dimensions
                // must have a real size.
                if (out_PlateInput.width1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(136, "Width1 value should not be less than or equal to zero"));
                    return out_PlateInput;
                }

                out_PlateInput.length1 = this.GetDoubleInputValue(startIndex += 1);

                if (out_PlateInput.length1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(144, "Length1 value should not be less than or equal to zero"));
                    return out_PlateInput;
                }

                out_PlateInput.thickness1 = this.GetDoubleInputValue(startIndex += 1);

                if (out_PlateInput.thickness1 <= 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(108, "Thickness1 value should not be less than or equal to zero"));
                    return out_PlateInput;
                }

                // The int cast truncates toward zero, so 2.9 becomes 2 and -0.5 becomes 0. A
                // stored -1 is then treated as 0 before the 0 to 7 range check.
                out_PlateInput.tlCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_PlateInput.tlCornerType == -1)
                    out_PlateInput.tlCornerType = 0;
                if ((out_PlateInput.tlCornerType < 0) || (out_PlateInput.tlCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(38, "TLCornerType code list value should be between 0 and 7"));
                    return out_PlateInput;
                }

                // Corner X, Y and radius are read without any range check, so any double,
                // including a negative one, passes through.
                out_PlateInput.tlCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.tlCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.tlCornerRad = this.GetDoubleInputValue(startIndex += 1);
                // The top-right corner type gets the same truncation, -1 mapping and 0 to 7 check
                // as the top-left one, with its own message number.
                out_PlateInput.trCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_PlateInput.trCornerType == -1)
                    out_PlateInput.trCornerType = 0;
                if ((out_PlateInput.trCornerType < 0) || (out_PlateInput.trCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(39, "TRCornerType code list value should be between 0 and 7"));
                    return out_PlateInput;
                }

                out_PlateInput.trCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.trCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.trCornerRad = this.GetDoubleInputValue(startIndex += 1);
                // The bottom-left and bottom-right corner types repeat that check; a failure here
                // leaves the later corner and curved-end fields at their defaults.
                out_PlateInput.blCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_PlateInput.blCornerType == -1)
                    out_PlateInput.blCornerType = 0;
                if ((out_PlateInput.blCornerType < 0) || (out_PlateInput.blCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(57, "BLCornerType code list value should be between 0 and 7"));
                    return out_PlateInput;
                }

                out_PlateInput.blCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.blCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.blCornerRad = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.brCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_PlateInput.brCornerType == -1)
                    out_PlateInput.brCornerType = 0;
                if ((out_PlateInput.brCornerType < 0) || (out_PlateInput.brCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(58, "BRCornerType code list value should be between 0 and 7"));
                    return out_PlateInput;
                }

                out_PlateInput.brCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.brCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.brCornerRad = this.GetDoubleInputValue(startIndex += 1);
                // The curved-end values are read last and are not validated.
                out_PlateInput.curvedEndRad = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.curvedEndX = this.GetDoubleInputValue(startIndex += 1);
                out_PlateInput.curvedEndY = this.GetDoubleInputValue(startIndex += 1);
            }
            catch
            {
                // An exception during any read is recorded as a plate loading error, and the
                // partly filled object is still returned below.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(59, "Error in loading Plate data"));
            }

            return out_PlateInput;
        }
        /// <summary>
        /// Appends 25 inputs: 17 bolt dimensions (gaps, thicknesses, heights, widths, lengths,
        /// offsets, and the pin diameter and length), followed by the top-left and top-right corner
        /// groups of type, X, Y and radius. endIndex becomes startIndex plus 25, so startIndex 0
        /// fills 0 to 24 and returns 25. LoadWBABoltData reads the same indices in the same order.
        /// </summary>
        public void AddWBABoltInputs(int startIndex, out int endIndex, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
        {
            try
            {
                additionalInputs.Add(new InputDouble(startIndex, "Gap1", "Gap1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness1", "Thickness1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Height1", "Height1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Width1", "Width1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Offset1", "Offset1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Width2", "Width2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length2", "Length2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness2", "Thickness2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Offset2", "Offset2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Gap2", "Gap2", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Width3", "Width3", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length3", "Length3", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness3", "Thickness3", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Offset3", "Offset3", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Pin1Diameter", "Pin1Diameter", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Pin1Length", "Pin1Length", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Height2", "Height2", 0, false));

                // Only the two top corners are registered here, each with its type defaulting to
                // 1; unlike the plate, this block has no bottom-corner or curved-end inputs.
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerType", "TLCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerX", "TLCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerY", "TLCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TLCornerRadius", "TLCornerRadius", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerType", "TRCornerType", 1, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerX", "TRCornerX", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerY", "TRCornerY", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "TRCornerRadius", "TRCornerRadius", 0, false));

                // Steps past TRCornerRadius so endIndex is the first index not taken by this
                // block.
                startIndex = startIndex + 1;
                endIndex = startIndex;
            }
            catch
            {
                // As in AddPlateInputs, endIndex reports how far startIndex got before the
                // exception.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(82, "Error in adding WBABolt inputs"));
                endIndex = startIndex;
            }
        }

        /// <summary>
        /// Adds five output definitions, each pairing a WBABolt-prefixed name with a short second
        /// argument: TOP, SIDE1, SIDE2, PIN and TOP2.
        /// </summary>
        public void AddWBABoltOutputs(string aspectName, System.Collections.Generic.List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("WBABoltTOP", "TOP"));
                additionalOutputs.Add(new OutputDefinition("WBABoltSIDE1", "SIDE1"));
                additionalOutputs.Add(new OutputDefinition("WBABoltSIDE2", "SIDE2"));
                additionalOutputs.Add(new OutputDefinition("WBABoltPIN", "PIN"));
                additionalOutputs.Add(new OutputDefinition("WBABoltTOP2", "TOP2"));
            }
            catch
            {
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(83, "Error in adding WBABolt outputs"));
            }
        }

        public WBABoltInputs LoadWBABoltData(int startIndex)
        {
            WBABoltInputs out_WBABoltInput = new WBABoltInputs();

            try
            {
                out_WBABoltInput.Gap1 = this.GetDoubleInputValue(startIndex);
                if (out_WBABoltInput.Gap1 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(34, "Gap1 value should not be less than zero"));
                    return out_WBABoltInput;
                }
                out_WBABoltInput.Thickness1 = this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.Thickness1 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(35, "Thickness1 value should not be less than zero"));
                    return out_WBABoltInput;
                }
                out_WBABoltInput.Height1 = this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.Height1 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(36, "Height1 value should not be less than zero"));
                    return out_WBABoltInput;
                }
                out_WBABoltInput.Width1 = this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.Width1 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(37, "Width1 value should not be less than zero"));
                    return out_WBABoltInput;
                }
                out_WBABoltInput.Offset1 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Width2 = this.GetDoubleInputValue(startIndex += 1);

                // This is a warning rather than an error: the method does not return, so the
                // remaining values are still read.
                if (out_WBABoltInput.Width2 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Warning, SmartPartLocalizer.GetString(46, "Width2 value should not be less than zero"));

                }
                out_WBABoltInput.Length2 = this.GetDoubleInputValue(startIndex += 1);

                if(out_WBABoltInput.Length2 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Warning, SmartPartLocalizer.GetString(45, "Length2 value should not be less than zero"));

                }
                out_WBABoltInput.Thickness2 = this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.Thickness2 < 0)
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Warning, SmartPartLocalizer.GetString(47, "Thickness2 value should not be less than zero"));

                }
                // Offset2 through Height2 are read without any checks; negative or zero values
                // pass straight into the result.
                out_WBABoltInput.Offset2 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Gap2 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Width3 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Length3 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Thickness3 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Offset3 = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Pin1Diameter = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Pin1Length = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.Height2 = this.GetDoubleInputValue(startIndex += 1);

                // Corner types are handled as in the plate loader: the cast truncates, -1 becomes
                // 0, and anything outside 0 to 7 ends loading with the same message numbers, 38
                // and 39, that LoadPlateData uses.
                out_WBABoltInput.TLCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.TLCornerType == -1)
                    out_WBABoltInput.TLCornerType = 0;
                if ((out_WBABoltInput.TLCornerType < 0) || (out_WBABoltInput.TLCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(38, "TLCornerType code list value should be between 0 and 7"));
                    return out_WBABoltInput;
                }

                out_WBABoltInput.TLCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.TLCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.TLCornerRadius = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.TRCornerType = (int)this.GetDoubleInputValue(startIndex += 1);
                if (out_WBABoltInput.TRCornerType == -1)
                    out_WBABoltInput.TRCornerType = 0;
                if ((out_WBABoltInput.TRCornerType < 0) || (out_WBABoltInput.TRCornerType > 7))
                {
                    this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(39, "TRCornerType code list value should be between 0 and 7"));
                    return out_WBABoltInput;
                }

                out_WBABoltInput.TRCornerX = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.TRCornerY = this.GetDoubleInputValue(startIndex += 1);
                out_WBABoltInput.TRCornerRadius = this.GetDoubleInputValue(startIndex += 1);


                // The success path returns from inside the try block; every exit returns the same
                // object, filled as far as loading got.
                return out_WBABoltInput;
            }
            catch
            {
                // Any exception while reading is reported as a WBABolt loading error, and the
                // fields read before it keep their values.
                this.ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.Error, SmartPartLocalizer.GetString(32, "Error in loading WBABolt data"));
                return out_WBABoltInput;
            }
        }

		
	}
}
