// Stand-in for the CAD system's middle services (Valnovex.SP3D.Common.Middle.Services): the site,
// plant, catalog and model, codelists, units of measure, to-do messages and localised strings.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;

namespace Valnovex.SP3D.Common.Middle.Services
{
    public interface ICustomWeightCG
    {
        void EvaluateWeightCG(BusinessObject supportComponentBO);
    }

    [AttributeUsage(AttributeTargets.Class)]
    public class SymbolVersionAttribute : Attribute
    {
        public string Version { get; private set; }
        public SymbolVersionAttribute(string version) { Version = version; }
    }

    /// <summary>Message kinds. The code names several kinds in more than one spelling; each spelling
    /// stands for one of the three kinds: error, warning and information.</summary>
    public enum ToDoMessageTypes
    {
        ToDoMessageError = 1,
        ToDoMessageWarning = 2,
        ToDoMessageInformation = 3,
        ToDoMessageTypeError = ToDoMessageError, Error = ToDoMessageError, ERROR = ToDoMessageError, Err = ToDoMessageError,
        Fatal = ToDoMessageError, INCOMPLETEDATA = ToDoMessageError, LOCALIZEBALE_ERROR = ToDoMessageError,
        RESULT_USER_INPUT_ERROR = ToDoMessageError, SmartPartError = ToDoMessageError, TDL_ERROR = ToDoMessageError,
        TDL_INFORMATION_ERROR = ToDoMessageError,
        ToDoMessageTypeWarning = ToDoMessageWarning, Warning = ToDoMessageWarning, WARNING = ToDoMessageWarning,
        LOCALIZEBALE_WARNING = ToDoMessageWarning, TDL_WARNING = ToDoMessageWarning,
        ToDoMessageTypeInformation = ToDoMessageInformation, Info = ToDoMessageInformation, Inf = ToDoMessageInformation,
        DEBUG = ToDoMessageInformation, General = ToDoMessageInformation, SmartPartInformation = ToDoMessageInformation,
        TDL_INFORMATION = ToDoMessageInformation, TDL_TYPE_INFORMATION_MESSAGE = ToDoMessageInformation,
        ToDoMessageAcknowledgement = ToDoMessageInformation, TodoUser = ToDoMessageInformation,
    }

    public class ToDoListMessage
    {
        public ToDoMessageTypes Type { get; private set; }
        public string Text { get; private set; }
        public ToDoListMessage(ToDoMessageTypes type, string text) { Type = type; Text = text; }
        public override string ToString()
        {
            string kind = Type == ToDoMessageTypes.ToDoMessageError ? "Error" : Type == ToDoMessageTypes.ToDoMessageWarning ? "Warning" : "Information";
            return kind + ": " + Text;
        }
    }

    /// <summary>No resources exist outside the CAD system, so every text is its default.</summary>
    public static class CmnLocalizer
    {
        public static string GetString(int id, string defaultText, string resourceName, string assemblyName) { return defaultText; }
    }

    public class NameInfo
    {
        public string Name { get; protected set; }
        public string DisplayName { get; protected set; }
        public string ShortDisplayName { get; protected set; }
    }

    public class CodelistItem : NameInfo
    {
        public int Value { get; private set; }
        public CodelistItem(int value, string name, string displayName)
        {
            Value = value; Name = name; DisplayName = displayName; ShortDisplayName = displayName;
        }
    }

    public class CodelistInformation
    {
        public string Name { get; private set; }
        public ReadOnlyCollection<CodelistItem> CodelistMembers { get; private set; }
        public CodelistInformation(string name, IList<CodelistItem> members) { Name = name; CodelistMembers = new ReadOnlyCollection<CodelistItem>(members); }
        public CodelistItem GetCodelistItem(int value)
        {
            var item = CodelistMembers.FirstOrDefault(m => m.Value == value);
            if (item == null) throw new ArgumentException("No value " + value + " in codelist " + Name);
            return item;
        }
    }

    public class MetadataManager
    {
        internal readonly Dictionary<string, CodelistInformation> Codelists = new Dictionary<string, CodelistInformation>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The codelist of that name, or null.</summary>
        public CodelistInformation GetCodelistInfo(string codelistName, string nameSpace)
        {
            CodelistInformation info;
            return Codelists.TryGetValue(codelistName, out info) ? info : null;
        }
    }

    public class SP3DConnection
    {
        public string Name { get; private set; }
        public SP3DConnection(string name) { Name = name; MetadataMgr = new MetadataManager(); }
        public MetadataManager MetadataMgr { get; private set; }

        public virtual BusinessObject GetNamedObject(string name)
        {
            throw new ArgumentException("No object named " + name + " in " + Name);
        }
    }

    public class Catalog : SP3DConnection
    {
        public Catalog(string name) : base(name) { }
        private readonly Dictionary<string, BusinessObject> named = new Dictionary<string, BusinessObject>();
        internal void Add(BusinessObject o) { named[o.Name] = o; }
        public IEnumerable<BusinessObject> Objects { get { return named.Values; } }

        public override BusinessObject GetNamedObject(string name)
        {
            BusinessObject o;
            if (!named.TryGetValue(name, out o)) throw new ArgumentException("No catalog object named " + name);
            return o;
        }
    }

    public class Model : SP3DConnection
    {
        public Model(string name) : base(name) { }
        public BusinessObject RootSystem { get; internal set; }
        internal readonly List<BusinessObject> Objects = new List<BusinessObject>();
        public IEnumerable<BusinessObject> AllObjects { get { return Objects.Where(o => !o.IsDeleted); } }

        public BusinessObject GetObjectByID(string objectId)
        {
            var o = AllObjects.FirstOrDefault(b => string.Equals(b.ObjectID, objectId, StringComparison.OrdinalIgnoreCase));
            if (o == null) throw new ArgumentException("No object with id " + objectId);
            return o;
        }

        /// <summary>Adds an object made in the model, undone by an abort.</summary>
        public void Add(BusinessObject o)
        {
            Objects.Add(o);
            ModelEvents.Record(() => { o.MarkDeleted(); Objects.Remove(o); });
            ModelEvents.Changed(o);
        }
    }

    public class Plant
    {
        public string Name { get; internal set; }
        public Catalog PlantCatalog { get; internal set; }
        public Model PlantModel { get; internal set; }
    }

    public class Site
    {
        public Plant ActivePlant { get; internal set; }
    }

    public class SiteManager
    {
        public Site ActiveSite { get; internal set; }
        internal SP3DConnection Connection { get; set; }
        public SP3DConnection ConnectSite() { return Connection; }
    }

    public enum UnitType { Distance = 1, DISTANCE = Distance, Angle = 2, Force = 3, Scalar = 4 }
    public enum UnitName { DISTANCE_METER = 1, DISTANCE_MILLIMETER, DISTANCE_INCH, DISTANCE_FOOT }
    public enum PrecisionType { Decimal, Fractional }

    public class UOMFormat
    {
        public PrecisionType PrecisionType { get; set; }
        public int DecimalPrecision { get; set; }
        public int FractionalPrecision { get; set; }
    }

    /// <summary>Distances are held in metres; formatting converts to the named unit.</summary>
    public class UOMManager
    {
        private static readonly Dictionary<string, double> distanceUnits = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase)
        {
            { "m", 1 }, { "mm", 0.001 }, { "cm", 0.01 }, { "in", 0.0254 }, { "ft", 0.3048 },
        };

        public string FormatUnit(UnitType type, double value, UnitName unit)
        {
            switch (unit)
            {
                case UnitName.DISTANCE_MILLIMETER: return (value * 1000).ToString("0.##", CultureInfo.InvariantCulture) + " mm";
                case UnitName.DISTANCE_INCH: return (value / 0.0254).ToString("0.##", CultureInfo.InvariantCulture) + " in";
                case UnitName.DISTANCE_FOOT: return (value / 0.3048).ToString("0.###", CultureInfo.InvariantCulture) + " ft";
                default: return value.ToString("0.####", CultureInfo.InvariantCulture) + " m";
            }
        }

        /// <summary>Reads a number with an optional distance unit, e.g. "250 mm", and returns metres.</summary>
        public double ParseUnit(UnitType type, string text)
        {
            string t = text.Trim();
            int i = t.Length;
            while (i > 0 && char.IsLetter(t[i - 1])) i--;
            string unit = t.Substring(i);
            double factor = 1;
            if (unit.Length > 0 && !distanceUnits.TryGetValue(unit, out factor))
                throw new FormatException("Unknown unit: " + unit);
            return double.Parse(t.Substring(0, i).Trim(), CultureInfo.InvariantCulture) * factor;
        }

        public UOMFormat GetDefaultUnitFormat(UnitType type) { return new UOMFormat { DecimalPrecision = 2, FractionalPrecision = 16 }; }
    }

    public enum LogLevel { Information, Warning, Error }

    public class ErrorLog
    {
        public readonly List<string> Entries = new List<string>();
        public void Log(LogLevel level, string a, string b, string category, string message, string c, string file, int line)
        {
            Entries.Add(level + " " + category + ": " + message);
        }
    }

    public static class MiddleServiceProvider
    {
        public static SiteManager SiteMgr { get; internal set; }
        public static UOMManager UOMMgr { get; private set; }
        public static ErrorLog ErrorLogger { get; private set; }
        static MiddleServiceProvider()
        {
            UOMMgr = new UOMManager();
            ErrorLogger = new ErrorLog();
        }
    }

    /// <summary>Undo journal of the stand-in model: what was changed since the last commit.</summary>
    public static class ModelEvents
    {
        private static readonly List<Action> undo = new List<Action>();
        public static event Action<BusinessObject> ObjectChanged;

        public static void Record(Action undoAction) { undo.Add(undoAction); }
        internal static void Changed(BusinessObject o) { if (ObjectChanged != null) ObjectChanged(o); }
        internal static void Deleted(BusinessObject o) { Record(o.Undelete); Changed(o); }

        public static void Commit() { undo.Clear(); }
        public static void Abort()
        {
            for (int i = undo.Count - 1; i >= 0; i--) undo[i]();
            undo.Clear();
            Changed(null);
        }
    }
}
