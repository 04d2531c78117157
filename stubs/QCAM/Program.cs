// Stand-in for the CAM program that 014_ElriNia starts after an export (the real one can't be had).
// It does no CAM work: it records what it was handed, one line per start, in QCAM.received.txt
// beside this program: the argument, and the INI files found there (the one file, or those in the
// folder and its subfolders).
using System;
using System.IO;
using System.Linq;

namespace QCAM
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            string record = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QCAM.received.txt");
            string arg = string.Join(" ", args);
            string path = arg.Replace('\\', Path.DirectorySeparatorChar);
            string[] inis = new string[0];
            try
            {
                if (Directory.Exists(path))
                    inis = Directory.GetFiles(path, "*.ini", SearchOption.AllDirectories);
                else if (File.Exists(path))
                    inis = new[] { path };
            }
            catch (IOException) { }   // the folder went away meanwhile: the argument is still recorded
            File.AppendAllText(record, "ARG " + arg + Environment.NewLine
                + string.Concat(inis.OrderBy(f => f, StringComparer.Ordinal).Select(f => "INI " + f + Environment.NewLine)));
            return 0;
        }
    }
}
