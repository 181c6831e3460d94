/*
 * Reads support smart-part data from the plant catalog. Turnbuckle and rod dimensions come from
 * one named catalog part, matched property by property on an "Interface:Property" key. Three table
 * lookups return the property set of the first row in a size, travel or load part class whose
 * ranges cover the requested values. The lookups keep the class items they load in fields of this
 * partial class and reuse them while the table name equals the stored previous table name. Every
 * method catches its own exceptions, records only the first error as a to-do message, and returns
 * what it has, which is null for a row lookup that failed.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.ReferenceData.Middle.Services;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        /// <summary>
        /// Loads the turnbuckle properties from the catalog and initializes the inputs structure
        /// </summary>
        public TurnbuckleInputs LoadTurnbuckleDataByQuery(string refShapeName)
        {
            // Created before the try block so it is returned even when the catalog read throws;
            // any field the catalog part does not supply keeps its default value.
            TurnbuckleInputs TurnbuckleSpecificInputs = new TurnbuckleInputs();

            try
            {
                // Empty text and "No Value" both mean no part is chosen. The string == operator
                // handles null, so the null test being last does not fail. A name made only of
                // spaces still passes.
                if ((refShapeName != "" && refShapeName != "No Value") && refShapeName != null)
                {
                    // The part is looked up by name in the active plant's catalog, so the result
                    // depends on which plant is active when this runs.
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject turnbuckleBusObj = catalog.GetNamedObject(refShapeName);
                    //Get all properties which contain in catalog part
                    ReadOnlyCollection<PropertyValue> turnbuckleProperties = turnbuckleBusObj.GetAllProperties();
                    string propPath = string.Empty;
                    //Turnbuckle Specific Properties

                    foreach (var property in turnbuckleProperties)
                    {                        
                        // Properties without a name are skipped before the lookup key is built.
                        if (!string.IsNullOrEmpty(property.PropertyInfo.Name))
                        {
                            // The key joins the interface name and the property name, for example
                            // "IJUAhsOpening1:Opening1". The match is exact and case sensitive,
                            // and any property not listed below is ignored.
                            propPath = property.PropertyInfo.InterfaceInfo.Name + ":" + property.PropertyInfo.Name;
                            switch (propPath)
                            {
                                case "IJUAhsOpening1:Opening1":
                                    // The field is passed by ref so the helper can write the value
                                    // straight into the inputs structure.
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Opening1);
                                    // continue moves on to the next property. Nothing follows the
                                    // switch, so it behaves the same as break.
                                    continue;
                                case "IJUAhsLength2:Length2":
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Length2);
                                    continue;
                                case "IJUAhsWidth2:Width2":
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Width2);
                                    continue;
                                case "IJUAhsThickness2:Thickness2":
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Thickness2);
                                    continue;
                                case "IJUAhsOpening2:Opening2":
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Opening2);
                                    continue;
                                case "IJUAhsDiameter1:Diameter1":
                                    GetDoublePropertyValue(property, ref TurnbuckleSpecificInputs.Diameter1);
                                    continue;                                
                            }
                        }
                    }
                }
                // Runs even when the shape-name guard above failed, passing the same name and 1.
                // If this call throws, Nut is left unset and the error is recorded below.
                TurnbuckleSpecificInputs.Nut = LoadNutDataByQuery(refShapeName, 1);
            }
            catch
            {
                // Only the first error on this object is kept. A later failure does not replace an
                // existing to-do message.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(392, "Error in LoadTurnbuckleByQuery."));
            }
            return TurnbuckleSpecificInputs;
        }

        /// <summary>
        /// Reads rod dimensions and end and center types from the named catalog part, using the
        /// same key matching as the turnbuckle reader. Unlike that method, it loads no nut data.
        /// </summary>
        public Rod1Inputs LoadRodDataByQuery(string refShapeName)
        {
            Rod1Inputs rodSpecificInputs = new Rod1Inputs();
            
            try
            {
                // Same guard as the turnbuckle reader: null, empty and "No Value" give back a
                // default Rod1Inputs.
                if ((refShapeName != "" && refShapeName != "No Value") && refShapeName != null)
                {
                    Catalog catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
                    BusinessObject turnbuckleBusObj = catalog.GetNamedObject(refShapeName);
                    //Get all properties which contain in catalog part
                    ReadOnlyCollection<PropertyValue> turnbuckleProperties = turnbuckleBusObj.GetAllProperties();
                    string propPath = string.Empty;
                    foreach (var property in turnbuckleProperties)
                    {
                        if (!string.IsNullOrEmpty(property.PropertyInfo.Name))
                        {
                            // Keys must match the catalog's interface and property names exactly,
                            // including letter case.
                            propPath = property.PropertyInfo.InterfaceInfo.Name + ":" + property.PropertyInfo.Name;
                            switch (propPath)
                            {
                                case "IJUAhsRodDiameter:RodDiameter":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.rodDiameter);
                                    break;
                                case "IJUAhsLength:Length":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.length);
                                    break;
                                case "IJUAhsRodEnd1:RodEnd1Type":
                                    // The rod end and center types are read as integers, and the
                                    // lengths and diameters as doubles.
                                    GetIntPropertyValue(property, ref rodSpecificInputs.rodEnd1Type);
                                    break;
                                case "IJUAhsRodEnd2:RodEnd2Type":
                                    GetIntPropertyValue(property, ref rodSpecificInputs.rodEnd2Type);
                                    break;
                                case "IJUAhsRodCenterType:RodCenterType":
                                    GetIntPropertyValue(property, ref rodSpecificInputs.rodCenterType);
                                    break;
                                case "IJUAhsOffset1:Offset1":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.offset1);
                                    break;
                                case "IJUAhsThickness1:Thickness1":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.thickness1);
                                    break;
                                case "IJUAhsDiameter1:Diameter1":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.diameter1);
                                    break;
                                case "IJUAhsOverLength1:OverLength1":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.overLength1);
                                    break;
                                case "IJUAhsOverLength2:Overlength2":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.overLength2);
                                    break;
                                case "IJUAhsLength1:Length1":
                                    GetDoublePropertyValue(property, ref rodSpecificInputs.length1);
                                    break;
                            }
                        }
                    }                    
                }
            }
            catch
            {
                // On any exception the fields read so far stay set and the structure is still
                // returned.
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(406, "Error in LoadRodDataByQuery."));
            }            
            return rodSpecificInputs;
        }
    
        /// <summary>
        /// Returns the properties of the first size-table row whose MinSize..MaxSize range contains
        /// size and whose optional MinLoad..MaxLoad range contains load. All bounds are inclusive.
        /// Returns null when the table name is empty or "No Value", when no row matches, or when an
        /// exception occurs.
        /// </summary>
        public ReadOnlyCollection<PropertyValue> GetConstantSizeRowProperties(string sizeTableName, string size, double load)
        {
            ReadOnlyCollection<PropertyValue> readOnlyProperties = null;

            try
            {
                CatalogBaseHelper helper = new CatalogBaseHelper();
                IEnumerable<PropertyValue> minSizeFilter = null;
                IEnumerable<PropertyValue> maxSizeFilter = null;
                IEnumerable<PropertyValue> minLoadPropertyValues = null;
                IEnumerable<PropertyValue> maxLoadPropertyValues = null;
                double minLoad = 0.0;
                double maxLoad = 0.0;
                double minSize = 0.0;
                double maxSize = 0.0;
                bool hasLimitMinLoad = false;
                bool hasLimitMaxLoad = false;

                bool isMatching = true;

                // An empty or "No Value" table name skips the search, so null is returned.
                if (!string.IsNullOrEmpty(sizeTableName) && !sizeTableName.Equals("No Value"))
                {
                    
                    // The class items are fetched again only when no previous name is stored or it
                    // differs. Otherwise the sizeParts list from an earlier call is searched.
                    if (string.IsNullOrEmpty(previousSizeTableName) || !previousSizeTableName.Equals(sizeTableName))
                    {
                        PartClass sizePartClass = (PartClass)helper.GetPartClass(sizeTableName);

                        // The rows of the table are the items the part class holds through the
                        // PartClassContainsClassItems relationship.
                        sizeParts = sizePartClass.GetRelationship("PartClassContainsClassItems", "ClassItem").TargetObjects;
                    }

                    // Throws for text that is not a number, which ends in the catch and a null
                    // result. A null size converts to 0.
                    double compSize = Convert.ToDouble(size);

                    // Rows are tried in the order the relationship returns them, and the first
                    // match wins, so overlapping ranges resolve to the earlier row.
                    foreach (BusinessObject item in sizeParts)
                    {
                        var itemProperties = item.GetAllProperties();
                        // Cleared for each row so that load limits from one row never apply to the
                        // next.
                        hasLimitMinLoad = false;
                        hasLimitMaxLoad = false;
                        var minSizePropertyValue = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinSize");
                        // The filters are declared outside the loop and set only when the
                        // interface is present, so a row without IJUAhsMinSize reuses the previous
                        // row's filter. On the first row, a missing interface leaves the filter
                        // null, and the conversion below throws.
                        if(minSizePropertyValue.Count()>0)
                         minSizeFilter = minSizePropertyValue.Where(property => property.PropertyInfo.Name == "MinSize");

                        var maxSizePropertyValue = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxSize");
                        if(maxSizePropertyValue.Count()>0)
                            maxSizeFilter = maxSizePropertyValue.Where(property => property.PropertyInfo.Name == "MaxSize");
                        
                        var minLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinLoad");
                        if (minLoadValues != null)
                        {
                            if (minLoadValues.Count() > 0)
                            {
                                minLoadPropertyValues = minLoadValues.Where(property => property.PropertyInfo.Name == "MinLoad");
                                // If the interface exists but has no MinLoad property,
                                // ElementAt(0) throws and the search ends in the catch.
                                minLoad = (double)((PropertyValueDouble)minLoadPropertyValues.ElementAt(0)).PropValue.Value;
                                hasLimitMinLoad = true;
                            }
                        }

                        
                        var maxLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxLoad");
                        if (maxLoadValues != null)
                        {
                            if (maxLoadValues.Count() > 0)
                            {
                                maxLoadPropertyValues = maxLoadValues.Where(property => property.PropertyInfo.Name == "MaxLoad");
                                maxLoad = (double)((PropertyValueDouble)maxLoadPropertyValues.ElementAt(0)).PropValue.Value;
                                hasLimitMaxLoad = true;
                            }
                        }

                        isMatching = true;

                        // Size limits are stored as strings and converted here, so a non-numeric
                        // entry throws and ends the whole search.
                        minSize = Convert.ToDouble(((PropertyValueString)minSizeFilter.ElementAt(0)).PropValue);
                        maxSize = Convert.ToDouble(((PropertyValueString)maxSizeFilter.ElementAt(0)).PropValue);

                        // Example: size "4" and load 500 against a row with sizes 2..6 and loads
                        // 100..1000 matches. If the row's MinLoad were 600, the load test would
                        // reject it and the search would go on.
                        if ((minSize <= compSize && maxSize >= compSize))
                        {
                            // The load flags are cleared for each row, so a row without a load
                            // interface is not tested against load.
                            if(hasLimitMinLoad)
                            {
                                // Load equal to MinLoad or MaxLoad still matches, because only
                                // strictly lower or higher loads reject the row.
                                if((minLoad > load))
                                    isMatching = false;
                            }
                            if (isMatching)
                            {
                                if (hasLimitMaxLoad)
                                {
                                    if ((maxLoad < load))
                                        isMatching = false;
                                }
                            }                            
                        }
                        else
                        {
                            isMatching = false;
                        }
                        if (isMatching)
                        {
                            // The whole property set of the row is returned, so callers read
                            // whichever columns they need from it.
                            readOnlyProperties = itemProperties;
                            break;
                        }
                    }
                }
            }
            catch
            {
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(403, "Error in GetConstantSizeRowProperties Method."));
            }
            return readOnlyProperties;
        }

        /// <summary>
        /// Returns the properties of the first travel-table row whose MinTT..MaxTT range contains
        /// totalTravel. Load limits and size limits are checked only when the row has them. All
        /// bounds are inclusive, and the result is null when nothing matches, the name is blank or
        /// "No Value", or an exception occurs.
        /// </summary>
        public ReadOnlyCollection<PropertyValue> GetConstantTravelRowAttributes(string travelTableName, string size, double totalTravel, double load)
        {
            ReadOnlyCollection<PropertyValue> readOnlyProperties = null;

            try
            {
                CatalogBaseHelper helper = new CatalogBaseHelper();
                IEnumerable<PropertyValue> minTTPropertyValues = null;
                IEnumerable<PropertyValue> maxTTPropertyValues = null;
                IEnumerable<PropertyValue> minLoadPropertyValues = null;
                IEnumerable<PropertyValue> maxLoadPropertyValues = null;
                IEnumerable<PropertyValue> minSizePropertyValues = null;
                IEnumerable<PropertyValue> maxSizePropertyValues = null;
                double minLoad = 0.0;
                double maxLoad = 0.0;
                double minTT = 0.0;
                double maxTT = 0.0;
                double minSize = 0.0;
                double maxSize = 0.0;
                bool hasLimitMinLoad = false;
                bool hasLimitMaxLoad = false;
                bool hasLimitMinSize = false;
                bool hasLimitMaxSize = false;
                bool isMatching = true;

                if(!string.IsNullOrEmpty(travelTableName) && !travelTableName.Equals("No Value"))
                {
                    // Same caching as the size table, using previousTravelTableName and the
                    // travelParts field.
                    if (string.IsNullOrEmpty(previousTravelTableName) || !previousTravelTableName.Equals(travelTableName))
                    {
                        PartClass travelPartClass = (PartClass)helper.GetPartClass(travelTableName);

                        travelParts = travelPartClass.GetRelationship("PartClassContainsClassItems", "ClassItem").TargetObjects;
                    }

                    // Converted before the loop, so a non-numeric size throws before any row is
                    // read.
                    double compSize = Convert.ToDouble(size);

                    foreach (BusinessObject item in travelParts)
                    {                        
                        var itemProperties = item.GetAllProperties();
                        hasLimitMinLoad = false;
                        hasLimitMaxLoad = false;
                        hasLimitMinSize = false;
                        hasLimitMaxSize = false;
                        // The travel filters carry over between rows like the size filters in the
                        // size lookup. On the first row, a missing IJUAhsMinTT or IJUAhsMaxTT
                        // throws below.
                        var minTTValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinTT");
                        if(minTTValues.Count()>0)
                            minTTPropertyValues = minTTValues.Where(property => property.PropertyInfo.Name == "MinTT");
                        
                        var maxTTValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxTT");
                        if(maxTTValues.Count()>0)
                            maxTTPropertyValues = maxTTValues.Where(property => property.PropertyInfo.Name == "MaxTT");
                        
                        var minLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinLoad");
                        if (minLoadValues != null)
                        {
                            if (minLoadValues.Count() > 0)
                            {
                                minLoadPropertyValues = minLoadValues.Where(property => property.PropertyInfo.Name == "MinLoad");
                                minLoad = (double)((PropertyValueDouble)minLoadPropertyValues.ElementAt(0)).PropValue.Value;
                                hasLimitMinLoad = true;
                            }
                        }

                        var maxLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxLoad");
                        if (maxLoadValues != null)
                        {
                            if (maxLoadValues.Count() > 0)
                            {
                                maxLoadPropertyValues = maxLoadValues.Where(property => property.PropertyInfo.Name == "MaxLoad");
                                maxLoad = (double)((PropertyValueDouble)maxLoadPropertyValues.ElementAt(0)).PropValue.Value;
                                hasLimitMaxLoad = true;
                            }
                        }

                        // Unlike the size table, size limits here are optional per row. A row
                        // without them is not filtered by size, because these flags are also
                        // cleared for each row.
                        var minSizeValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinSize");
                        if (minSizeValues != null)
                        {
                            if (minSizeValues.Count() > 0)
                            {
                                minSizePropertyValues = minSizeValues.Where(property => property.PropertyInfo.Name == "MinSize");
                                minSize = Convert.ToDouble(((PropertyValueString)minSizePropertyValues.ElementAt(0)).PropValue);
                                hasLimitMinSize = true;
                            }
                        }

                        var maxSizeValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxSize");
                        if (maxSizeValues != null)
                        {
                            if (maxSizeValues.Count() > 0)
                            {
                                maxSizePropertyValues = maxSizeValues.Where(property => property.PropertyInfo.Name == "MaxSize");
                                maxSize = Convert.ToDouble(((PropertyValueString)maxSizePropertyValues.ElementAt(0)).PropValue);
                                hasLimitMaxSize = true;
                            }
                        }                        
                        
                        isMatching = true;

                        minTT = (double)((PropertyValueDouble)minTTPropertyValues.ElementAt(0)).PropValue.Value;
                        maxTT = (double)((PropertyValueDouble)maxTTPropertyValues.ElementAt(0)).PropValue.Value;

                        // Example: with rows covering travel 0..2 and 2..5, a totalTravel of 2
                        // picks the first row because the bounds are inclusive and the earlier row
                        // wins. A totalTravel of 3 picks the second row.
                        if ((minTT <= totalTravel && maxTT >= totalTravel))
                        {
                            if(hasLimitMinLoad)
                            {
                                if((minLoad > load))
                                    isMatching = false;
                            }
                            if(isMatching)
                            {
                                if(hasLimitMaxLoad)
                                {
                                    if((maxLoad < load))
                                        isMatching = false;
                                }
                            }
                            if(isMatching)
                            {
                                if(hasLimitMinSize)
                                {
                                    // size is converted again here. It gives the same value as
                                    // compSize and cannot throw, since the conversion before the
                                    // loop already succeeded.
                                    if((minSize > Convert.ToDouble(size)))
                                        isMatching = false;
                                }
                            }
                            if(isMatching)
                            {
                                if(hasLimitMaxSize)
                                {
                                    if((maxSize < Convert.ToDouble(size)))
                                        isMatching = false;
                                }
                            }                            
                        }
                        else
                        {
                            isMatching = false;
                        }
                        // The first row that passes every check ends the loop, so later rows are
                        // never read.
                        if (isMatching)
                        {
                            readOnlyProperties = itemProperties;
                            break;
                        }

                    }
                }
            }
            catch
            {
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(404, "Error in GetConstantTravelRowAttributes Method."));
            }
            return readOnlyProperties;
        }

        /// <summary>
        /// Returns the properties of the first load-table row whose MinLoad..MaxLoad range contains
        /// load, with both ends inclusive. Both limits must be present. Null is returned for a
        /// blank or "No Value" name, when no row matches, or on an exception.
        /// </summary>
        public ReadOnlyCollection<PropertyValue> GetConstantLoadAttributes(string loadTableName, double load)
        {
            ReadOnlyCollection<PropertyValue> readOnlyProperties = null;

            try
            {
                CatalogBaseHelper helper = new CatalogBaseHelper();
                IEnumerable<PropertyValue> minLoadPropertyValues = null;
                IEnumerable<PropertyValue> maxLoadPropertyValues = null;
                if(!string.IsNullOrEmpty(loadTableName) && !loadTableName.Equals("No Value"))
                {
                    // Reuses loadParts while the name equals previousLoadTableName, and reloads it
                    // otherwise.
                    if (string.IsNullOrEmpty(previousLoadTableName) || !previousLoadTableName.Equals(loadTableName))
                    {
                        PartClass loadPartClass = (PartClass)helper.GetPartClass(loadTableName);

                        loadParts = loadPartClass.GetRelationship("PartClassContainsClassItems", "ClassItem").TargetObjects;
                    }

                    foreach (BusinessObject item in loadParts)
                    {
                        var itemProperties = item.GetAllProperties();
                        // The filters are declared outside the loop and set only when the
                        // interface exists, so a row without it uses the previous row's filter. On
                        // the first row this leaves null, and the read below throws.
                        var minLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMinLoad");
                        if(minLoadValues.Count()>0)
                            minLoadPropertyValues = minLoadValues.Where(property => property.PropertyInfo.Name == "MinLoad");
                        
                        var maxLoadValues = itemProperties.Where(property => property.PropertyInfo.InterfaceInfo.Name == "IJUAhsMaxLoad");
                        if(maxLoadValues.Count()>0)
                            maxLoadPropertyValues = maxLoadValues.Where(property => property.PropertyInfo.Name == "MaxLoad");

                        // Both limits must be stored as doubles. Any other property value type
                        // makes the cast throw, and the method returns null.
                        double minLoad = (double)((PropertyValueDouble)minLoadPropertyValues.ElementAt(0)).PropValue.Value;
                        double maxLoad = (double)((PropertyValueDouble)maxLoadPropertyValues.ElementAt(0)).PropValue.Value;

                        // Example: a load of 1000 matches a row with limits 500..1000 but not a
                        // row with limits 1000.1..2000.
                        if (minLoad <= load && maxLoad >= load)
                        {
                            readOnlyProperties = itemProperties;
                            break;
                        }
                    }
                }
            }
            catch
            {
                if (ToDoListMessage == null)
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(405, "Error in GetConstantLoadAttributes Method."));
            }
            return readOnlyProperties;
        }
    }
}
