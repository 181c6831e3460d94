using System.IO;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.StandIn;
using Valnovex.SP3D.Support.Middle;

// The stand-in CAD system has one active plant per process, so tests run one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Valnovex.SP3D.Content.Support.Symbols.Tests
{
    /// <summary>A component of a catalog part of the sample plant, placed as the CAD system places it.</summary>
    internal sealed class Placed
    {
        public Part Part;
        public SupportComponent Component;

        public Placed(string partName, params (string name, object value)[] occurrenceValues)
        {
            ModelFile.Load(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "sample-plant.xml"));
            Part = new CatalogBaseHelper().GetPart(partName);
            Component = new SupportComponent(Part, new Position(0, 0, 0), null);
            foreach (var (name, value) in occurrenceValues)
            {
                var p = Component.GetAllProperties().First(v => v.PropertyInfo.Name == name);
                Component.SetPropertyValue(value, p.PropertyInfo.InterfaceInfo.Name, name);
            }
        }

        /// <summary>Runs the symbol and returns its first aspect's outputs.</summary>
        public OutputDictionary Run(HangerComponentSymbolDefinition symbol)
        {
            symbol.Evaluate(Part, Component);
            return symbol.Aspects[0].Outputs;
        }

        public static Port Port(OutputDictionary outputs, string name) { return (Port)outputs[name]; }
    }
}
