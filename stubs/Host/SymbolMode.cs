// Stand-in host, symbol mode: drives one support symbol as the CAD system would and prints what it built.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.ReferenceData.Middle;
using Valnovex.SP3D.ReferenceData.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.StandIn.Host
{
    public static class SymbolMode
    {
        /// <summary>
        /// Loads the data file, places a component of the named part (occurrence values given as
        /// Name=value override the part's), runs its symbol, weight and CG, and BOM description.
        /// </summary>
        public static int Run(string dataFile, string partName, string[] occurrenceValues, TextWriter output)
        {
            ModelFile.Load(dataFile);
            Part part = new CatalogBaseHelper().GetPart(partName);
            var component = new SupportComponent(part, new Position(0, 0, 0), null);
            foreach (var assignment in occurrenceValues)
            {
                int eq = assignment.IndexOf('=');
                string name = assignment.Substring(0, eq), value = assignment.Substring(eq + 1);
                var property = component.GetAllProperties().FirstOrDefault(p => p.PropertyInfo.Name == name);
                if (property == null) throw new ArgumentException("The occurrence of " + partName + " has no property " + name);
                component.SetPropertyValue(value, property.PropertyInfo.InterfaceInfo.Name, name);
            }
            ModelEvents.Commit();
            output.WriteLine("Part " + part.Name);

            if (!string.IsNullOrEmpty(part.SymbolDefinition))
            {
                var symbol = (HangerComponentSymbolDefinition)Create(part.SymbolDefinition);
                output.WriteLine("Symbol " + part.SymbolDefinition);
                symbol.Evaluate(part, component);
                foreach (var input in symbol.Inputs.Where(i => !(i is InputCatalogPart)))
                    output.WriteLine(string.Format(CultureInfo.InvariantCulture, "  input {0} {1} = {2}", input.Index, input.Name, input.ObjectValue));
                foreach (var aspect in symbol.Aspects)
                {
                    output.WriteLine("Aspect " + aspect.Name + ": " + aspect.Outputs.Count + " outputs");
                    foreach (var o in aspect.Outputs) output.WriteLine("  " + o.Key + " " + Describe(o.Value));
                }
                if (symbol.ToDoListMessage != null) output.WriteLine("ToDo " + symbol.ToDoListMessage);
                var weight = symbol as ICustomWeightCG;
                if (weight != null)
                {
                    weight.EvaluateWeightCG(component);
                    output.WriteLine(string.Format(CultureInfo.InvariantCulture, "Weight {0} CG {1}", component.Weight, component.CenterOfGravity));
                }
            }
            if (!string.IsNullOrEmpty(part.BomDefinition))
            {
                var bom = Create(part.BomDefinition);
                output.WriteLine("BOM " + ((ICustomHgrBOMDescription)bom).BOMDescription(component));
                var todo = ((HangerComponentSymbolDefinition)bom).ToDoListMessage;
                if (todo != null) output.WriteLine("ToDo " + todo);
            }
            return 0;
        }

        private static object Create(string className)
        {
            return Activator.CreateInstance(typeof(Valnovex.SP3D.Content.Support.Symbols.SmartPartComponentDefinition).Assembly.GetType(className, true));
        }

        public static string Describe(object output)
        {
            var port = output as Port;
            if (port != null) return "Port origin " + port.Origin + " x " + port.XAxis + " z " + port.ZAxis;
            return output == null ? "(nothing)" : output.ToString();
        }
    }
}
