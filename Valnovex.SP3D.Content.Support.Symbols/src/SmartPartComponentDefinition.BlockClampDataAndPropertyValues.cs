using System.Collections.Generic;
using System.Text;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region BlockClamp

        /// <summary>
        /// Appends nine fixed outputs, all named BlockClamp with distinct descriptions, then four
        /// bolt outputs whose name and description are the same built string.
        /// </summary>
        public void AddBlockClampOutputs(string aspectName, List<OutputDefinition> additionalOutputs)
        {
            try
            {
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "TopPlate"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "BotPlate"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "MiddleTop"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "MiddleBot"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "BasePlate"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "Stanchion"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "ChannelClip1"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "ChannelClip2"));
                additionalOutputs.Add(new OutputDefinition("BlockClamp", "ThreadedConnection"));
                // i runs 1 to 2 and j runs 0 to 1, and concatenation writes the integers as
                // digits, giving BlockClampBolt10, BlockClampBolt11, BlockClampBolt20 and
                // BlockClampBolt21 in that order.
                for (int i = 1; i <= 2; i++)
                {
                    for (int j = 0; j <= 1; j++)
                        additionalOutputs.Add(new OutputDefinition("BlockClampBolt" + i + j, "BlockClampBolt" + i + j));
                }
            }
            catch
            {
                // Outputs added before a failure stay in the caller's list; only the first error
                // message is stored.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(151, "Error in adding BlockClamp outputs"));
            }
        }


        /// <summary>
        /// Reads 41 consecutive inputs starting at startIndex into one BlockClampInputs, so
        /// startIndex 5 fills Diameter1 from input 5 and Width8 from input 45.
        /// </summary>
        public BlockClampInputs LoadBlockClampData(int startIndex)
        {
            BlockClampInputs blockClampInputs = new BlockClampInputs();
            try
            {
                blockClampInputs.Diameter1 = GetDoubleInputValue(startIndex);
                // Pre-increment advances the index before each read, so the order of these lines
                // must match the symbol's input order exactly; inserting, removing or moving a
                // line shifts every later field onto the wrong input.
                blockClampInputs.Diameter2 = GetDoubleInputValue(++startIndex);
                blockClampInputs.RodTakeOut = GetDoubleInputValue(++startIndex);
                blockClampInputs.Thickness1 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Length1 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width1 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Thickness2 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Length2 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width2 = GetDoubleInputValue(++startIndex);
                // The inputs at offsets 9 and 10 from the start are read as shape names; every
                // other input, including quantities and ShapeType, is read as a double.
                blockClampInputs.MidPlateBotShape = GetStringInputValue(++startIndex);
                blockClampInputs.MidPlateTopShape = GetStringInputValue(++startIndex);
                blockClampInputs.Thickness3 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Length3 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width3 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Thickness4 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Length4 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width4 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Thickness5 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Length5 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width5 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width6 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Pin1Length = GetDoubleInputValue(++startIndex);
                blockClampInputs.Pin1Diameter = GetDoubleInputValue(++startIndex);
                blockClampInputs.Height1 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Height2 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Height3 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Offset1 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Offset2 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Offset3 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Offset4 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi1Qty = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi1LocateBy = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi1Location = GetDoubleInputValue(++startIndex);
                blockClampInputs.Offset5 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi2Qty = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi2LocateBy = GetDoubleInputValue(++startIndex);
                blockClampInputs.Multi2Location = GetDoubleInputValue(++startIndex);
                blockClampInputs.ShapeType = GetDoubleInputValue(++startIndex);
                blockClampInputs.Thickness6 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width7 = GetDoubleInputValue(++startIndex);
                blockClampInputs.Width8 = GetDoubleInputValue(++startIndex);
                return blockClampInputs;
            }
            catch
            {
                // Fields read before the exception keep their values and the rest keep their
                // defaults, so a partly filled object is returned.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(149, "Error in LoadBlockClampData"));
                return blockClampInputs;
            }
        }
        #endregion

        #region Plate Helper

        /// <summary>
        /// Looks up a catalog object by name and copies its plate size, four corner definitions and
        /// curved-end values into a new PlateInputs.
        /// </summary>
        public PlateInputs LoadPlateDataByQuery(string refShapeName)
        {
            PlateInputs stru = new PlateInputs();
            try
            {
                // An empty name, "No Value" or null skips the catalog entirely and returns
                // PlateInputs with its default field values.
                if (refShapeName != string.Empty && refShapeName != "No Value" && refShapeName != null)
                {
                    // The catalog is taken from the active site's active plant at the moment of
                    // the call.
                    Catalog activeCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject bo = activeCatalog.GetNamedObject(refShapeName);

                    // Each helper catches its own errors and writes 0, so a missing interface or
                    // property zeroes only that field and the remaining reads still run; the outer
                    // catch sees only failures outside the helpers, such as the catalog lookup.
                    GetDoublePropertyValue(bo, "IJUAhsWidth1", "Width1", ref stru.width1);
                    GetDoublePropertyValue(bo, "IJUAhsLength1", "Length1", ref stru.length1);
                    GetDoublePropertyValue(bo, "IJUAhsThickness1", "Thickness1", ref stru.thickness1);
                    // Each corner's type is read as an integer codelist value, while its X, Y and
                    // radius are doubles from the same interface.
                    GetCodeListValue(bo, "IJUAhsTLCorner", "TLCornerType", ref stru.tlCornerType);
                    GetDoublePropertyValue(bo, "IJUAhsTLCorner", "TLCornerX", ref stru.tlCornerX);
                    GetDoublePropertyValue(bo, "IJUAhsTLCorner", "TLCornerY", ref stru.tlCornerY);
                    GetDoublePropertyValue(bo, "IJUAhsTLCorner", "TLCornerRadius", ref stru.tlCornerRad);
                    GetCodeListValue(bo, "IJUAhsTRCorner", "TRCornerType", ref stru.trCornerType);
                    GetDoublePropertyValue(bo, "IJUAhsTRCorner", "TRCornerX", ref stru.trCornerX);
                    GetDoublePropertyValue(bo, "IJUAhsTRCorner", "TRCornerY", ref stru.trCornerY);
                    GetDoublePropertyValue(bo, "IJUAhsTRCorner", "TRCornerRadius", ref stru.trCornerRad);
                    GetCodeListValue(bo, "IJUAhsBLCorner", "BLCornerType", ref stru.blCornerType);
                    GetDoublePropertyValue(bo, "IJUAhsBLCorner", "BLCornerX", ref stru.blCornerX);
                    GetDoublePropertyValue(bo, "IJUAhsBLCorner", "BLCornerY", ref stru.blCornerY);
                    GetDoublePropertyValue(bo, "IJUAhsBLCorner", "BLCornerRadius", ref stru.blCornerRad);
                    GetCodeListValue(bo, "IJUAhsBRCorner", "BRCornerType", ref stru.brCornerType);
                    GetDoublePropertyValue(bo, "IJUAhsBRCorner", "BRCornerX", ref stru.brCornerX);
                    GetDoublePropertyValue(bo, "IJUAhsBRCorner", "BRCornerY", ref stru.brCornerY);
                    GetDoublePropertyValue(bo, "IJUAhsBRCorner", "BRCornerRadius", ref stru.brCornerRad);
                    GetDoublePropertyValue(bo, "IJUAhsCurvedEnd", "CurvedEndRad", ref stru.curvedEndRad);
                    GetDoublePropertyValue(bo, "IJUAhsCurvedEnd", "CurvedEndX", ref stru.curvedEndX);
                    GetDoublePropertyValue(bo, "IJUAhsCurvedEnd", "CurvedEndY", ref stru.curvedEndY);

                }
                return stru;
            }
            catch
            {
                // As in the other loaders, only the first error is kept, and the partly filled
                // structure is still returned.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(152, "Error in LoadPlateDataByQuery"));
                return stru;
            }
        }

        #endregion

        #region Reference Data Query

        /// <summary>
        /// Casts the property to PropertyValueDouble and reads PropValue.Value; a property of
        /// another type, a missing property or an empty value throws inside the try, so a stored
        /// zero and a failed read both leave 0.
        /// </summary>
        public static void GetDoublePropertyValue(BusinessObject part, string interfaceName, string propertyName, ref double propertyValue)
        {
            try
            {
                propertyValue = (double)((PropertyValueDouble)part.GetPropertyValue(interfaceName, propertyName)).PropValue.Value;
            }
            catch
            {
                propertyValue = 0;
            }

        }
        /// <summary>
        /// Works like GetDoublePropertyValue but casts to PropertyValueCodelist and returns its
        /// integer value; any failure also yields 0.
        /// </summary>
        public static void GetCodeListValue(BusinessObject part, string interfaceName, string propertyName, ref int propertyValue)
        {
            try
            {
                propertyValue = ((PropertyValueCodelist)part.GetPropertyValue(interfaceName, propertyName)).PropValue;
            }
            catch
            {
                propertyValue = 0;
            }

        }

        #endregion
    }
}
