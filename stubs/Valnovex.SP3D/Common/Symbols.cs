// Stand-in for the CAD system's symbol framework (Valnovex.SP3D.Common.Middle): the input and
// output declarations a symbol class carries, and the containers the host fills and reads back.
using System;
using System.Collections.Generic;

namespace Valnovex.SP3D.Common.Middle
{
    public enum AspectID { SimplePhysical = 1 }
    public enum CacheOptionType { NonCached, Cached, Cacheable, Generic }

    [AttributeUsage(AttributeTargets.Class)]
    public class VariableOutputsAttribute : Attribute { }

    [AttributeUsage(AttributeTargets.Class)]
    public class CacheOptionAttribute : Attribute
    {
        public CacheOptionType Option { get; private set; }
        public CacheOptionAttribute(CacheOptionType option) { Option = option; }
    }

    /// <summary>An input slot of a symbol: its index, name and current value.</summary>
    public abstract class Input
    {
        public int Index { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
        protected Input(int index, string name, string description) { Index = index; Name = name; Description = description; }
        public abstract object ObjectValue { get; set; }
    }

    public class InputDouble : Input
    {
        public double DefaultValue { get; private set; }
        public InputDouble(int index, string name, string description) : this(index, name, description, 0, false) { }
        public InputDouble(int index, string name, string description, double defaultValue) : this(index, name, description, defaultValue, false) { }
        public InputDouble(int index, string name, string description, double defaultValue, bool isOptional)
            : base(index, name, description) { DefaultValue = defaultValue; Value = defaultValue; }
        public double Value { get; set; }
        public override object ObjectValue { get { return Value; } set { Value = Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture); } }
    }

    public class InputString : Input
    {
        public string DefaultValue { get; private set; }
        public InputString(int index, string name, string description, string defaultValue) : this(index, name, description, defaultValue, false) { }
        public InputString(int index, string name, string description, string defaultValue, bool isOptional)
            : base(index, name, description) { DefaultValue = defaultValue; Value = defaultValue; }
        public string Value { get; set; }
        public override object ObjectValue { get { return Value; } set { Value = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture); } }
    }

    public class InputCatalogPart : Input
    {
        public InputCatalogPart(int index) : base(index, "CatalogPart", "CatalogPart") { }
        public BusinessObject Value { get; set; }
        public override object ObjectValue { get { return Value; } set { Value = (BusinessObject)value; } }
    }

    [AttributeUsage(AttributeTargets.Field)]
    public class InputDoubleAttribute : Attribute
    {
        public int Index; public string Name; public string Description; public double DefaultValue;
        public InputDoubleAttribute(int index, string name, string description, double defaultValue)
        { Index = index; Name = name; Description = description; DefaultValue = defaultValue; }
        public InputDoubleAttribute(int index, string name, string description, double defaultValue, bool isOptional)
            : this(index, name, description, defaultValue) { }
    }

    [AttributeUsage(AttributeTargets.Field)]
    public class InputStringAttribute : Attribute
    {
        public int Index; public string Name; public string Description; public string DefaultValue;
        public InputStringAttribute(int index, string name, string description, string defaultValue)
        { Index = index; Name = name; Description = description; DefaultValue = defaultValue; }
        public InputStringAttribute(int index, string name, string description, string defaultValue, bool isOptional)
            : this(index, name, description, defaultValue) { }
    }

    [AttributeUsage(AttributeTargets.Field)]
    public class InputCatalogPartAttribute : Attribute
    {
        public int Index;
        public InputCatalogPartAttribute(int index) { Index = index; }
    }

    [AttributeUsage(AttributeTargets.Field)]
    public class AspectAttribute : Attribute
    {
        public string Name; public string Description; public AspectID Id;
        public AspectAttribute(string name, string description, AspectID id) { Name = name; Description = description; Id = id; }
    }

    [AttributeUsage(AttributeTargets.Field, AllowMultiple = true)]
    public class SymbolOutputAttribute : Attribute
    {
        public string Name; public string Description;
        public SymbolOutputAttribute(string name, string description) { Name = name; Description = description; }
    }

    public class OutputDefinition
    {
        public string Name { get; private set; }
        public string Description { get; private set; }
        public OutputDefinition(string name, string description) { Name = name; Description = description; }
    }

    /// <summary>Outputs of one aspect, recorded by name in the order they were first set.</summary>
    public class OutputDictionary : IEnumerable<KeyValuePair<string, object>>
    {
        private readonly List<string> order = new List<string>();
        private readonly Dictionary<string, object> values = new Dictionary<string, object>();

        public object this[string name]
        {
            get { return values[name]; }
            set { if (!values.ContainsKey(name)) order.Add(name); values[name] = value; }
        }

        public void Add(string name, object value)
        {
            if (values.ContainsKey(name)) throw new ArgumentException("Output already set: " + name);
            this[name] = value;
        }

        public bool ContainsKey(string name) { return values.ContainsKey(name); }
        public int Count { get { return order.Count; } }

        public IEnumerator<KeyValuePair<string, object>> GetEnumerator()
        {
            foreach (var n in order) yield return new KeyValuePair<string, object>(n, values[n]);
        }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class AspectDefinition
    {
        public string Name { get; private set; }
        public AspectID Id { get; private set; }
        public AspectDefinition(string name, AspectID id) { Name = name; Id = id; Outputs = new OutputDictionary(); }
        public OutputDictionary Outputs { get; private set; }
    }
}
