using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.Structure.Middle.Services;
namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Method to load the constant attribute data
        /// </summary>
        public ConstantInputs LoadConstantData (string sizeTableName, string travelTableName, string loadTableName, string size, double totalTravel, double load)
        {
            // The result starts as a fresh ConstantInputs. Any field that no attribute matches
            // keeps its default, and this partly filled value is still returned when the catch
            // below runs.
            ConstantInputs constantInputs = new ConstantInputs();
            try
            {
                // The three attribute sets live in fields so later calls can reuse them. On the
                // first call all three queries run. After that, each set is fetched again only
                // when one of the inputs passed to its own query differs from the value saved at
                // the end of the previous successful call.
                if (isFirstTime)
                {
                    // The load set depends only on the load table name and the load value, so it
                    // is the set most often reused from the cache.
                    loadAttributes = GetConstantLoadAttributes(loadTableName, load);
                    travelAttributes = GetConstantTravelRowAttributes(travelTableName, size, totalTravel, load);
                    sizeAttributes = GetConstantSizeRowProperties(sizeTableName, size, load);
                    // The flag is cleared only after all three queries have returned. If one of
                    // them throws, control jumps to the catch and the next call takes this
                    // first-time path again.
                    isFirstTime = false;
                }
                else
                {
                    // A false result from HgrCompareDoubleService.cmpdbl counts as a changed
                    // value. For example, passing a new load with the same tables queries all
                    // three sets again, because load feeds every query. Changing only size queries
                    // the travel and size sets again and keeps the cached load attributes.
                    if (!previousLoadTableName.Equals(loadTableName) || !HgrCompareDoubleService.cmpdbl(load, previousLoad))
                        loadAttributes = GetConstantLoadAttributes(loadTableName, load);
                    // Travel rows depend on the travel table, load, total travel and size, so a
                    // change in any one of those four leads to a fresh travel query.
                    if (!previousTravelTableName.Equals(travelTableName) || !HgrCompareDoubleService.cmpdbl(load, previousLoad) ||!HgrCompareDoubleService.cmpdbl(totalTravel, previousTotalTravel) ||  !size.Equals(previousSize))
                        travelAttributes = GetConstantTravelRowAttributes(travelTableName, size, totalTravel, load);
                    // Size rows depend on the size table, size and load. A change in total travel
                    // alone leaves this set cached.
                    if (!previousSizeTableName.Equals(sizeTableName) || !size.Equals(previousSize)||!HgrCompareDoubleService.cmpdbl(load, previousLoad))
                        sizeAttributes = GetConstantSizeRowProperties(sizeTableName, size, load);
                }
                // On each pass of the loop below, attributes points at one of the three cached
                // sets.
                ReadOnlyCollection<PropertyValue> attributes = null;
                // Each shape name gets its own variable, starting empty. GetStringPropertyValue
                // keeps the empty value when the property holds null, so the shape loader then
                // receives "" for that shape and returns default data.
                string strPropertyValue = string.Empty;
                string strPropertyValue2 = string.Empty;
                string strPropertyValue3 = string.Empty;
                string strPropertyValue4 = string.Empty;
                string strPropertyValue5 = string.Empty;
                string strPropertyValue6 = string.Empty;
                string strPropertyValue7 = string.Empty;
                string strPropertyValue8 = string.Empty;
                string strPropertyValue9 = string.Empty;
                string strPropertyValue10 = string.Empty;
                string strPropertyValue11 = string.Empty;
                string strPropertyValue12 = string.Empty;
                string strPropertyValue13 = string.Empty;
                string strPropertyValue14 = string.Empty;
                string strPropertyValue15 = string.Empty;
                string strPropertyValue16 = string.Empty;
                string strPropertyValue17 = string.Empty;
                string strPropertyValue18 = string.Empty;
                string strPropertyValue19 = string.Empty;
                string strPropertyValue20 = string.Empty;
                string strPropertyValue21 = string.Empty;
                string strPropertyValue22 = string.Empty;
                string propertyFullDescription = string.Empty;
                // The passes run load, travel and size in that order. When the same property
                // appears in more than one set, the later set overwrites the earlier one, so a
                // Length read from the size table replaces a Length read from the load table.
                for(int iChildCount=1;iChildCount<=3;iChildCount++)
                {
                    if (iChildCount == 1)
                        attributes = loadAttributes;
                    else if (iChildCount == 2)
                        attributes = travelAttributes;
                    else if (iChildCount == 3)
                        attributes = sizeAttributes;
                    // A null set adds nothing and the loop moves on to the next set.
                    if (null != attributes)
                    {
                        foreach (PropertyValue occurrenceAttributeInfo in attributes)
                        {
                            // Attributes with an empty property name are skipped, because no key
                            // can be built for them.
                            if (!string.IsNullOrEmpty(occurrenceAttributeInfo.PropertyInfo.Name))
                            {
                                // The key joins the interface name and the property name with a
                                // colon. For example, interface IJUAhsLength with property Length
                                // gives "IJUAhsLength:Length". Keys that match no case are
                                // ignored.
                                propertyFullDescription = occurrenceAttributeInfo.PropertyInfo.InterfaceInfo.Name + ":" + occurrenceAttributeInfo.PropertyInfo.Name;
                                switch (propertyFullDescription)
                                {
                                    case "IJUAhsLength:Length":
                                        // Each double case writes straight into its ConstantInputs
                                        // field through ref. If the value cannot be read as a
                                        // double, the field keeps what it already held: zero, or a
                                        // value copied from an earlier set.
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.length);
                                        break;
                                    case "IJUAhsLength2:Length2":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.length2);
                                        break;
                                    case "IJUAhsOffset1:Offset1":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset1);
                                        break;
                                    case "IJUAhsOffset2:Offset2":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset2);
                                        break;
                                    case "IJUAhsOffset3:Offset3":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset3);
                                        break;
                                    case "IJUAhsOffset4:Offset4":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset4);
                                        break;
                                    case "IJUAhsOffset5:Offset5":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset5);
                                        break;
                                    case "IJUAhsOffset6:Offset6":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.offset6);
                                        break;
                                    case "IJUAhsPlate1Offset:Plate1Offset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.plate1Offset);
                                        break;
                                    case "IJUAhsPlate2Offset:Plate2Offset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.plate2Offset);
                                        break;
                                    case "IJUAhsPlate3Offset:Plate3Offset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.plate3Offset);
                                        break;
                                    case "IJUAhsPlate4Offset:Plate4Offset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.plate4Offset);
                                        break;
                                    case "IJUAhsFrameOffset:FrameOffset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.frameOffset);
                                        break;
                                    case "IJUAhsLever2Offset:Lever2Offset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.lever2Offset);
                                        break;
                                    case "IJUAhsCaseCLOffset:CaseCLOffset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.caseCLOffset);
                                        break;
                                    case "IJUAhsPivotOffset:PivotOffset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.pivotOffset);
                                        break;
                                    case "IJUAhsTopOffset:TopOffset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.topOffset);
                                        break;
                                    case "IJUAhsTopSpacing:TopSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.topSpacing);
                                        break;
                                    case "IJUAhsFrameSpacing:FrameSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.frameSpacing);
                                        break;
                                    case "IJUAhsUpThSpacing:UpThrustSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.upThrustSpacing);
                                        break;
                                    case "IJUAhsLeverSpacing:LeverSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.leverSpacing);
                                        break;
                                    case "IJUAhsGussetSpacing:GussetSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.gussetSpacing);
                                        break;
                                    case "IJUAhsColumnSpacing:ColumnSpacing":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.columnSpacing);
                                        break;
                                    case "IJUAhsAngleHigh:AngleHigh":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.angleHigh);
                                        break;
                                    case "IJUAhsAngleLow:AngleLow":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.angleLow);
                                        break;
                                    case "IJUAhsRodTakeOutHigh:RodTakeOutHigh":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.rodTakeOutHigh);
                                        break;
                                    case "IJUAhsRodTakeOutLow:RodTakeOutLow":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.rodTakeOutLow);
                                        break;
                                    case "IJUAhsRodDiameter:RodDiameter":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.rodDiameter);
                                        break;
                                    case "IJUAhsHoleDiameter:HoleDiameter":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.holeDiameter);
                                        break;
                                    case "IJUAhsGap1:Gap1":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.gap1);
                                        break;
                                    case "IJUAhsGap2:Gap2":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.gap2);
                                        break;
                                    case "IJUAhsLugHoleOffset:LugHoleOffset":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.lugHoleOffset);
                                        break;
                                    case "IJUAhsCCMin:CCMin":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.cCMin);
                                        break;
                                    case "IJUAhsCCMax:CCMax":
                                        GetDoublePropertyValue(occurrenceAttributeInfo, ref constantInputs.cCMax);
                                        break;
                                    #region Plates
                                    // The shape cases read a catalog object name and then load
                                    // that object's dimensions into a nested structure of
                                    // ConstantInputs. The shape is loaded again each time its key
                                    // appears in a later set.
                                    case "IJUAhsPlate1Shape:Plate1Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue);
                                        constantInputs.plate1 = LoadPlateDataByQuery(strPropertyValue);
                                        break;
                                    case "IJUAhsPlate2Shape:Plate2Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue2);
                                        constantInputs.plate2 = LoadPlateDataByQuery(strPropertyValue2);
                                        break;
                                    case "IJUAhsPlate3Shape:Plate3Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue3);
                                        constantInputs.plate3 = LoadPlateDataByQuery(strPropertyValue3);
                                        break;
                                    case "IJUAhsPlate4Shape:Plate4Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue4);
                                        constantInputs.plate4 = LoadPlateDataByQuery(strPropertyValue4);
                                        break;
                                    #endregion
                                    #region Casing
                                    case "IJUAhsCasingShape:CasingShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue5);
                                        // Casing, column end and nut all go through
                                        // LoadNutDataByQuery, each with the same second argument,
                                        // 1.
                                        constantInputs.casing = LoadNutDataByQuery(strPropertyValue5, 1);
                                        break;
                                    #endregion Casing
                                    #region Frame
                                    case "IJUAhsFrameShape:FrameShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue6);
                                        constantInputs.frame = LoadPlateDataByQuery(strPropertyValue6);
                                        break;
                                    #endregion
                                    #region UThrust
                                    case "IJUAhsUpThShape:UpThrustShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue7);
                                        constantInputs.upThrustPlate = LoadPlateDataByQuery(strPropertyValue7);
                                        break;
                                    #endregion
                                    #region Lever
                                    case "IJUAhsLeverShape:LeverShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue8);
                                        constantInputs.lever = LoadPlateDataByQuery(strPropertyValue8);
                                        break;
                                    #endregion
                                    #region EarPlate
                                    case "IJUAhsEarPlateShape:EarPlateShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue9);
                                        constantInputs.earPlate = LoadPlateDataByQuery(strPropertyValue9);
                                        break;
                                    #endregion
                                    #region PivotPin
                                    case "IJUAhsPivotPinShape:PivotPinShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue10);
                                        // Pin shapes go through LoadPinDataByQuery below. It
                                        // returns an all-default PinInputs when the name is empty,
                                        // "No Value" or null.
                                        constantInputs.pivotPin = LoadPinDataByQuery(strPropertyValue10);
                                        break;
                                    #endregion
                                    #region Gusset
                                    case "IJUAhsGussetShape:GussetShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue11);
                                        constantInputs.gussetPlate = LoadPlateDataByQuery(strPropertyValue11);
                                        break;
                                    #endregion
                                    #region ColumnPin
                                    case "IJUAhsColumnPinShape:ColumnPinShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue12);
                                        constantInputs.columnPin = LoadPinDataByQuery(strPropertyValue12);
                                        break;
                                    #endregion
                                    #region Column
                                    case "IJUAhsColumnShape:ColumnShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue13);
                                        constantInputs.column = LoadRodDataByQuery(strPropertyValue13);
                                        break;
                                    #endregion
                                    #region ColumnEnd
                                    case "IJUAhsColumnEndShape:ColumnEndShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue14);
                                        constantInputs.columnEnd = LoadNutDataByQuery(strPropertyValue14, 1);
                                        break;
                                    #endregion
                                    #region Clevis
                                    case "IJUAhsClevisShape:ClevisShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue15);
                                        // The clevis shape goes through LoadClevisDataByQuery
                                        // below, which follows the same rule for blank names.
                                        constantInputs.clevis = LoadClevisDataByQuery(strPropertyValue15);
                                        break;
                                    #endregion
                                    #region Turnbuckle
                                    case "IJUAhsTurnbuckleShape:TurnbuckleShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue16);
                                        constantInputs.turnbuckle = LoadTurnbuckleDataByQuery(strPropertyValue16);
                                        break;
                                    #endregion
                                    #region ColumnPlate
                                    case "IJUAhsColumnPlateShape:ColumnPlateShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue17);
                                        constantInputs.columnPlate = LoadPlateDataByQuery(strPropertyValue17);
                                        break;
                                    #endregion
                                    #region Nut
                                    case "IJUAhsNutShape:NutShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue18);
                                        constantInputs.nut = LoadNutDataByQuery(strPropertyValue18, 1);
                                        break;
                                    #endregion
                                    #region Lug
                                    case "IJUAhsLugShape:LugShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue19);
                                        constantInputs.lug = LoadPlateDataByQuery(strPropertyValue19);
                                        break;
                                    case "IJUAhsLug2Shape:Lug2Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue20);
                                        constantInputs.lug2 = LoadPlateDataByQuery(strPropertyValue20);
                                        break;
                                    #endregion
                                    #region Pin
                                    case "IJUAhsPinShape:PinShape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue21);
                                        constantInputs.pin = LoadPinDataByQuery(strPropertyValue21);
                                        break;
                                    case "IJUAhsPin2Shape:Pin2Shape":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref strPropertyValue22);
                                        constantInputs.pin2 = LoadPinDataByQuery(strPropertyValue22);
                                        break;
                                    #endregion
                                    #region Attachments
                                    case "IJUAhsTopAttachment:TopAttachment":
                                        // Attachment names are stored as raw strings, with no
                                        // catalog lookup.
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref constantInputs.topAttachment);
                                        break;
                                    case "IJUAhsStructAttachment:StructAttachment":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref constantInputs.structAttachment);
                                        break;
                                    #endregion
                                    case "IJUAhsSteelStandard:SteelStandard":
                                        // The steel standard is a codelist, and its integer code
                                        // is stored as text, so code 3 becomes "3". This cast is
                                        // not inside a helper's try. A property of another type
                                        // therefore throws into the outer catch, which ends the
                                        // whole load: later attributes are not read, and the
                                        // previous-input fields below are not updated.
                                        constantInputs.steel.sectionStandard = Convert.ToString((((PropertyValueCodelist)occurrenceAttributeInfo)).PropValue);
                                        break;
                                    case "IJUAhsSectionType:SectionType":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref constantInputs.steel.sectionType);
                                        break;
                                    case "IJUAhsSecName:SecName":
                                        GetStringPropertyValue(occurrenceAttributeInfo, ref constantInputs.steel.sectionName);
                                        break;
                                }
                            }
                        }
                    }                    
                }
                // These values are saved only after all three sets have been processed without an
                // exception. The next call compares against them to decide which queries to
                // repeat.
                previousLoad = load;
                previousLoadTableName = loadTableName;
                previousSize = size;
                previousSizeTableName = sizeTableName;
                previousTotalTravel = totalTravel;
                previousTravelTableName = travelTableName;
            }
            catch
            {
                // Only the first error message is kept. A message already set by another method
                // stays visible instead of being replaced.
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(400, "Error in LoadConstantData Method."));
                }
            }
            return constantInputs;
        }
        /// <summary>
        /// This method returns the Pin data by Query.
        /// </summary>
        /// <param name="refShapeName"></param>		
        /// <returns>Returns the Pin data by Query</returns>
        public PinInputs LoadPinDataByQuery(string refShapeName)
        {
            // Every field starts at its default, so a blank name or a failed lookup gives back a
            // zeroed pin.
            PinInputs pin = new PinInputs();
            try
            {
                // An empty string, the "No Value" placeholder and null all mean that no shape is
                // assigned. In those cases no catalog lookup is made.
                if(refShapeName != "" && refShapeName != "No Value" && refShapeName != null)
                {
                    // The shape is looked up by name in the active plant's catalog. Any exception
                    // while fetching the object or its properties goes to the catch below, and the
                    // pin comes back with whatever fields were copied before the failure.
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject refShape = catalog.GetNamedObject(refShapeName);               
                    ReadOnlyCollection<PropertyValue> refShapeAttributes = refShape.GetAllProperties();
                    string propertyFullDescription = string.Empty;
                    foreach (PropertyValue occurrenceAttributeInfo in refShapeAttributes)
                    {
                        if (!string.IsNullOrEmpty(occurrenceAttributeInfo.PropertyInfo.Name))
                        {
                            propertyFullDescription = occurrenceAttributeInfo.PropertyInfo.InterfaceInfo.Name + ":" + occurrenceAttributeInfo.PropertyInfo.Name;
                            // Pin diameter and length come from the IJUAhsPin1 interface, and the
                            // three cotter dimensions from IJUAhsCotter1. All other properties of
                            // the shape are ignored.
                            switch (propertyFullDescription)
                            {
                                case "IJUAhsPin1:Pin1Diameter":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref pin.PinDiameter);
                                    break;
                                case "IJUAhsPin1:Pin1Length":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref pin.PinLength);
                                    break;
                                case "IJUAhsCotter1:CotterDia":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref pin.CotterDiameter);
                                    break;
                                case "IJUAhsCotter1:CotterLength":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref pin.CotterLength);
                                    break;
                                case "IJUAhsCotter1:CotterOffset":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref pin.CotterOffset);
                                    break;
                            }
                        }
                    }
                }
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    // As in the other loaders, a message is recorded only when none is already
                    // pending.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(402, "Error occured in LoadPinDataByQuery Method."));
                }
            }
            // The pin is returned whether or not the lookup succeeded.
            return pin;
        }
        /// <summary>
        /// This method returns the Clevis data by Query.
        /// </summary>
        /// <param name="refShapeName"></param>		
        /// <returns>Returns the Clevis data by Query.</returns>
        public ClevisInputs LoadClevisDataByQuery(string refShapeName)
        {
            // Every field starts at its default, so a blank name or a failed lookup gives back a
            // zeroed clevis.
            ClevisInputs clevis = new ClevisInputs();
            try
            {
                // This uses the same blank-name rule as LoadPinDataByQuery: empty, "No Value" or
                // null skip the lookup.
                if(refShapeName != "" && refShapeName != "No Value" && refShapeName != null)
                {
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject refShape = catalog.GetNamedObject(refShapeName);
                    ReadOnlyCollection<PropertyValue> refShapeAttributes = refShape.GetAllProperties();
                    string propertyFullDescription = string.Empty;
                    foreach (PropertyValue occurrenceAttributeInfo in refShapeAttributes)
                    {
                        if (!string.IsNullOrEmpty(occurrenceAttributeInfo.PropertyInfo.Name))
                        {
                            propertyFullDescription = occurrenceAttributeInfo.PropertyInfo.InterfaceInfo.Name + ":" + occurrenceAttributeInfo.PropertyInfo.Name;
                            // The Shape1 properties fill the nested clevis.nut structure. The type
                            // is read as a codelist integer through GetIntPropertyValue, and the
                            // widths and length are read as doubles. The other cases fill the
                            // clevis's own fields. Gap2 and the Pin1 keys also appear in other
                            // loaders, but here they write into the clevis only.
                            switch (propertyFullDescription)
                            {
                                case "IJUAhsOpening1:Opening1":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Opening1);
                                    break;
                                case "IJUAhsShape1:Shape1Type":
                                    GetIntPropertyValue(occurrenceAttributeInfo, ref clevis.nut.ShapeType);
                                    break;
                                case "IJUAhsShape1:Shape1Width1":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.nut.ShapeWidth1);
                                    break;
                                case "IJUAhsShape1:Shape1Width2":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.nut.ShapeWidth2);
                                    break;
                                case "IJUAhsShape1:Shape1Length":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.nut.ShapeLength);
                                    break;
                                case "IJUAhsDiameter2:Diameter2":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Diameter2);
                                    break;
                                case "IJUAhsThickness2:Thickness2":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Thickness2);
                                    break;
                                case "IJUAhsWidth3:Width3":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Width3);
                                    break;
                                case "IJUAhsThickness3:Thickness3":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.thickness3);
                                    break;
                                case "IJUAhsGap3:Gap3":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Gap3);
                                    break;
                                case "IJUAhsGap2:Gap2":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Gap2);
                                    break;
                                case "IJUAhsOverLength1:OverLength1":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.OverLength1);
                                    break;
                                case "IJUAhsOverLength2:OverLength2":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.OverLength2);
                                    break;
                                case "IJUAhsPin1:Pin1Diameter":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Pin1Diameter);
                                    break;
                                case "IJUAhsPin1:Pin1Length":
                                    GetDoublePropertyValue(occurrenceAttributeInfo, ref clevis.Pin1Length);
                                    break;
                            }
                        }
                    }
                }
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    // A message is recorded only when none is already pending. The partly filled
                    // clevis is still returned below.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(401, "Error occured in LoadClevisDataByQuery Method."));
                }
            }
            return clevis;
        }
        /// <summary>
        /// This method returns the unit format.
        /// </summary>
        /// <param name="unit"></param>
        /// <param name="precisionType"></param>
        /// <returns>Returns Unit Format.</returns>
        public UOMFormat GetUOMFormat(UnitType unit, PrecisionType precisionType)
        {
            // The format starts from the UOM manager's default for the unit, and only its
            // precision type is overridden. Every other setting stays as the default format has
            // it.
            UOMFormat unitFormat = MiddleServiceProvider.UOMMgr.GetDefaultUnitFormat(unit);
            unitFormat.PrecisionType = precisionType;
            if (unitFormat.PrecisionType == PrecisionType.Fractional)
                unitFormat.FractionalPrecision = unitFormat.FractionalPrecision;
            if (unitFormat.PrecisionType == PrecisionType.Decimal)
                unitFormat.DecimalPrecision = unitFormat.DecimalPrecision;
            // The returned format is the object obtained from GetDefaultUnitFormat, after its
            // precision type has been changed.
            return unitFormat;
        }
        /// <summary>
        /// This method copies the string value and returns
        /// </summary>
        /// <param name="occurrenceAttributeInfo"></param>		
        /// <param name="propertyValue"></param>
        /// <returns></returns>
        public void GetStringPropertyValue(PropertyValue occurrenceAttributeInfo, ref string propertyValue)
        {
            try
            {
                // toReturn keeps the caller's value so that a null PropValue restores it. Passing
                // "abc" with a null property leaves "abc", while a property holding "Plate_A"
                // replaces it. If the cast fails, the exception comes before propertyValue is
                // written, and the empty catch leaves the caller's value as it was.
                string toReturn = propertyValue;
                propertyValue = ((PropertyValueString)occurrenceAttributeInfo).PropValue;
                if (null != propertyValue)
                {
                    toReturn = propertyValue;
                }
                propertyValue = toReturn;
            }
            catch
            {
            }
        }
        /// <summary>
        /// This method returns the smart shape type of the part.
        /// </summary>
        /// <param name="refShapeName"></param>		
        /// <returns>Returns the smart shape type(FIXED = 0,PLATE = 1,SPRING_HANGER = 2,PIPE_CLAMP = 3,STRUT = 4,NOT_ASSIGN = 5).</returns>
        public int GetSmartShapeType(string refShapeName)
        {
            // 5 is the result whenever the name is blank or the lookup or cast throws.
            int type = 5;
            try
            {
                // Empty, "No Value" and null names skip the catalog lookup and keep the result at
                // 5.
                if(refShapeName != "" && refShapeName != "No Value" && refShapeName != null)
                {
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject refShape = catalog.GetNamedObject(refShapeName);              
                    // The SmartShapeType codelist on the IJUAhsSmartShapeType interface is read,
                    // and its integer value is returned directly with no mapping.
                    type =((PropertyValueCodelist)refShape.GetPropertyValue("IJUAhsSmartShapeType", "SmartShapeType")).PropValue;
                }
            }
            catch
            {
                // A message is recorded only when none is already pending, and the result stays at
                // 5.
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(399, "Error in GetSmartShapeType method."));
                }
            }
            return type;
        }
        /// <summary>
        /// This method copies the int value and returns
        /// </summary>
        /// <param name="occurrenceAttributeInfo"></param>		
        /// <param name="propertyValue"></param>
        /// <returns></returns>
        public void GetIntPropertyValue(PropertyValue occurrenceAttributeInfo, ref int propertyValue)
        {
            try
            {
                // The value is cast to a codelist. If the property is not a codelist, the
                // exception is swallowed and the caller's int keeps its prior value.
                propertyValue = ((PropertyValueCodelist)occurrenceAttributeInfo).PropValue;                      
            }
            catch
            {
            }
        }
        /// <summary>
        /// This method adds plate outputs.
        /// </summary>
        /// <param name="noofPlate"></param>
        /// <param name="additionalOutputs"></param>
        /// <returns></returns>
        public void AddPlateOutputs(int noofPlate, List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                // Names are numbered from 1, so noofPlate 3 adds Plate1, Plate2 and Plate3. Zero
                // or a negative count adds nothing. Each definition uses the same string for its
                // name and its description.
                for (int plateNumber = 1; plateNumber <= noofPlate; plateNumber++)
                {
                    additionalOutputs.Add(new OutputDefinition("Plate" + plateNumber, "Plate" + plateNumber));
                }
            }
            catch
            {
                // Unlike most catch blocks here, this one replaces any message already pending.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(81, "Error in AddPlateOutputs."));
            }
        }
        /// <summary>
        /// This method copies the double value and returns
        /// </summary>
        /// <param name="occurrenceAttributeInfo"></param>		
        /// <param name="propertyValue"></param>
        /// <returns></returns>
        public void GetDoublePropertyValue(PropertyValue occurrenceAttributeInfo, ref double propertyValue)
        {
            try
            {
                // The value is cast to PropertyValueDouble and PropValue.Value is read. If the
                // cast or the read throws, the catch swallows it and the caller's field keeps its
                // earlier value, so a missing value falls back to whatever the field held before.
                propertyValue = (double)((PropertyValueDouble)occurrenceAttributeInfo).PropValue.Value;
            }
            catch
            {
            }
        }
        /// <summary>
        /// This method adds turnbuckle outputs.
        /// </summary>
        /// <param name="additionalOutputs"></param>
        /// <param name="output"></param>  
        /// <returns></returns>
        public void AddTurnbuckleOutputs(List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs, string output)
        {
            try
            {
                // Five outputs are added, each prefixed by output. With output "TB" the names are
                // TBSideBlock1, TBSideBlock2, TBCenterTube, TBNut1 and TBNut2, in that order.
                additionalOutputs.Add(new OutputDefinition(output + "SideBlock1", output + "SideBlock1"));
                additionalOutputs.Add(new OutputDefinition(output + "SideBlock2", output + "SideBlock2"));
                additionalOutputs.Add(new OutputDefinition(output + "CenterTube", output + "CenterTube"));
                additionalOutputs.Add(new OutputDefinition(output + "Nut1", output + "Nut1"));
                additionalOutputs.Add(new OutputDefinition(output + "Nut2", output + "Nut2"));
            }
            catch
            {
                // Like AddPlateOutputs, this catch replaces any message already pending.
                ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(89, "Error in AddTurnbuckleOutputs."));
            }
        }
        /// <summary>
        /// This method adds Shield outputs.
        /// </summary>
        /// <param name="additionalOutputs"></param>
        /// <param name="output"></param>  
        /// <returns></returns>
        public void AddShieldOutputs(List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs, string output)
        {
            try
            {
                // Two base plates are added first, then nine numbered pairs for indices 0 through
                // 8 inclusive, 20 outputs in all. With output "Sh" the names run ShPLT1, ShPLT2,
                // ShNum0PLT1, ShNum0PLT2, and so on up to ShNum8PLT2.
                additionalOutputs.Add(new OutputDefinition(output + "PLT1", output + "PLT1"));
                additionalOutputs.Add(new OutputDefinition(output + "PLT2", output + "PLT2"));
                for (int iIndexBlock = 0; iIndexBlock <= 8; iIndexBlock++)
                {
                    additionalOutputs.Add(new OutputDefinition(output + "Num" + iIndexBlock + "PLT1", output + "Num" + iIndexBlock + "PLT1"));
                    additionalOutputs.Add(new OutputDefinition(output + "Num" + iIndexBlock + "PLT2", output + "Num" + iIndexBlock + "PLT2"));
                }
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    // A message is recorded only when none is pending. Outputs added before the
                    // failure stay in the list.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(223, "Error in AddShieldOutputs."));
                }
                return;
            }
            
        }
        /// <summary>
        /// This method adds Rod1 outputs.
        /// </summary>
        /// <param name="outputName"></param>
        /// <param name="additionalOutputs"></param>
        /// <returns></returns>
        public void AddRod1Outputs(string outputName, List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                // Five outputs are added under the given prefix: the rod itself, two end types and
                // two center types.
                additionalOutputs.Add(new OutputDefinition(outputName + "ROD", outputName + "ROD"));
                additionalOutputs.Add(new OutputDefinition(outputName + "EndType1", outputName + "EndType1"));
                additionalOutputs.Add(new OutputDefinition(outputName + "EndType2", outputName + "EndType2"));
                additionalOutputs.Add(new OutputDefinition(outputName + "CenterType1", outputName + "CenterType1"));
                additionalOutputs.Add(new OutputDefinition(outputName + "CenterType2", outputName + "CenterType2"));
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(231, "Error in AddRod1Outputs."));
                }
                return;
            }
        }
        /// <summary>
        /// This method adds inputs to the componnet.
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        /// <param name="additionalInputs"></param>
        /// <returns></returns>
        public void AddPipeRPadInputs(int startIndex, out int endIndex, List<Valnovex.SP3D.Common.Middle.Input> additionalInputs)
        {
            try
            {
                // Four double inputs are declared at consecutive indices. The prefix += advances
                // the index before each call uses it, so startIndex 10 gives PipeOD at 10,
                // Thickness1 at 11, Length1 at 12 and Width1 at 13. Each input has a default of 0.
                additionalInputs.Add(new InputDouble(startIndex, "PipeOD", "PipeOD", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Thickness1", "Thickness1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Length1", "Length1", 0, false));
                additionalInputs.Add(new InputDouble(startIndex += 1, "Width1", "Width1", 0, false));
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(418, "Error in adding Pipe R-Pad inputs"));
                }
            }
            // endIndex is one past the last index used, 14 in the example above, so the caller can
            // declare its next inputs there. It is assigned after the try/catch, so the out
            // parameter is set even when an Add fails.
            endIndex = startIndex += 1;
        }
        /// <summary>
        /// This method adds outputs to the componnet.
        /// </summary>
        /// <param name="outputName"></param>
        /// <param name="additionalOutputs"></param>
        /// <returns></returns>
        public void AddPipeRPadOutputs(string outputName, List<Valnovex.SP3D.Common.Middle.OutputDefinition> additionalOutputs)
        {
            try
            {
                // Two outputs are added under the given prefix: the outside and the inside of the
                // pad.
                additionalOutputs.Add(new OutputDefinition(outputName + "Outside", outputName + "Outside"));
                additionalOutputs.Add(new OutputDefinition(outputName + "Inside", outputName + "Inside"));
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(419, "Error in AddPipeRPadOutputs."));
                }
                return;
            }
            
        }
        /// <summary>
        /// This method loads the PiperRPad data.
        /// </summary>
        /// <param name="startIndex"></param>
        /// <returns></returns>
        public PipeRPadInputs LoadPipeRPadData(int startIndex)
        {
            // Every field starts at its default, so an early return or a failure leaves the unread
            // fields at zero.
            PipeRPadInputs pipeInputs = new PipeRPadInputs();
            try
            {
                // Values are read at the same offsets AddPipeRPadInputs declared: startIndex for
                // PipeOD, +1 for thickness, +2 for length and +3 for width. Callers must pass the
                // same start index they used when declaring the inputs.
                pipeInputs.PipeOD = GetDoubleInputValue(startIndex);
                // A zero pipe OD stops the read early. The error message is set whether or not one
                // is already pending, and thickness, length and width are left at their defaults.
                if (pipeInputs.PipeOD == 0)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(52, "PipeOD value should not be zero"));
                    return pipeInputs;
                }
                // The prefix += advances startIndex before each read, which keeps the three
                // remaining values in declaration order.
                pipeInputs.Thickness = GetDoubleInputValue(startIndex += 1);
                pipeInputs.Length = GetDoubleInputValue(startIndex += 1);
                pipeInputs.Width = GetDoubleInputValue(startIndex += 1);
            }
            catch
            {
                if (null == ToDoListMessage)
                {
                    // A message is recorded only when none is already pending.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(420, "Error in LoadPipeRPadData"));
                }
            }
            return pipeInputs;
        }
    }
}
