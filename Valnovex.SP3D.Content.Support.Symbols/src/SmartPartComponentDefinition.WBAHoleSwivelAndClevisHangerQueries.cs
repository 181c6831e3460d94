using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Support.Middle;
using System;
using System.Collections.Generic;

namespace Valnovex.SP3D.Content.Support.Symbols
{
	public partial class SmartPartComponentDefinition : HangerComponentSymbolDefinition
	{
		/// <summary>
		/// Reads the WBA hole shape data for the part named refShapeName. If the name is "" or "No
		/// Value", no lookup happens and the new, unfilled WBAHoleInputs is returned.
		/// </summary>
		public WBAHoleInputs LoadWBAHoleDataByQuery(String refShapeName)
		{
			// Created before the try so that the return statement always has an object, even after
			// the outer catch has run.
			WBAHoleInputs wbaInputs = new WBAHoleInputs();

			try
			{
				// Both sentinel values skip the catalog entirely, so callers can pass an unset
				// attribute value straight in.
				if (refShapeName != "" && refShapeName != "No Value")
				{
					BusinessObject weldingPad = null;

					// The catalog comes from the active site and plant on every call, so results
					// follow whichever plant is active at call time.
					Catalog plantCatalog = (Catalog)MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

					// The result of this lookup feeds every attribute read below; a lookup failure
					// goes straight to the outer catch.
					weldingPad = plantCatalog.GetNamedObject(refShapeName);

					// Config, Height1, Thickness1 and Width1 are mandatory: they are read outside
					// any inner try. If the attribute is missing or the cast fails, control jumps
					// to the outer catch, and every later field keeps its default value.
					wbaInputs.WBAHoleConfig = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsWBAHoleConfig", "WBAHoleConfig")).PropValue;
					// PropValue is nullable here, so .Value throws when the catalog holds no
					// value. For the mandatory fields that aborts the method; for the optional
					// fields below it becomes 0.
					wbaInputs.Height1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
					wbaInputs.Thickness1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
					wbaInputs.Width1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;

					// Each optional attribute is isolated, so a missing Gap1 does not stop Offset1
					// and the rest from being read. Zero is the value to expect for "absent", not
					// an error signal.
					try
					{
						wbaInputs.Gap1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsGap1", "Gap1")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Gap1 = 0;
					}

					try
					{
						wbaInputs.Offset1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsOffset1", "Offset1")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Offset1 = 0;
					}

					try
					{
						wbaInputs.Offset2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsOffset2", "Offset2")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Offset2 = 0;
					}

					try
					{
						// Width2 is read as a code-list value here, unlike the double Width
						// fields. If the catalog attribute is not a code-list property, the cast
						// throws and Width2 becomes 0.
						wbaInputs.Width2 = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue;
					}
					catch
					{
						wbaInputs.Width2 = 0;
					}

					try
					{
						wbaInputs.Length1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength1", "Length1")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Length1 = 0;
					}

					try
					{
						wbaInputs.Thickness2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Thickness2 = 0;
					}

					try
					{
						wbaInputs.Width3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Width3 = 0;
					}

					try
					{
						wbaInputs.Length2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength2", "Length2")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Length2 = 0;
					}

					try
					{
						wbaInputs.Thickness3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Thickness3 = 0;
					}

					try
					{
						wbaInputs.Width4 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth4", "Width4")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Width4 = 0;
					}

					try
					{
						wbaInputs.Length3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength3", "Length3")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Length3 = 0;
					}

					try
					{
						wbaInputs.Thickness4 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness4", "Thickness4")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Thickness4 = 0;
					}

					try
					{
						wbaInputs.Offset3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsOffset3", "Offset3")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Offset3 = 0;
					}

					try
					{
						// SimpShapeType and ShapeType are code-list values rather than doubles, so
						// 0 here means "no code-list value read".
						wbaInputs.SimpShapeType = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsSimpShapeType", "SimpShapeType")).PropValue;
					}
					catch
					{
						wbaInputs.SimpShapeType = 0;
					}

					try
					{
						wbaInputs.Width5 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth5", "Width5")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Width5 = 0;
					}

					try
					{
						wbaInputs.Thickness5 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness5", "Thickness5")).PropValue.Value;
					}
					catch
					{
						wbaInputs.Thickness5 = 0;
					}

					try
					{
						// ShapeType reads the codelist attribute "ShapeType" on the
						// IJUAhsShapeType interface.
						wbaInputs.ShapeType = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsShapeType", "ShapeType")).PropValue;
					}
					catch
					{
						wbaInputs.ShapeType = 0;
					}
				}
			}
			catch
			{
				// Only the first error is recorded. If an earlier step in this symbol already set
				// a message, this failure leaves it in place.
				if (ToDoListMessage == null)
				{
					ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(430, "Error in LoadWBAHoleDataByQuery"));
				}

			}

			return wbaInputs;
		}

		/// <summary>
		/// Reads swivel data for the named part. It follows the same lookup and fallback pattern as
		/// the WBA hole method, with RodDiameter, RodTakeOut and PipeOD as the mandatory fields.
		/// </summary>
		public SwivelInputs LoadSwivelDataByQuery(String refShapeName)
		{
			SwivelInputs swivelInputs = new SwivelInputs();

			try
			{
				// A null name is not filtered by this check: both comparisons are true for null,
				// so the lookup is still attempted.
				if (refShapeName != "" && refShapeName != "No Value")
				{
					BusinessObject weldingPad = null;

					Catalog plantCatalog = (Catalog)MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

					weldingPad = plantCatalog.GetNamedObject(refShapeName);

					// The three direct reads below must all succeed. For example, if RodTakeOut
					// has no value, RodDiameter is set, PipeOD and every optional field stay at
					// their defaults, and error 429 is recorded.
					swivelInputs.RodDiameter = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsRodDiameter", "RodDiameter")).PropValue.Value;
					swivelInputs.RodTakeOut = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsRodTakeOut", "RodTakeOut")).PropValue.Value;

					// PipeOD comes from the IJOAhsPipeOD interface, while the other attributes
					// come from IJUAhs-prefixed interfaces.
					swivelInputs.PipeOD = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJOAhsPipeOD", "PipeOD")).PropValue.Value;

					try
					{
						swivelInputs.Width1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Width1 = 0;
					}

					try
					{
						swivelInputs.Width2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Width2 = 0;
					}

					try
					{
						swivelInputs.Width3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth3", "Width3")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Width3 = 0;
					}

					try
					{
						swivelInputs.Thickness1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Thickness1 = 0;
					}

					try
					{
						swivelInputs.Height1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Height1 = 0;
					}

					try
					{
						// Diameter1 is taken as a code-list value, while Diameter2 further down is
						// read as a double.
						swivelInputs.Diameter1 = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsDiameter1", "Diameter1")).PropValue;
					}
					catch
					{
						swivelInputs.Diameter1 = 0;
					}

					try
					{
						swivelInputs.Gap1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsGap1", "Gap1")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Gap1 = 0;
					}

					try
					{
						swivelInputs.Width4 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth4", "Width4")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Width4 = 0;
					}

					try
					{
						swivelInputs.Thickness2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Thickness2 = 0;
					}

					try
					{
						swivelInputs.Height2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight2", "Height2")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Height2 = 0;
					}

					try
					{
						swivelInputs.Diameter2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsDiameter2", "Diameter2")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Diameter2 = 0;
					}

					try
					{
						// Pin1Diameter and Pin1Length share the IJUAhsPin1 interface and differ
						// only by attribute name. The diameter is read as a code-list value.
						swivelInputs.Pin1Diameter = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue;
					}
					catch
					{
						swivelInputs.Pin1Diameter = 0;
					}

					try
					{
						// Pin1Length is read as a double from the same IJUAhsPin1 interface as
						// Pin1Diameter.
						swivelInputs.Pin1Length = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
					}
					catch
					{
						swivelInputs.Pin1Length = 0;
					}

					try
					{
						// Height3 is read as a code-list value, unlike Height1 and Height2.
						swivelInputs.Height3 = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsHeight3", "Height3")).PropValue;
					}
					catch
					{
						swivelInputs.Height3 = 0;
					}
				}
			}
			catch
			{
				// The same first-error-wins rule as the WBA hole method, with its own localized
				// message id.
				if (ToDoListMessage == null)
				{
					ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(429, "Error in LoadSwivelDataByQuery"));
				}

			}

			// Returned even after a failure, holding the fields read up to that point.
			return swivelInputs;
		}
		/// <summary>
		/// Reads clevis hanger data for the named part. Every attribute read is optional, so the
		/// outer catch handles only failures in the catalog access or the named-object lookup.
		/// </summary>
		public ClevisHangerInputs LoadClevisHangerDataByQuery(String refShapeName)
		{
			ClevisHangerInputs clevesInputs = new ClevisHangerInputs();

			try
			{
				// Unlike the two methods above, this check also rejects null. The null comparison
				// is last, but string == handles null operands, so the earlier comparisons do not
				// throw.
				if (refShapeName != "" && refShapeName != "No Value" && refShapeName != null)
				{
					BusinessObject weldingPad = null;

					Catalog plantCatalog = (Catalog)MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;

					weldingPad = plantCatalog.GetNamedObject(refShapeName);

					// Angle1 comes from an IJOAhs-prefixed interface, like PipeOD in the swivel
					// method. Any read failure leaves it at 0.
					try
					{
						clevesInputs.Angle1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJOAhsAngle1", "Angle1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Angle1 = 0;
					}

					try
					{
						clevesInputs.ClevisTopShp = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsClevisTopShp", "ClevisTopShp")).PropValue;
					}
					catch
					{
						clevesInputs.ClevisTopShp = 0;
					}

					try
					{
						clevesInputs.ClevisBotShp = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsClevisBotShp", "ClevisBotShp")).PropValue;
					}
					catch
					{
						clevesInputs.ClevisBotShp = 0;
					}

					try
					{
						clevesInputs.RodTakeOut = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsRodTakeOut", "RodTakeOut")).PropValue.Value;
					}
					catch
					{
						clevesInputs.RodTakeOut = 0;
					}

					try
					{
						clevesInputs.Height1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight1", "Height1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height1 = 0;
					}
					try
					{
						clevesInputs.Diameter1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsDiameter1", "Diameter1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Diameter1 = 0;
					}
					try
					{
						clevesInputs.Width1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth1", "Width1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Width1 = 0;
					}

					try
					{
						clevesInputs.Thickness1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness1", "Thickness1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Thickness1 = 0;
					}
					try
					{
						clevesInputs.Width2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsWidth2", "Width2")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Width2 = 0;
					}
					try
					{
						clevesInputs.Thickness2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness2", "Thickness2")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Thickness2 = 0;
					}

					try
					{
						// In this method Pin1Diameter is read as a double, whereas the swivel
						// method reads the same attribute as a code-list value.
						clevesInputs.Pin1Diameter = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsPin1", "Pin1Diameter")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Pin1Diameter = 0;
					}

					try
					{
						clevesInputs.Pin1Length = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsPin1", "Pin1Length")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Pin1Length = 0;
					}

					try
					{
						clevesInputs.Height2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight2", "Height2")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height2 = 0;
					}
					try
					{
						// Height3 is the one code-list value among the Height fields here;
						// Height1, Height2 and Height4 to Height8 are doubles.
						clevesInputs.Height3 = ((PropertyValueCodelist)weldingPad.GetPropertyValue("IJUAhsHeight3", "Height3")).PropValue;
					}
					catch
					{
						clevesInputs.Height3 = 0;
					}
					try
					{
						clevesInputs.Height4 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight4", "Height4")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height4 = 0;
					}

					try
					{
						clevesInputs.Length1 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength1", "Length1")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Length1 = 0;
					}
					try
					{
						clevesInputs.Length2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength2", "Length2")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Length2 = 0;
					}
					try
					{
						clevesInputs.Length3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsLength3", "Length3")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Length3 = 0;
					}
					try
					{
						clevesInputs.Height5 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight5", "Height5")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height5 = 0;
					}
					try
					{
						clevesInputs.Height6 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight6", "Height6")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height6 = 0;
					}

					try
					{
						clevesInputs.Height7 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight7", "Height7")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height7 = 0;
					}
					try
					{
						clevesInputs.Thickness3 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness3", "Thickness3")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Thickness3 = 0;
					}
					try
					{
						clevesInputs.Height8 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsHeight8", "Height8")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Height8 = 0;
					}
					try
					{
						clevesInputs.Thickness4 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsThickness4", "Thickness4")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Thickness4 = 0;
					}

					try
					{
						// Pin2Diameter and Pin2Length both come from the IJUAhsPin2 interface,
						// mirroring the Pin1 pair.
						clevesInputs.Pin2Diameter = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsPin2", "Pin2Diameter")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Pin2Diameter = 0;
					}

					try
					{
						clevesInputs.Pin2Length = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsPin2", "Pin2Length")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Pin2Length = 0;
					}

					try
					{
						clevesInputs.Diameter2 = (double)((PropertyValueDouble)weldingPad.GetPropertyValue("IJUAhsDiameter2", "Diameter2")).PropValue.Value;
					}
					catch
					{
						clevesInputs.Diameter2 = 0;
					}
				}
			}
			catch
			{
				// Reached only if the catalog or the named object cannot be obtained, because
				// every attribute read has its own catch. It keeps any earlier message.
				if (ToDoListMessage == null)
				{
					ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(428, "Error in LoadClevisHangerDataByQuery"));
				}

			}
			// If the name was filtered out, this object has every field at its default value.
			return clevesInputs;
		}

		/// <summary>
		/// Appends 48 spreader-beam inputs under consecutive indices, beginning at startIndex.
		/// endIndex receives the index of the last input added, not the next free one. For example,
		/// startIndex 10 gives indices 10 to 57 and endIndex 57, so a caller adding more inputs
		/// should start at endIndex + 1.
		/// </summary>
		public void AddSpreaderBeamInputs(int startIndex, out int endIndex, List<Input> additionalInputs)
		{
			try
			{
				// The first input uses startIndex as passed in. Every later call increments
				// startIndex inside its argument list before the constructor runs, so the order of
				// these lines defines the index of each input.
				additionalInputs.Add(new InputDouble(startIndex, "Diameter1", "Diameter1", 0, false));
				// The defaults are 0 for InputDouble and "" for InputString. Moving, inserting or
				// removing a line shifts the index of every input after it.
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "ShoeHeight", "ShoeHeight", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopPlacementType", "TopPlacementType", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotPlacementType", "BotPlacementType", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopAtt", "TopAtt", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "TopShape", "TopShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MiddleAtt", "MiddleAtt", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "MiddleShape", "MiddleShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BottomAtt", "BottomAtt", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "BottomShape", "BottomShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopCon", "TopCon", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "TopConShape", "TopConShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MiddleCon", "MiddleCon", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "MidConShape", "MidConShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BottomCon", "BottomCon", 0, false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "BotConShape", "BotConShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopOffsetDef", "TopOffsetDef", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopOff1", "TopOff1", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopOff2", "TopOff2", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotOffsetDef", "BotOffsetDef", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BottomOff1", "BottomOff1", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BottomOff2", "BottomOff2", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MiddleOffsetDef", "MiddleOffsetDef", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MiddleOff", "MiddleOff", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopAtt1Orient", "TopAtt1Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MidAtt1Orient", "MidAtt1Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotAtt1Orient", "BotAtt1Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopAtt2Orient", "TopAtt2Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MidAtt2Orient", "MidAtt2Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotAtt2Orient", "BotAtt2Orient", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopCon1Rot", "TopCon1Rot", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "TopCon2Rot", "TopCon2Rot", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MidCon1Rot", "MidCon1Rot", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "MidCon2Rot", "MidCon2Rot", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotCon1Rot", "BotCon1Rot", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "BotCon2Rot", "BotCon2Rot", 0, false));
				// The groups that follow (steel section, stiffener and multiple placement, end
				// plate) continue the same index sequence without a gap.
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Length", "Length", 0, false));

				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "SteelName", "SteelName", "", false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "SteelType", "SteelType", "", false));
				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "SteelStandard", "SteelStandard", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "SteelAngle", "SteelAngle", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "SteelCpoint", "SteelCpoint", 0, false));

				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "Stiffener", "Stiffener", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Multi1Qty", "Multi1Qty", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Multi1LocateBy", "Multi1LocateBy", 0, false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "Multi1Location", "Multi1Location", 0, false));

				additionalInputs.Add(new InputString(startIndex = startIndex + 1, "EndPlateShape", "EndPlateShape", "", false));
				additionalInputs.Add(new InputDouble(startIndex = startIndex + 1, "EndPlateVerticalOffset", "EndPlateVerticalOffset", 0, false));
			}
			catch
			{
				ToDoListMessage = new ToDoListMessage(ToDoMessageTypes.ToDoMessageError, SmartPartLocalizer.GetString(435, "Error in AddSpreaderBeamInputs"));
			}

			// After a failure, endIndex still receives the last index value reached, which may
			// belong to an input whose constructor threw before it was added.
			endIndex = startIndex;
		}
	}
}
