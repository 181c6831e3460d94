// Stand-in set-up: reads the plant (catalog, codelists, systems, supports, pipes, members) from a
// plain XML data file and makes it the active site of the stand-in CAD system.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.Route.Middle;
using Valnovex.SP3D.Structure.Middle;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.StandIn
{
    public static class ModelFile
    {
        public static Plant Load(string path)
        {
            return Load(XDocument.Load(path).Root);
        }

        public static Plant Load(XElement root)
        {
            var model = new Model("Model");
            var catalog = new Catalog("Catalog");
            var plant = new Plant { Name = (string)root.Attribute("name") ?? "Plant", PlantCatalog = catalog, PlantModel = model };
            var connection = new SP3DConnection("Site");
            var codelists = new Dictionary<string, CodelistInformation>(StringComparer.OrdinalIgnoreCase);
            foreach (var cl in root.Elements("Codelist"))
            {
                var info = new CodelistInformation((string)cl.Attribute("name"), cl.Elements("Item")
                    .Select(i => new CodelistItem((int)i.Attribute("value"), (string)i.Attribute("name"), (string)i.Attribute("display") ?? (string)i.Attribute("name"))).ToList());
                codelists[info.Name] = info;
                foreach (var c in new[] { connection, model, catalog }) c.MetadataMgr.Codelists[info.Name] = info;
            }
            MiddleServiceProvider.SiteMgr = new SiteManager { ActiveSite = new Site { ActivePlant = plant }, Connection = connection };

            foreach (var e in root.Elements("Catalog").Elements())
            {
                BusinessObject o;
                switch (e.Name.LocalName)
                {
                    case "Part":
                        var part = new Part((string)e.Attribute("name"))
                        {
                            SymbolDefinition = (string)e.Attribute("symbol"),
                            BomDefinition = (string)e.Attribute("bom"),
                        };
                        foreach (var p in e.Elements("Port")) part.Ports.Add(new Port(catalog, part, (string)p.Attribute("name"), Pos(p, ""), Vec(p, "x", new Vector(1, 0, 0)), Vec(p, "z", new Vector(0, 0, 1))));
                        foreach (var p in e.Elements("Occurrence")) AddProperty(part.OccurrenceTemplate, p, codelists);
                        o = part;
                        break;
                    case "PartClass":
                        var partClass = new PartClass((string)e.Attribute("name"));
                        foreach (var row in e.Elements("Row"))
                        {
                            var item = new BusinessObject((string)row.Attribute("name"));
                            ReadProperties(item, row, codelists);
                            partClass.Relate("PartClassContainsClassItems", "ClassItem", item);
                        }
                        o = partClass;
                        break;
                    case "CrossSection":
                        o = new CrossSection((string)e.Attribute("name")) { Standard = (string)e.Attribute("standard"), SectionType = (string)e.Attribute("type") };
                        break;
                    default:
                        o = new BusinessObject((string)e.Attribute("name"));
                        break;
                }
                ReadProperties(o, e, codelists);
                catalog.Add(o);
            }

            var rootSystem = root.Element("System");
            if (rootSystem != null) model.RootSystem = ReadSystem(rootSystem, model, codelists);
            ModelEvents.Commit();
            return plant;
        }

        private static SystemObject ReadSystem(XElement e, Model model, Dictionary<string, CodelistInformation> codelists)
        {
            var system = new SystemObject((string)e.Attribute("name"));
            Common(system, e, model, codelists);
            foreach (var c in e.Elements())
            {
                switch (c.Name.LocalName)
                {
                    case "System":
                        system.AddChild(ReadSystem(c, model, codelists));
                        break;
                    case "DesignSupport":
                        var members = c.Elements("Member").Select(m => (BusinessObject)ReadMember(m, model, codelists)).ToList();
                        var support = new DesignSupport((string)c.Attribute("name"), Pos(c, ""), Vec(c, "x", new Vector(1, 0, 0)), Vec(c, "y", new Vector(0, 1, 0)), members);
                        Common(support, c, model, codelists);
                        system.AddChild(support);
                        break;
                    case "PipeStraightFeature":
                        var pipe = new PipeStraightFeature((string)c.Attribute("name"), Pos(c, "1"), Pos(c, "2"));
                        Common(pipe, c, model, codelists);
                        system.AddChild(pipe);
                        break;
                    case "Member":
                        system.AddChild(ReadMember(c, model, codelists));
                        break;
                }
            }
            return system;
        }

        private static MemberPart ReadMember(XElement e, Model model, Dictionary<string, CodelistInformation> codelists)
        {
            var member = new MemberPart((string)e.Attribute("name"), Pos(e, "1"), Pos(e, "2"));
            Common(member, e, model, codelists);
            return member;
        }

        private static void Common(BusinessObject o, XElement e, Model model, Dictionary<string, CodelistInformation> codelists)
        {
            if (e.Attribute("id") != null) o.ObjectID = (string)e.Attribute("id");
            foreach (var i in ((string)e.Attribute("interfaces") ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)) o.AddInterface(i.Trim());
            ReadProperties(o, e, codelists);
            model.Objects.Add(o);
        }

        private static void ReadProperties(BusinessObject o, XElement e, Dictionary<string, CodelistInformation> codelists)
        {
            foreach (var p in e.Elements("Property")) AddProperty(o, p, codelists);
        }

        /// <summary>
        /// A Property element names its interface and property and carries its value in one
        /// attribute that gives the kind: double, int, string, bool or codelist (with list naming
        /// the codelist). An empty double, int or bool is a property without a value.
        /// </summary>
        private static void AddProperty(BusinessObject o, XElement p, Dictionary<string, CodelistInformation> codelists)
        {
            PropertyValue value;
            XAttribute a;
            if ((a = p.Attribute("double")) != null) value = new PropertyValueDouble(a.Value == "" ? (double?)null : double.Parse(a.Value, CultureInfo.InvariantCulture));
            else if ((a = p.Attribute("int")) != null) value = new PropertyValueInt(a.Value == "" ? (int?)null : int.Parse(a.Value, CultureInfo.InvariantCulture));
            else if ((a = p.Attribute("bool")) != null) value = new PropertyValueBoolean(a.Value == "" ? (bool?)null : bool.Parse(a.Value));
            else if ((a = p.Attribute("codelist")) != null)
            {
                value = new PropertyValueCodelist(int.Parse(a.Value, CultureInfo.InvariantCulture));
                CodelistInformation list = null;
                if (p.Attribute("list") != null && !codelists.TryGetValue((string)p.Attribute("list"), out list))
                    throw new FormatException("Unknown codelist " + (string)p.Attribute("list"));
                value.PropertyInfo = new PropertyInformation("", "") { CodeListInfo = list };
            }
            else value = new PropertyValueString((string)p.Attribute("string") ?? "");
            o.AddProperty((string)p.Attribute("interface"), (string)p.Attribute("name"), value);
        }

        private static double D(XElement e, string name)
        {
            var a = e.Attribute(name);
            return a == null ? 0 : double.Parse(a.Value, CultureInfo.InvariantCulture);
        }

        private static Position Pos(XElement e, string suffix) { return new Position(D(e, "x" + suffix), D(e, "y" + suffix), D(e, "z" + suffix)); }

        /// <summary>An axis given as "1 0 0" in the attribute named axisName.</summary>
        private static Vector Vec(XElement e, string axisName, Vector fallback)
        {
            var a = e.Attribute(axisName + "axis");
            if (a == null) return fallback;
            var v = a.Value.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => double.Parse(s, CultureInfo.InvariantCulture)).ToArray();
            return new Vector(v[0], v[1], v[2]);
        }
    }
}
