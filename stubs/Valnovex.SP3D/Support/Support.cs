// Stand-in for the CAD system's support objects (Valnovex.SP3D.Support.Middle): the base class of
// support symbols and the way the host drives one, ports, design supports and their components.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Route.Middle;

namespace Valnovex.SP3D.Support.Middle
{
    public interface ICustomHgrBOMDescription
    {
        string BOMDescription(BusinessObject supportOrComponent);
    }

    /// <summary>
    /// Base of support symbols. The host calls Evaluate: it fills every input from the catalog part
    /// (and the occurrence, whose values win) by input name, makes the aspects and runs
    /// ConstructOutputs.
    /// </summary>
    public abstract class HangerComponentSymbolDefinition
    {
        private readonly SortedDictionary<int, Input> inputs = new SortedDictionary<int, Input>();
        private readonly List<AspectDefinition> aspects = new List<AspectDefinition>();

        public ToDoListMessage ToDoListMessage { get; set; }
        public SP3DConnection OccurrenceConnection { get; private set; }
        public BusinessObject Occurrence { get; private set; }

        public virtual IEnumerable<Input> AdditionalInputs { get { return new List<Input>(); } }
        public virtual IEnumerable<OutputDefinition> AdditionalOutputs(string aspectName) { return new List<OutputDefinition>(); }
        protected virtual void ConstructOutputs() { }

        public ReadOnlyCollection<AspectDefinition> Aspects { get { return aspects.AsReadOnly(); } }
        public IEnumerable<Input> Inputs { get { return inputs.Values; } }

        public double GetDoubleInputValue(int index) { return ((InputDouble)inputs[index]).Value; }
        public string GetStringInputValue(int index) { return ((InputString)inputs[index]).Value; }

        public void Evaluate(BusinessObject part, BusinessObject occurrence)
        {
            Occurrence = occurrence;
            OccurrenceConnection = MiddleServiceProvider.SiteMgr == null ? null : MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel;
            ToDoListMessage = null;
            inputs.Clear();
            aspects.Clear();
            foreach (var field in GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance))
            {
                Input input = null;
                var cp = field.GetCustomAttribute<InputCatalogPartAttribute>();
                var d = field.GetCustomAttribute<InputDoubleAttribute>();
                var s = field.GetCustomAttribute<InputStringAttribute>();
                var a = field.GetCustomAttribute<AspectAttribute>();
                if (cp != null) input = new InputCatalogPart(cp.Index);
                else if (d != null) input = new InputDouble(d.Index, d.Name, d.Description, d.DefaultValue);
                else if (s != null) input = new InputString(s.Index, s.Name, s.Description, s.DefaultValue);
                if (input != null) { inputs[input.Index] = input; field.SetValue(this, input); }
                if (a != null)
                {
                    var aspect = new AspectDefinition(a.Name, a.Id);
                    aspects.Add(aspect);
                    field.SetValue(this, aspect);
                }
            }
            foreach (var input in AdditionalInputs) inputs[input.Index] = input;
            foreach (var input in inputs.Values)
            {
                if (input is InputCatalogPart) { input.ObjectValue = part; continue; }
                var value = FindValue(occurrence, input.Name) ?? FindValue(part, input.Name);
                if (value != null) input.ObjectValue = value is PropertyValueCodelist ? ((PropertyValueCodelist)value).PropValue : value.ObjectValue;
            }
            ConstructOutputs();
        }

        private static PropertyValue FindValue(BusinessObject o, string name)
        {
            if (o == null) return null;
            return o.GetAllProperties().FirstOrDefault(p => p.PropertyInfo.Name == name && p.ObjectValue != null);
        }
    }

    /// <summary>A connection point of a part or component, shown to the model as IJHgrPort.</summary>
    public class Port : BusinessObject, IPort
    {
        public Port(SP3DConnection connection, BusinessObject part, string name, Position origin, Vector xAxis, Vector zAxis) : base(name)
        {
            Origin = origin; XAxis = xAxis; ZAxis = zAxis;
            AddProperty("IJHgrPort", "Name", new PropertyValueString(name));
        }

        private Position origin;
        private Vector xAxis, zAxis;
        public Position Origin { get { return new Position(origin); } private set { origin = value; } }
        public Vector XAxis { get { return new Vector(xAxis); } private set { xAxis = value; } }
        public Vector ZAxis { get { return new Vector(zAxis); } private set { zAxis = value; } }

        public void Transform(Matrix4X4 matrix)
        {
            Origin = matrix.Transform(Origin); XAxis = matrix.Transform(XAxis); ZAxis = matrix.Transform(ZAxis);
        }

        public Port Copy() { return new Port(null, null, Name, new Position(Origin), new Vector(XAxis), new Vector(ZAxis)); }
    }

    /// <summary>A part placed on a design support: the part's ports and occurrence interfaces.</summary>
    public class SupportComponent : BusinessObject, IRange
    {
        private List<Port> ports;

        public SupportComponent(Part part, Position position, Position secondPosition) : base(part.Name)
        {
            Part = part;
            CopyPropertiesFrom(part.OccurrenceTemplate);
            if (!SupportsInterface("IJHgr3rdParty"))
            {
                AddProperty("IJHgr3rdParty", "ControlledBy3rdParty", new PropertyValueBoolean(false));
                AddProperty("IJHgr3rdParty", "PluginAssyInfo", new PropertyValueString(""));
                AddProperty("IJHgr3rdParty", "ProgVersion", new PropertyValueString(""));
            }
            Relate("madeFrom", "part", part);
            ports = part.Ports.Select(p => p.Copy()).ToList();
            var m = new Matrix4X4();
            if (secondPosition != null && secondPosition.DistanceToPoint(position) > 1e-9)
            {
                Vector d = secondPosition.Subtract(position);
                m.Rotate(new Vector(1, 0, 0).Angle(new Vector(d.X, d.Y, 0), new Vector(0, 0, 1)), new Vector(0, 0, 1));
            }
            m.Translate(new Vector(position.X, position.Y, position.Z));
            foreach (var p in ports) p.Transform(m);
        }

        public Part Part { get; private set; }
        public double? Weight { get; private set; }
        public Position CenterOfGravity { get; private set; }

        public void SetWeightAndCOG(double weight, double cogX, double cogY, double cogZ)
        {
            Weight = weight; CenterOfGravity = new Position(cogX, cogY, cogZ);
        }

        public ReadOnlyCollection<IPort> GetConnectablePorts(PortType type) { return ports.Cast<IPort>().ToList().AsReadOnly(); }
        public IEnumerable<Port> Ports { get { return ports; } }

        public void Transform(Matrix4X4 matrix)
        {
            var before = ports.Select(p => p.Copy()).ToList();
            ModelEvents.Record(() => ports = before);
            ports = ports.Select(p => { var c = p.Copy(); c.Transform(matrix); return c; }).ToList();
        }

        public RangeBox Range { get { return RangeOf(ports.Select(p => p.Origin)); } }

        internal static RangeBox RangeOf(IEnumerable<Position> points)
        {
            var pts = points.ToList();
            return new RangeBox(new Position(pts.Min(p => p.X), pts.Min(p => p.Y), pts.Min(p => p.Z)),
                                new Position(pts.Max(p => p.X), pts.Max(p => p.Y), pts.Max(p => p.Z)));
        }
    }

    /// <summary>A support designed in the model, placed in a system; its components are its children.</summary>
    public class DesignSupport : BusinessObject, ISystemChild, IRange
    {
        private readonly List<BusinessObject> supportingObjects;

        public DesignSupport(BusinessObject system, Collection<RouteFeature> routes, Collection<BusinessObject> supportingObjects, Position position)
            : this(null, position, new Vector(1, 0, 0), new Vector(0, 1, 0), supportingObjects)
        {
            // A new support gets the interfaces of the catalog's "DesignSupport" object, if there is one.
            var catalog = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog;
            var template = catalog.Objects.FirstOrDefault(o => o.Name == "DesignSupport");
            if (template != null) CopyPropertiesFrom(template);
            foreach (var r in routes) Relate("SupportedObjects", "Route", r);
            ((SystemObject)system).AddChild(this);
            MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.Add(this);
            Name = "DesignSupport-" + ObjectID.Substring(1, 8);
        }

        /// <summary>Stand-in set-up from the data file.</summary>
        public DesignSupport(string name, Position position, Vector xAxis, Vector yAxis, IEnumerable<BusinessObject> supportingObjects) : base(name)
        {
            SupportPosition = position; XAxis = xAxis; YAxis = yAxis;
            this.supportingObjects = supportingObjects.ToList();
            AddProperty("IJHgr3rdParty", "ThirdPartySupName", new PropertyValueString(""));
            AddProperty("IJHgr3rdParty", "ProgVersion", new PropertyValueString(""));
        }

        private Position position;
        private Vector xAxis, yAxis;
        public Position SupportPosition { get { return new Position(position); } private set { position = value; } }
        public Vector XAxis { get { return new Vector(xAxis); } private set { xAxis = value; } }
        public Vector YAxis { get { return new Vector(yAxis); } private set { yAxis = value; } }
        public Vector ZAxis { get { return XAxis.Cross(YAxis); } }
        public ReadOnlyCollection<BusinessObject> SupportingObjects { get { return supportingObjects.AsReadOnly(); } }
        public ISystem SystemParent { get; internal set; }

        public void SetUserDefinedName(string name)
        {
            string old = Name;
            ModelEvents.Record(() => Name = old);
            Name = name;
        }

        public SupportComponent AddSupportComponent(Part part, Position position) { return AddSupportComponent(part, position, null); }

        public SupportComponent AddSupportComponent(Part part, Position position, Position secondPosition)
        {
            var c = new SupportComponent(part, position, secondPosition);
            Relate("AssemblyHierarchy", "IsChildOf", c);
            MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.Add(c);
            return c;
        }

        public IEnumerable<SupportComponent> Components
        {
            get { return GetRelationship("AssemblyHierarchy", "IsChildOf").TargetObjects.OfType<SupportComponent>(); }
        }

        public RangeBox Range
        {
            get { return SupportComponent.RangeOf(new[] { SupportPosition }.Concat(Components.SelectMany(c => c.Ports.Select(p => p.Origin)))); }
        }
    }
}
