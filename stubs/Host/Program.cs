// Stand-in host of the CAD system: starts the project's parts outside the CAD system.
using System;

namespace Valnovex.SP3D.StandIn.Host
{
    public static class Program
    {
        private const string Usage = "usage: Host symbol <data.xml> <part name> [Name=value ...]\n" +
                                     "       Host command <data.xml> [name of an object to select ...]";

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length >= 3 && args[0] == "symbol")
            {
                string[] values = new string[args.Length - 3];
                Array.Copy(args, 3, values, 0, values.Length);
                return SymbolMode.Run(args[1], args[2], values, Console.Out);
            }
            if (args.Length >= 2 && args[0] == "command")
            {
                // Windows always names a TEMP folder; the command writes its final log there.
                if (Environment.GetEnvironmentVariable("TEMP") == null)
                    Environment.SetEnvironmentVariable("TEMP", System.IO.Path.GetTempPath().TrimEnd('/'));
                string[] names = new string[args.Length - 2];
                Array.Copy(args, 2, names, 0, names.Length);
                return CommandMode.RunInCadDomain(args[1], "S3DObdazo.Obdazo, S3DObdazo", names);
            }
            Console.Error.WriteLine(Usage);
            return 2;
        }
    }
}
