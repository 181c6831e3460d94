// Stand-in for model objects of the CAD system outside supports: systems (Valnovex.SP3D.Common.Middle),
// pipe features (Valnovex.SP3D.Route.Middle) and structure members (Valnovex.SP3D.Structure.Middle).
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;

namespace Valnovex.SP3D.Common.Middle
{
    /// <summary>A system of the model hierarchy (plant root, area, unit, pipeline ...).</summary>
    public class SystemObject : BusinessObject, ISystem, ISystemChild
    {
        private readonly List<ISystemChild> children = new List<ISystemChild>();
        public SystemObject(string name) : base(name) { }

        public ReadOnlyCollection<ISystemChild> SystemChildren
        {
            get { return children.Where(c => !((BusinessObject)c).IsDeleted).ToList().AsReadOnly(); }
        }

        public ISystem SystemParent { get; private set; }

        public void AddChild(ISystemChild child)
        {
            children.Add(child);
            if (child is SystemObject) ((SystemObject)child).SystemParent = this;
            if (child is Support.Middle.DesignSupport) ((Support.Middle.DesignSupport)child).SystemParent = this;
        }
    }

    public class BOCollection : Collection<BusinessObject>
    {
        public event System.Action Changed;
        protected override void InsertItem(int index, BusinessObject item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        private void OnChanged() { if (Changed != null) Changed(); }
    }
}

namespace Valnovex.SP3D.Route.Middle
{
    public class RouteFeature : BusinessObject, ISystemChild
    {
        public RouteFeature(string name) : base(name) { }
        public ISystem SystemParent { get { return null; } }
    }

    public class PipeStraightFeature : RouteFeature
    {
        private readonly Position start, end;
        public PipeStraightFeature(string name, Position start, Position end) : base(name) { this.start = start; this.end = end; }
        public Position StartLocation { get { return new Position(start); } }
        public Position EndLocation { get { return new Position(end); } }
    }
}

namespace Valnovex.SP3D.Structure.Middle
{
    public class MemberPart : BusinessObject, ISystemChild
    {
        public MemberPart(string name, Position start, Position end) : base(name) { StartPoint = start; EndPoint = end; }
        public Position StartPoint { get; private set; }
        public Position EndPoint { get; private set; }
        public ISystem SystemParent { get { return null; } }
    }
}

namespace Valnovex.SP3D.Structure.Middle.Services
{
    /// <summary>A cross section swept along a curve: kept as one surface holding the section and path.</summary>
    public class CrossSectionSurface3d : Surface3d
    {
        public CrossSectionSurface3d(CrossSection section, ICurve path, int cardinalPoint, bool mirror, double angle)
            : base("Section", section.Name, "Path", path, "CardinalPoint", cardinalPoint, "Mirror", mirror, "Angle", angle) { }
    }

    public class CrossSectionServices
    {
        public Collection<ISurface> GetProjectionSurfacesFromCrossSection(CrossSection section, ICurve path, int cardinalPoint, bool mirror, double angle, SweepOptions options)
        {
            return new Collection<ISurface> { new CrossSectionSurface3d(section, path, cardinalPoint, mirror, angle) };
        }
    }
}
