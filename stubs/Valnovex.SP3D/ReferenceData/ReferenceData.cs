// Stand-in for the CAD system's reference data (Valnovex.SP3D.ReferenceData.Middle): catalog parts,
// part classes with their rows, cross sections, and the helpers that find them in the catalog.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.ReferenceData.Middle
{
    /// <summary>A catalog part: its properties, its ports, and the interfaces a placed occurrence gets.</summary>
    public class Part : BusinessObject
    {
        public Part(string name) : base(name) { Ports = new List<Port>(); OccurrenceTemplate = new BusinessObject(name); }
        /// <summary>Full name of the symbol class that draws the part.</summary>
        public string SymbolDefinition { get; set; }
        /// <summary>Full name of the class that writes the part's BOM description.</summary>
        public string BomDefinition { get; set; }
        public List<Port> Ports { get; private set; }
        public BusinessObject OccurrenceTemplate { get; private set; }
    }

    /// <summary>A part class; its rows are reached through PartClassContainsClassItems / ClassItem.</summary>
    public class PartClass : BusinessObject
    {
        public PartClass(string name) : base(name) { }
    }

    public class CrossSection : BusinessObject
    {
        public CrossSection(string name) : base(name) { }
        public string Standard { get; set; }
        public string SectionType { get; set; }
    }
}

namespace Valnovex.SP3D.ReferenceData.Middle.Services
{
    public class CatalogBaseHelper
    {
        public CatalogBaseHelper() { }
        public CatalogBaseHelper(SP3DConnection connection) { }

        private static Catalog Catalog { get { return MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog; } }

        public Part GetPart(string partNumber)
        {
            var part = Catalog.GetNamedObject(partNumber) as Part;
            if (part == null) throw new ArgumentException(partNumber + " is not a part.");
            return part;
        }

        public BusinessObject GetPartClass(string partClassName)
        {
            var partClass = Catalog.GetNamedObject(partClassName) as PartClass;
            if (partClass == null) throw new ArgumentException(partClassName + " is not a part class.");
            return partClass;
        }
    }

    public class CatalogStructHelper
    {
        public CrossSection GetCrossSection(string standard, string sectionName)
        {
            return MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog.Objects.OfType<CrossSection>()
                .First(c => c.Standard == standard && c.Name == sectionName);
        }

        public CrossSection GetCrossSection(string standard, string sectionType, string sectionName)
        {
            return MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantCatalog.Objects.OfType<CrossSection>()
                .First(c => c.Standard == standard && c.SectionType == sectionType && c.Name == sectionName);
        }
    }
}
