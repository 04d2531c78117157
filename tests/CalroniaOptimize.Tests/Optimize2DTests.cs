using System.Collections.Generic;
using System.IO;
using System.Linq;
using Calronia.Optimize;
using Calronia.Optimize.Enumeration;
using Calronia.Optimize.Utilities;
using Xunit;

namespace CalroniaOptimize.Tests
{
    public class Optimize2DTests
    {
        private static List<Result2D> Run(PartList2D parts, RawMaterialList stock, string outputFolder = null)
        {
            OptimizeSettings settings = new OptimizeSettings
            {
                BladeWidthCutting = 400,
                ReminantMinimumLengthCutting = 300,
                ReminantMinimumWidthCutting = 200,
                ReminantMinimumSurfaceCutting = 0.1m,
                ResultLayoutToDisk = outputFolder != null,
                ResultOutputFolder = outputFolder,
                OptimizeType = OptimizeType.Guillotine
            };
            List<Result2D> results = null;
            using (Optimize2D optimize = new Optimize2D(settings, new CostPriceSettings { SetupTimeSheet = 60, CuttingSpeed = 10, CostRate = 1 }, new SheetLayoutSettings()))
            {
                optimize.OptimizationFinished += (sender, e) => results = e.result;
                optimize.StartOptimization(parts, stock);
            }
            return results;
        }

        private static PartList2D Parts(params Part2D[] parts)
        {
            PartList2D list = new PartList2D();
            foreach (Part2D part in parts)
                list.Add(part);
            return list;
        }

        private static RawMaterialList Stock(params RawMaterial[] sheets)
        {
            RawMaterialList list = new RawMaterialList();
            foreach (RawMaterial sheet in sheets)
                list.Add(sheet);
            return list;
        }

        private static RawMaterial Sheet(int id, decimal length, decimal width, string material, int quantity, decimal price = 10)
        {
            return new RawMaterial(id, length, width, 19, material, 0, quantity, 1, price, RawMaterialType.SheetWood);
        }

        [Fact]
        public void Optimization_PlacesThePartsOfEachMaterialOnItsSheetsAndSavesOneLayoutPerSheet()
        {
            string folder = Path.Combine(Path.GetTempPath(), "CalroniaOptimize.Tests." + Path.GetRandomFileName());
            try
            {
                List<Result2D> results = Run(
                    Parts(new Part2D(1, "Side", 700, 500, 19, "Oak", 0, 5), new Part2D(2, "Top", 1200, 600, 19, "Oak", 0, 2), new Part2D(3, "Shelf", 500, 400, 18, "Birch", 0, 4)),
                    Stock(Sheet(1, 2500, 1250, "Oak", 3), Sheet(2, 1100, 900, "Birch", 2)),
                    folder);

                Assert.Equal(new[] { "Oak", "Birch" }, results.Select(x => x.OptimizeSheetList.Material));
                Result2D oak = results[0];
                Assert.True(oak.AllPartsOptimize);
                Assert.Equal(new[] { 5, 2 }, oak.PartListOptimized.List.OrderBy(x => x.Part.Id).Select(x => x.OptimizeQuantity));
                // 5 x 0.35 + 2 x 0.72 = 3.19 m² does not go on one 3.125 m² sheet.
                Assert.Equal(2, oak.OptimizeSheetList.List.Count);
                Assert.Equal(7, oak.OptimizeSheetList.List.Sum(s => s.OptimizePartList.List.Sum(p => p.OptimizeQuantity)));
                Assert.All(oak.OptimizeSheetList.List, s => Assert.True(s.SurfaceCovered > 0 && s.SurfaceCovered <= 100 && s.CuttingLength > 0 && s.Layout != null));
                Assert.Equal(3.19, oak.OptimizeSheetList.List.Sum(s => s.SurfaceCovered) * 3.125 / 100, 2);

                OptimizeSummary2D summary = Assert.Single(oak.Summary());
                Assert.Equal(2, summary.Quantity);
                Assert.Equal(62.5m, summary.MaterialCosts);

                Result2D birch = results[1];
                Assert.True(birch.AllPartsOptimize);
                Assert.Single(birch.OptimizeSheetList.List);
                Assert.Equal(3, Directory.GetFiles(folder, "*.png").Length);
                Assert.Equal(2, Directory.GetFiles(folder, "Oak 2500x1250x19mm_*.png").Length);
            }
            finally
            {
                if (Directory.Exists(folder))
                    Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void PartsThatFitNoSheet_EndInTheNotPlacedList()
        {
            List<Result2D> results = Run(
                Parts(new Part2D(1, "Small", 400, 300, 19, "Oak", 0, 2), new Part2D(2, "Too long", 2100, 300, 19, "Oak", 0, 1), new Part2D(3, "No stock", 400, 300, 5, "Glass", 0, 2)),
                Stock(Sheet(1, 2000, 1000, "Oak", 1)));

            Result2D oak = results[0];
            Assert.False(oak.AllPartsOptimize);
            Assert.Equal(2, oak.PartListOptimized.List.Single(x => x.Part.Id == 1).OptimizeQuantity);
            OptimizePart2D tooLong = Assert.Single(oak.PartListNotOptimized.List);
            Assert.Equal(2, tooLong.Part.Id);
            // None of it placed: the not-placed list holds all of it, the placed list none.
            Assert.Equal(1, tooLong.OptimizeQuantity);
            Assert.Equal(0, oak.PartListOptimized.List.Single(x => x.Part.Id == 2).OptimizeQuantity);
            Assert.Single(oak.OptimizeSheetList.List);

            Result2D glass = results[1];
            Assert.Empty(glass.OptimizeSheetList.List);
            OptimizePart2D noStock = Assert.Single(glass.PartListNotOptimized.List);
            Assert.Equal(3, noStock.Part.Id);
            Assert.Equal(2, noStock.OptimizeQuantity);
        }

        [Fact]
        public void Quantities_AreSplitAcrossSheetsAndWhatIsLeftIsNotPlaced()
        {
            // Two 600x600 pieces with a 4mm blade need 1204mm: one piece per 1000x1000 sheet.
            List<Result2D> results = Run(
                Parts(new Part2D(1, "Square", 600, 600, 19, "Oak", 0, 3)),
                Stock(Sheet(1, 1000, 1000, "Oak", 2)));

            Result2D oak = Assert.Single(results);
            Assert.Equal(2, oak.OptimizeSheetList.List.Count);
            Assert.All(oak.OptimizeSheetList.List, s => Assert.Equal(1, Assert.Single(s.OptimizePartList.List).OptimizeQuantity));
            Assert.Equal(2, Assert.Single(oak.PartListOptimized.List).OptimizeQuantity);
            Assert.Equal(1, Assert.Single(oak.PartListNotOptimized.List).OptimizeQuantity);
        }

        [Theory]
        [InlineData(600, 400, false)]
        [InlineData(400, 600, false)]
        [InlineData(599, 400, true)]
        [InlineData(600, 399, true)]
        public void IsWaste_KeepsOffcutsOfMinimumLengthWidthAndSurfaceInEitherOrientation(int length, int width, bool waste)
        {
            Assert.Equal(waste, OptimizeUtilities.IsWaste(length, width, 600, 400, 0.24m));
        }

        [Fact]
        public void IsWaste_TreatsOffcutsBelowTheMinimumSurfaceAsWaste()
        {
            Assert.True(OptimizeUtilities.IsWaste(600, 400, 600, 400, 0.25m));
        }

        [Fact]
        public void Summary_ComputesTimeAndCostsPerSheetGroupFromCostPriceSettings()
        {
            RawMaterial large = Sheet(1, 2000, 1000, "Oak", 2, price: 10);
            RawMaterial small = Sheet(2, 1000, 500, "Oak", 1, price: 20);
            OptimizeSheetList2D sheets = new OptimizeSheetList2D();
            sheets.Add(new Sheet2D(large, new OptimizePartList2D(), 80, null, 5000));
            sheets.Add(new Sheet2D(large, new OptimizePartList2D(), 60, null, 5000));
            sheets.Add(new Sheet2D(small, new OptimizePartList2D(), 50, null, 3000));
            CostPriceSettings costs = new CostPriceSettings { SetupTimeSheet = 30, CuttingSpeed = 10, CostRate = 2 };

            List<OptimizeSummary2D> summary = new Result2D(sheets, new OptimizePartList2D(), new OptimizePartList2D(), costs).Summary();

            Assert.Equal(2, summary.Count);
            // 2 x 30s setup + 10m at 10m/min = 120s = 2 min.
            Assert.Equal(new object[] { 2, 70m, 10m, 2m, 4m, 40m, 44m },
                new object[] { summary[0].Quantity, summary[0].NetUsage, summary[0].CuttingLength, summary[0].CuttingTime, summary[0].CuttingCosts, summary[0].MaterialCosts, summary[0].TotalCosts });
            // 30s + 3m at 10m/min = 48s = 0.8 min, started minutes round up.
            Assert.Equal(new object[] { 1, 1m, 1.6m, 10m, 11.6m },
                new object[] { summary[1].Quantity, summary[1].CuttingTime, summary[1].CuttingCosts, summary[1].MaterialCosts, summary[1].TotalCosts });

            OptimizeSummary2D withoutCosts = new Result2D(sheets, new OptimizePartList2D(), new OptimizePartList2D(), null).Summary()[0];
            Assert.Equal(0m, withoutCosts.TotalCosts);
        }
    }
}
