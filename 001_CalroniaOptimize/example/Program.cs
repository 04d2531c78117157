/*
 * Reads a parts file and a stock file, runs a guillotine 2D optimisation over them and prints one
 * block per result, with the layouts saved as images. Rows drops blank and comment lines and
 * splits each remaining line into trimmed fields. Main then parses those fields by position into
 * parts and stock, fills the settings and attaches Print to OptimizationFinished before it calls
 * StartOptimization. That call raises the event from inside itself, so the printing happens before
 * the using block disposes the optimiser.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using Calronia.Optimize;
using Calronia.Optimize.Enumeration;

namespace Calronia.Optimize.Example
{
    /// <summary>
    /// Reads a parts list and a stock list (semicolon separated, '#' starts a comment line),
    /// optimises them per material, prints the summary and saves the layouts as PNG.
    /// Usage: CalroniaOptimize.Example.exe parts.csv stock.csv [output folder]
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            // With fewer than two paths the program prints the usage line and returns exit code 2,
            // without opening any file.
            if (args.Length < 2)
            {
                Console.WriteLine("usage: CalroniaOptimize.Example.exe parts.csv stock.csv [output folder]");
                return 2;
            }
            // Set before any parsing, so the numbers in both files must use '.' as decimal
            // separator whatever the machine's locale is, and the console output is formatted the
            // same way.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;

            PartList2D parts = new PartList2D();
            // Each part row needs at least eight fields: fields 0, 6 and 7 are ints and 2 to 4
            // decimals. A short row throws IndexOutOfRangeException and a bad number throws
            // FormatException, and either one ends the program.
            foreach (string[] f in Rows(args[0]))
                parts.Add(new Part2D(int.Parse(f[0]), f[1], decimal.Parse(f[2]), decimal.Parse(f[3]), decimal.Parse(f[4]), f[5], int.Parse(f[6]), int.Parse(f[7])));
            RawMaterialList stock = new RawMaterialList();
            // Each stock row needs at least nine fields, and every stock entry is typed as sheet
            // wood.
            foreach (string[] f in Rows(args[1]))
                stock.Add(new RawMaterial(int.Parse(f[0]), decimal.Parse(f[1]), decimal.Parse(f[2]), decimal.Parse(f[3]), f[4], int.Parse(f[5]), int.Parse(f[6]), int.Parse(f[7]), decimal.Parse(f[8]), RawMaterialType.SheetWood));

            // Path.GetFullPath turns a relative folder into an absolute path against the current
            // directory, and the same path is printed at the end.
            OptimizeSettings optimizeSettings = new OptimizeSettings
            {
                BladeWidthCutting = 400,
                ReminantMinimumLengthCutting = 300,
                ReminantMinimumWidthCutting = 200,
                ReminantMinimumSurfaceCutting = 0.1m,
                ResultLayoutToDisk = true,
                ResultOutputFolder = Path.GetFullPath(args.Length > 2 ? args[2] : "layouts"),
                OptimizeType = OptimizeType.Guillotine
            };
            CostPriceSettings costPriceSettings = new CostPriceSettings { SetupTimeSheet = 60, CuttingSpeed = 10, CostRate = 1.5m };

            using (Optimize2D optimize = new Optimize2D(optimizeSettings, costPriceSettings, new SheetLayoutSettings()))
            {
                optimize.OptimizationFinished += (sender, e) => Print(e.result);
                optimize.StartOptimization(parts, stock);
            }
            Console.WriteLine("Layouts: {0}", optimizeSettings.ResultOutputFolder);
            return 0;
        }

        private static void Print(System.Collections.Generic.List<Result2D> results)
        {
            foreach (Result2D result in results)
            {
                // The material label is taken from the first part of the result, placed or not. It
                // is null when both lists are empty, which prints as nothing.
                string material = result.PartListOptimized.List.Concat(result.PartListNotOptimized.List).Select(x => x.Material).FirstOrDefault();
                Console.WriteLine("== {0}: {1} sheet(s), all parts placed: {2}", material, result.OptimizeSheetList.List.Count, result.AllPartsOptimize);
                foreach (OptimizeSummary2D s in result.Summary())
                {
                    Console.WriteLine("  {0} x{1}: usage {2:F2}%, cut {3} m, part lines placed {4}, not placed {5}, time {6} min, cutting {7:F2}, material {8:F2}, total {9:F2}",
                        s.Sheet.Dimension, s.Quantity, s.NetUsage, s.CuttingLength, s.PartsOptimized, s.PartsNotOptimized, s.CuttingTime, s.CuttingCosts, s.MaterialCosts, s.TotalCosts);
                }
                foreach (OptimizePart2D p in result.PartListNotOptimized.List)
                    Console.WriteLine("  not placed: {0}", p);
            }
        }

        private static System.Collections.Generic.IEnumerable<string[]> Rows(string file)
        {
            // A line is dropped when its trimmed text is empty or when it starts with '#' in its
            // first column; a '#' after leading spaces is not treated as a comment.
            return File.ReadAllLines(file).Where(x => x.Trim().Length > 0 && !x.StartsWith("#")).Select(x => x.Split(';').Select(f => f.Trim()).ToArray());
        }
    }
}
