// Stand-in for the CAD system's business objects (Valnovex.SP3D.Common.Middle): objects with an id,
// a name, interfaces holding typed property values, and named relationships.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Common.Middle
{
    public enum PortType { Primary, Secondary }

    public interface IPort { }

    public interface IRange
    {
        RangeBox Range { get; }
    }

    public class RangeBox
    {
        public Position Low { get; private set; }
        public Position High { get; private set; }
        public RangeBox(Position low, Position high) { Low = low; High = high; }
        public override string ToString() { return Low + " - " + High; }
    }

    public interface ISystemChild
    {
        ISystem SystemParent { get; }
    }

    public interface ISystem
    {
        ReadOnlyCollection<ISystemChild> SystemChildren { get; }
    }

    public class InterfaceInformation
    {
        public string Name { get; private set; }
        public InterfaceInformation(string name) { Name = name; }
    }

    public class PropertyInformation
    {
        public string Name { get; private set; }
        public InterfaceInformation InterfaceInfo { get; private set; }
        /// <summary>Codelist of a codelist property, else null.</summary>
        public CodelistInformation CodeListInfo { get; internal set; }
        public PropertyInformation(string interfaceName, string name) { InterfaceInfo = new InterfaceInformation(interfaceName); Name = name; }
    }

    public abstract class PropertyValue
    {
        public PropertyInformation PropertyInfo { get; internal set; }
        public abstract object ObjectValue { get; }
        public override string ToString() { return Convert.ToString(ObjectValue, CultureInfo.InvariantCulture); }

        /// <summary>A value of the same kind as this one, holding value.</summary>
        internal abstract PropertyValue WithValue(object value);
    }

    public class PropertyValueDouble : PropertyValue
    {
        public double? PropValue { get; set; }
        public PropertyValueDouble(double? value) { PropValue = value; }
        public override object ObjectValue { get { return PropValue; } }
        internal override PropertyValue WithValue(object value)
        {
            return new PropertyValueDouble(value == null ? (double?)null : Convert.ToDouble(value, CultureInfo.InvariantCulture)) { PropertyInfo = PropertyInfo };
        }
    }

    public class PropertyValueInt : PropertyValue
    {
        public int? PropValue { get; set; }
        public PropertyValueInt(int? value) { PropValue = value; }
        public override object ObjectValue { get { return PropValue; } }
        internal override PropertyValue WithValue(object value)
        {
            return new PropertyValueInt(value == null ? (int?)null : Convert.ToInt32(value, CultureInfo.InvariantCulture)) { PropertyInfo = PropertyInfo };
        }
    }

    public class PropertyValueString : PropertyValue
    {
        public string PropValue { get; set; }
        public PropertyValueString(string value) { PropValue = value; }
        public override object ObjectValue { get { return PropValue; } }
        internal override PropertyValue WithValue(object value)
        {
            return new PropertyValueString(Convert.ToString(value, CultureInfo.InvariantCulture)) { PropertyInfo = PropertyInfo };
        }
    }

    public class PropertyValueBoolean : PropertyValue
    {
        public bool? PropValue { get; set; }
        public PropertyValueBoolean(bool? value) { PropValue = value; }
        public override object ObjectValue { get { return PropValue; } }
        internal override PropertyValue WithValue(object value)
        {
            return new PropertyValueBoolean(value == null ? (bool?)null : Convert.ToBoolean(value, CultureInfo.InvariantCulture)) { PropertyInfo = PropertyInfo };
        }
    }

    public class PropertyValueCodelist : PropertyValue
    {
        public int PropValue { get; set; }
        public PropertyValueCodelist(int value) { PropValue = value; }
        public override object ObjectValue { get { return PropValue; } }
        internal override PropertyValue WithValue(object value)
        {
            return new PropertyValueCodelist(Convert.ToInt32(value, CultureInfo.InvariantCulture)) { PropertyInfo = PropertyInfo };
        }
    }

    public class RelationCollection
    {
        public ReadOnlyCollection<BusinessObject> TargetObjects { get; private set; }
        public RelationCollection(IList<BusinessObject> targets) { TargetObjects = new ReadOnlyCollection<BusinessObject>(targets); }
    }

    public class BusinessObject
    {
        private static int lastId;
        private readonly List<PropertyValue> properties = new List<PropertyValue>();
        private readonly Dictionary<string, List<BusinessObject>> relations = new Dictionary<string, List<BusinessObject>>();

        public BusinessObject() : this(null) { }
        public BusinessObject(string name)
        {
            lastId++;
            ObjectID = "{" + lastId.ToString("X8") + "-0000-0000-0000-000000000000}";
            Name = name;
        }

        public string ObjectID { get; set; }
        public string Name { get; set; }
        public bool IsDeleted { get; private set; }
        public override string ToString() { return Name ?? GetType().Name + " " + ObjectID; }

        private readonly HashSet<string> interfaces = new HashSet<string>();

        public bool SupportsInterface(string interfaceName)
        {
            return interfaces.Contains(interfaceName) || properties.Any(p => p.PropertyInfo.InterfaceInfo.Name == interfaceName);
        }

        /// <summary>Gives the object an interface without properties (stand-in set-up).</summary>
        public void AddInterface(string interfaceName) { interfaces.Add(interfaceName); }

        public ReadOnlyCollection<PropertyValue> GetAllProperties() { return properties.AsReadOnly(); }

        public PropertyValue GetPropertyValue(string interfaceName, string propertyName)
        {
            var p = Find(interfaceName, propertyName);
            if (p == null) throw new ArgumentException("Property not found: " + interfaceName + "::" + propertyName + " on " + this);
            return p;
        }

        private PropertyValue Find(string interfaceName, string propertyName)
        {
            return properties.FirstOrDefault(p => p.PropertyInfo.InterfaceInfo.Name == interfaceName && p.PropertyInfo.Name == propertyName);
        }

        /// <summary>Sets a value of an interface the object supports, converting it to the property's kind.</summary>
        public void SetPropertyValue(object value, string interfaceName, string propertyName)
        {
            var p = Find(interfaceName, propertyName);
            if (p == null) throw new ArgumentException("Property not found: " + interfaceName + "::" + propertyName + " on " + this);
            var changed = p.WithValue(value);
            properties[properties.IndexOf(p)] = changed;
            ModelEvents.Record(() => properties[properties.IndexOf(changed)] = p);
            ModelEvents.Changed(this);
        }

        /// <summary>Gives the object an interface property (stand-in set-up, not a CAD call).</summary>
        public void AddProperty(string interfaceName, string propertyName, PropertyValue value)
        {
            value.PropertyInfo = new PropertyInformation(interfaceName, propertyName) { CodeListInfo = value.PropertyInfo == null ? null : value.PropertyInfo.CodeListInfo };
            var old = Find(interfaceName, propertyName);
            if (old != null) properties.Remove(old);
            properties.Add(value);
        }

        public RelationCollection GetRelationship(string relationName, string roleName)
        {
            List<BusinessObject> list;
            if (!relations.TryGetValue(relationName + "|" + roleName, out list)) list = new List<BusinessObject>();
            return new RelationCollection(list.Where(o => !o.IsDeleted).ToList());
        }

        /// <summary>Relates target to this object (stand-in set-up).</summary>
        public void Relate(string relationName, string roleName, BusinessObject target)
        {
            List<BusinessObject> list;
            string key = relationName + "|" + roleName;
            if (!relations.TryGetValue(key, out list)) relations[key] = list = new List<BusinessObject>();
            list.Add(target);
        }

        public virtual void Delete()
        {
            IsDeleted = true;
            foreach (var child in GetRelationship("AssemblyHierarchy", "IsChildOf").TargetObjects) child.Delete();
            ModelEvents.Deleted(this);
        }

        /// <summary>Copies the interfaces of source onto this object (stand-in set-up).</summary>
        public void CopyPropertiesFrom(BusinessObject source)
        {
            foreach (var i in source.interfaces) interfaces.Add(i);
            foreach (var p in source.properties)
            {
                var copy = p.WithValue(p.ObjectValue);
                copy.PropertyInfo = p.PropertyInfo;
                properties.RemoveAll(o => o.PropertyInfo.InterfaceInfo.Name == p.PropertyInfo.InterfaceInfo.Name && o.PropertyInfo.Name == p.PropertyInfo.Name);
                properties.Add(copy);
            }
        }

        internal void Undelete() { IsDeleted = false; }
        internal void MarkDeleted() { IsDeleted = true; }
    }
}
