// Stand-in for the external planners QPlan and QNest, which the BOM dialog starts with the
// text BOM it has just written. The real programs can't be had; this one only records what it
// was handed: one line per start, in <ProgramName>.handed.txt beside the program, with the
// arguments and, for each argument naming a file, that the file exists and its number of lines.
using System;
using System.IO;
using System.Reflection;

namespace PlannerStandIn
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            var exe = Assembly.GetEntryAssembly().Location;
            var name = Path.GetFileNameWithoutExtension(exe);
            var record = Path.Combine(Path.GetDirectoryName(exe), name + ".handed.txt");
            var line = name + " |";
            foreach (var arg in args)
            {
                line += " " + arg;
                if (File.Exists(arg)) line += " (" + File.ReadAllLines(arg).Length + " lines)";
            }
            File.AppendAllText(record, line + Environment.NewLine);
            return 0;
        }
    }
}
