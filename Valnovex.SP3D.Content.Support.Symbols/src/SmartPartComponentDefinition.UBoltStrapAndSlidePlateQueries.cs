namespace Valnovex.SP3D.Content.Support.Symbols
{
    using Valnovex.SP3D.Common.Middle;
    using Valnovex.SP3D.Common.Middle.Services;
    using Valnovex.SP3D.Support.Middle;

    public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
    {
        #region Helper Methods

        /// <summary>
        /// Returns a UBoltInputs for the catalog object named refShapeName. A blank name or a
        /// failed read yields a default or partly filled result rather than an exception, so a zero
        /// field can mean the value is absent, the read failed, or the value really is zero.
        /// </summary>
        public UBoltInputs LoadUBoltDataByQuery(string refShapeName)
        {
            // Created before the try so that the normal path and the catch path return the same
            // instance, carrying any fields assigned before a failure.
            UBoltInputs structUBoltInputData = new UBoltInputs();

            try
            {
                if (refShapeName != "" && refShapeName != "No Value")
                {
                    // The catalog is resolved on every call from the active site's active plant,
                    // so the values read depend on which plant is active at call time.
                    Catalog plantCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

                    var objUBoltData = plantCatalog.GetNamedObject(refShapeName);

                    // Width, center-to-end and rod diameter are required. If any of these three
                    // reads or casts throws, for example because the object is missing the
                    // property or it is not a PropertyValueDouble, control goes to the outer
                    // catch. The later fields, including the optional ones, then stay at their
                    // defaults, while a field already assigned keeps its value.
                    structUBoltInputData.UBoltWidth = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltWidth")).PropValue.Value;
                    structUBoltInputData.UBoltCenterToEnd = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltCenterToEnd")).PropValue.Value;
                    structUBoltInputData.UBoltRodDia = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltRodDia")).PropValue.Value;
                    
                    // Each optional property sits in its own try, so one missing property does not
                    // stop the reads after it, and the order of these blocks does not change the
                    // result.
                    try
                    {
                        structUBoltInputData.UBoltDia2 = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltDia2")).PropValue.Value;
                    }
                    catch
                    {
                        structUBoltInputData.UBoltDia2 = 0;// Defaulted For Backward Compatibility
                    }

                    try
                    {
                        structUBoltInputData.UBoltDia2Start = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltDia2Start")).PropValue.Value;
                    }
                    catch
                    {
                        structUBoltInputData.UBoltDia2Start = 0;// Defaulted For Backward Compatibility
                    }
                    
                    try
                    {
                        structUBoltInputData.UBoltFlatSpot = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltFlatSpot")).PropValue.Value;
                    }
                    catch
                    {
                        structUBoltInputData.UBoltFlatSpot = 0;// Defaulted For Backward Compatibility
                    }

                    try
                    {
                        // The top gap comes from IJOAhsUBoltGap rather than IJUAhsUBolt, so a
                        // catalog object without that separate interface still loads, with a top
                        // gap of 0.
                        structUBoltInputData.UBoltTopGap = (double)((PropertyValueDouble)objUBoltData.GetPropertyValue("IJOAhsUBoltGap", "UBoltTopGap")).PropValue.Value;
                    }
                    catch
                    {
                        structUBoltInputData.UBoltTopGap = 0;// Defaulted For Backward Compatibility
                    }

                    try
                    {
                        // The one-sided flag is a codelist value taken from PropValue directly,
                        // unlike the doubles above, which unwrap .Value and cast. On any failure
                        // it becomes code 0.
                        structUBoltInputData.UBoltOneSided = ((PropertyValueCodelist)objUBoltData.GetPropertyValue("IJUAhsUBolt", "UBoltOneSided")).PropValue;
                    }
                    catch
                    {
                        structUBoltInputData.UBoltOneSided = 0;// Defaulted For Backward Compatibility
                    }

                }

                return structUBoltInputData;

            }
            catch
            {
                // The null check keeps any earlier message in place, so when several loads fail in
                // one evaluation, only the first error reaches the to-do list.
                if (ToDoListMessage == null)
                {
                    // The localizer receives a numeric key together with an English fallback text,
                    // and the message is marked as an error.
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(327, "Error in LoadUBoltDataByQuery"));
                }

                // Returns the partly filled result instead of rethrowing, so a normal return does
                // not prove that every required field was loaded.
                return structUBoltInputData;
            }


        }

        /// <summary>
        /// Uses the same pattern as the U-bolt loader for strap dimensions: four required doubles,
        /// then six optional fields that default to 0. A blank or "No Value" name returns the
        /// default StrapInputs.
        /// </summary>
        public StrapInputs LoadStrapDataByQuery(string refShapeName)
        {

            StrapInputs structInputData = new StrapInputs();

            try
            {
                if (refShapeName != "" && refShapeName != "No Value")
                {
                    Catalog plantCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

                    var objStrapData = plantCatalog.GetNamedObject(refShapeName);
               
                    // Inside width, inside height, thickness and stock width are required. If the
                    // StrapThickness read fails, for instance, StrapWidthInside and
                    // StrapHeightInside stay set, StrapThickness and every field after it stay at
                    // default, and the strap error message is raised.
                    structInputData.StrapWidthInside = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapWidthInside")).PropValue.Value;
                    structInputData.StrapHeightInside = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapHeightInside")).PropValue.Value;
                    structInputData.StrapThickness = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapThickness")).PropValue.Value;
                    structInputData.StrapStockWidth = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapStockWidth")).PropValue.Value;
                    
                    try
                    {
                        structInputData.StrapFlatSpot = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapFlatSpot")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapFlatSpot = 0;
                    }

                    try
                    {
                        // Like the U-bolt top gap, this value comes from its own IJOAhsStrapGap
                        // interface and falls back to 0 when the object lacks that interface.
                        structInputData.StrapTopGap = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJOAhsStrapGap", "StrapTopGap")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapTopGap = 0;
                    }

                    try
                    {
                        structInputData.StrapWidthWings = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapWidthWings")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapWidthWings = 0;
                    }

                    try
                    {
                        // This one-sided flag is read as a PropertyValueInt and unwrapped with
                        // .Value, whereas the U-bolt flag is a codelist. A catalog object that
                        // stores it under another value type fails the cast and gets 0.
                        structInputData.StrapOneSided = ((PropertyValueInt)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapOneSided")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapOneSided = 0;
                    }

                    try
                    {
                        // Split gap and split extension are separate optional reads, so either can
                        // be 0 while the other holds a catalog value.
                        structInputData.StrapSplitGap = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapSplitGap")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapSplitGap = 0;
                    }

                    try
                    {
                        structInputData.StrapSplitExtension = (double)((PropertyValueDouble)objStrapData.GetPropertyValue("IJUAhsStrap", "StrapSplitExtension")).PropValue.Value;
                    }
                    catch
                    {
                        structInputData.StrapSplitExtension = 0;
                    }

                    

                }

                return structInputData;
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(328, "Error in LoadStrapDataByQuery"));
                }

                // Depending on which required read threw first, the strap result returned here can
                // have some required fields set and the rest at default.
                return structInputData;
            }


        }

        /// <summary>
        /// Loads up to six plate blocks from the named catalog object into a SlidePlateInputs, each
        /// block holding a width, height, thickness and X, Y and Z value, plus a pipe diameter and
        /// a shoe height.
        /// </summary>
        public SlidePlateInputs LoadSlidePlateDataByQuery(string refShapeName)
        {

            SlidePlateInputs structSlidePlateInputData = new SlidePlateInputs();

            try
            {
                if (refShapeName != "" && refShapeName != "No Value")
                {
                    Catalog plantCatalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

                    var objSlidePlateData = plantCatalog.GetNamedObject(refShapeName);

                    // Every slide-plate value lives on its own interface named after it. Plates 1
                    // and 2, twelve values in all, are required. A failure anywhere in these lines
                    // ends the method through the outer catch, leaving plates 3 to 6, PipeDia and
                    // ShoeHeight at default.
                    structSlidePlateInputData.Width1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
                    structSlidePlateInputData.Height1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
                    structSlidePlateInputData.Thickness1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
                    structSlidePlateInputData.XPl1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl1", "XPl1")).PropValue.Value;
                    structSlidePlateInputData.YPl1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl1", "YPl1")).PropValue.Value;
                    structSlidePlateInputData.ZPl1 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl1", "ZPl1")).PropValue.Value;
                    structSlidePlateInputData.Width2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
                    structSlidePlateInputData.Height2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight2", "Height2")).PropValue.Value;
                    structSlidePlateInputData.Thickness2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
                    structSlidePlateInputData.XPl2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl2", "XPl2")).PropValue.Value;
                    structSlidePlateInputData.YPl2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl2", "YPl2")).PropValue.Value;
                    structSlidePlateInputData.ZPl2 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl2", "ZPl2")).PropValue.Value;

                    // Plates 3 to 6 are optional and read one value at a time. A catalog object
                    // that defines only Width3 and Height3 yields those two values, with
                    // Thickness3, XPl3, YPl3 and ZPl3 at 0.
                    try
                    {
                        structSlidePlateInputData.Width3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Width3 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Height3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight3", "Height3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Height3 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Thickness3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Thickness3 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.XPl3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl3", "XPl3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.XPl3 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.YPl3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl3", "YPl3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.YPl3 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.ZPl3 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl3", "ZPl3")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.ZPl3 = 0;
                    }


                    // Plate 4 uses the same per-value fallback as plate 3, and nothing here
                    // requires a plate's six values to appear as a complete set.
                    try
                    {
                        structSlidePlateInputData.Width4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth4", "Width4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Width4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Height4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight4", "Height4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Height4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Thickness4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness4", "Thickness4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Thickness4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.XPl4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl4", "XPl4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.XPl4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.YPl4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl4", "YPl4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.YPl4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.ZPl4 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl4", "ZPl4")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.ZPl4 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Width5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth5", "Width5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Width5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Height5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight5", "Height5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Height5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Thickness5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness5", "Thickness5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Thickness5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.XPl5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl5", "XPl5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.XPl5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.YPl5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl5", "YPl5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.YPl5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.ZPl5 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl5", "ZPl5")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.ZPl5 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Width6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsWidth6", "Width6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Width6 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Height6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsHeight6", "Height6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Height6 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.Thickness6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsThickness6", "Thickness6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.Thickness6 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.XPl6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsXPl6", "XPl6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.XPl6 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.YPl6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsYPl6", "YPl6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.YPl6 = 0;
                    }

                    try
                    {
                        structSlidePlateInputData.ZPl6 = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsZPl6", "ZPl6")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.ZPl6 = 0;
                    }

                    try
                    {
                        // PipeDia is filled from Diameter1 on IJUAhsDiameter1, the one field in
                        // this method whose name differs from its catalog property name.
                        structSlidePlateInputData.PipeDia = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsDiameter1", "Diameter1")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.PipeDia = 0;
                    }

                    try
                    {
                        // ShoeHeight is also optional and becomes 0 when the catalog object does
                        // not carry this property.
                        structSlidePlateInputData.ShoeHeight = (double)((PropertyValueDouble)objSlidePlateData.GetPropertyValue("IJUAhsShoeHeight", "ShoeHeight")).PropValue.Value;
                    }
                    catch
                    {
                        structSlidePlateInputData.ShoeHeight = 0;
                    }



                }

                return structSlidePlateInputData;
            }
            catch
            {
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(330, "Error in LoadSlidePlateDataByQuery"));
                }

                // The slide-plate error text is recorded only if no message was already set, for
                // example by an earlier U-bolt or strap load that failed.
                return structSlidePlateInputData;
            }


        }
        /// <summary>
        /// Appends the input definitions of a protect-saddle part to additionalInputs, numbering
        /// them consecutively from startIndex. It reports the last index used through endIndex so
        /// the caller can continue numbering after it.
        /// </summary>
        public void AddProtectSaddleInputs(int startIndex, out int endIndex, System.Collections.Generic.List<Input> additionalInputs)
        {
            try
            {
                // The first input takes startIndex itself and each later one pre-increments it, so
                // the twenty inputs occupy startIndex through startIndex+19. With startIndex 5
                // they take indices 5 to 24, and endIndex comes back as 24, not 25.
                additionalInputs.Add(new InputDouble(startIndex, "PipeOD", "PipeOD", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Radius1", "Radius1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness1", "Thickness1", 0, false));

                // InclStiffener defaults to 1, while the numeric inputs around it default to 0.
                additionalInputs.Add(new InputDouble(++startIndex, "InclStiffener", "InclStiffener", 1, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Thickness2", "Thickness2", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Length1", "Length1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle1", "Angle1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle2", "Angle2", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle3", "Angle3", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Angle4", "Angle4", 0, false));

                // ToEdge is the other numeric input with a default of 1 instead of 0.
                additionalInputs.Add(new InputDouble(++startIndex, "ToEdge", "ToEdge", 1, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Width1", "Width1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Width2", "Width2", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Width3", "Width3", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Width4", "Width4", 0, false));

                additionalInputs.Add(new InputDouble(++startIndex, "Height1", "Height1", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Height2", "Height2", 0, false));
                additionalInputs.Add(new InputDouble(++startIndex, "Length2", "Length2", 0, false));

                // ClampName is the only string input. It defaults to "No Value", the same text the
                // Load methods above treat as naming no catalog object.
                additionalInputs.Add(new InputString(++startIndex, "ClampName", "ClampName", "No Value", false));
                additionalInputs.Add(new InputDouble(++startIndex, "Height3", "Height3", 0, false));

            }
            catch
            {
                // If an Add throws, the error is recorded only when no message exists yet, and
                // nothing is rethrown. The list keeps every input added before the failure.
                if (ToDoListMessage == null)
                {
                    ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(209, "Error in adding ProtectSaddle inputs"));
                }
            }

            // Assigned after the try so the out parameter is set on both paths. Each pre-increment
            // happens before its input is built and added, so after a failure in the middle of the
            // list this can be the index of an input that was never added.
            endIndex = startIndex;
        }
        #endregion
    }
}
