/*
 * Bundles the outcome of a two-dimensional run: the sheets used, the parts placed and unplaced,
 * and optional cost settings. Summary merges the sheets that share one RawMaterial object into a
 * single row. Per row it counts the sheets and averages their SurfaceCovered, which Sheet2D rounds
 * to two places. It also sums the parts placed and each sheet's CuttingLength, which Sheet2D
 * reports as its stored length divided by 1000. When cost settings exist, the row also gets
 * cutting time, cutting cost and material cost. Enumeration is forwarded to the sheet list.
 */
using System.Collections;
using System.Collections.Generic;

namespace Calronia.Optimize
{
    public class Result2D : IEnumerable
    {
        private OptimizeSheetList2D m_OptimizeSheetList;
        private OptimizePartList2D m_PartListOptimized;
        private OptimizePartList2D m_PartListNotOptimized;
        private CostPriceSettings m_CostPriceSettings;

        public Result2D(OptimizeSheetList2D OptimizeSheetList, OptimizePartList2D partListOptimized, OptimizePartList2D partListNotOptimized, CostPriceSettings costPriceSettings)
        {
            m_OptimizeSheetList = OptimizeSheetList;
            m_PartListOptimized = partListOptimized;
            m_PartListNotOptimized = partListNotOptimized;
            m_CostPriceSettings = costPriceSettings;
        }

        /// <summary>
        /// Optimize sheet collection
        /// </summary>
        public OptimizeSheetList2D OptimizeSheetList
        {
            get { return m_OptimizeSheetList; }
        }

        /// <summary>
        /// Optimize parts
        /// </summary>
        public OptimizePartList2D PartListOptimized
        {
            get { return m_PartListOptimized; }
        }

        /// <summary>
        /// Not optimized parts
        /// </summary>
        public OptimizePartList2D PartListNotOptimized
        {
            get { return m_PartListNotOptimized; }
        }

        /// <summary>
        /// All parts are optimized. Number of part not optimized = 0
        /// </summary>
        public bool AllPartsOptimize
        {
            get { return (m_PartListNotOptimized == null || m_PartListNotOptimized.List.Count == 0) ? true : false; }
        }

        /// <summary>
        /// Summary of the Optimize results
        /// </summary>
        /// <returns></returns>
        public List<OptimizeSummary2D> Summary()
        {
            // With no sheets the loop bodies never run, so an empty list is returned.
            List<OptimizeSummary2D> summaryList = new List<OptimizeSummary2D>();
            OptimizeSummary2D summary = new OptimizeSummary2D();

            Sheet2D _sheet;
            bool _foundInList = false;

            decimal _cuttingTime;

            // Each sheet is added to the totals of the row it belongs to, and a new row is opened
            // when none fits.
            for (int i = 0; i < OptimizeSheetList.List.Count; i++)
            {
                _foundInList = false;

                for (int j = 0; j < summaryList.Count; j++)
                {
                    // Rows are keyed by reference equality of RawMaterial plus equal rounded
                    // length, width and thickness. Equal sizes held in distinct objects give
                    // distinct rows.
                    if (OptimizeSheetList.List[i].RawMaterial == summaryList[j].Sheet.RawMaterial &&
                        OptimizeSheetList.List[i].RawMaterial.Length == summaryList[j].Sheet.RawMaterial.Length &&
                        OptimizeSheetList.List[i].RawMaterial.Width == summaryList[j].Sheet.RawMaterial.Width &&
                        OptimizeSheetList.List[i].RawMaterial.Thickness == summaryList[j].Sheet.RawMaterial.Thickness)
                    {
                        summary = summaryList[j];
                        _sheet = summaryList[j].Sheet;
                        summary.Quantity++;

                        _foundInList = true;
                        break;
                    }
                }

                // The first sheet of a material becomes the row's representative with a count of
                // 1, so no row ever divides by zero below.
                if (!_foundInList)
                {
                    summary = new OptimizeSummary2D();
                    summaryList.Add(summary);

                    summary.Sheet = OptimizeSheetList.List[i];
                    summary.Quantity = 1;
                }

                // Coverage and cutting length are summed here; coverage is averaged later, while
                // cutting length stays a total.
                summary.NetUsage += (decimal)OptimizeSheetList.List[i].SurfaceCovered;
                summary.CuttingLength += (decimal)OptimizeSheetList.List[i].CuttingLength;
                summary.PartsOptimized += OptimizeSheetList.List[i].OptimizePartList.List.Count;
                // Every row receives the full count of unplaced parts rather than a share. This
                // needs a non-null PartListNotOptimized whenever at least one sheet exists.
                summary.PartsNotOptimized = PartListNotOptimized.List.Count;
            }

            for (int i = 0; i < summaryList.Count; i++)
            {
                // Resetting per row keeps the following += from carrying time over from the
                // previous row.
                _cuttingTime = 0;
                // For example, three sheets at 90, 70 and 50 percent give 210 / 3 = 70.
                summaryList[i].NetUsage = summaryList[i].NetUsage / summaryList[i].Quantity;

                if (m_CostPriceSettings != null)
                {
                    // Setup time is charged per sheet, for example 2 × 4 sheets = 8.
                    _cuttingTime += m_CostPriceSettings.SetupTimeSheet * summaryList[i].Quantity;
                    // Cutting time is length divided by CuttingSpeed, times 60; for example, 15 /
                    // 30 × 60 = 30, giving a total of 38. CuttingTime is then 38 / 60, and
                    // CuttingCosts is that multiplied by CostRate. A zero speed throws
                    // DivideByZeroException.
                    _cuttingTime += (summaryList[i].CuttingLength / m_CostPriceSettings.CuttingSpeed * 60);

                    summaryList[i].CuttingTime = _cuttingTime / 60;
                    summaryList[i].CuttingCosts = (_cuttingTime / 60) * m_CostPriceSettings.CostRate;

                    // Material cost adds the Costs of one raw material object, taken from the
                    // row's first sheet, regardless of Quantity.
                    summaryList[i].MaterialCosts += summaryList[i].Sheet.RawMaterial.Costs;
                }
            }

            return summaryList;
        }

        public IEnumerator GetEnumerator()
        {
            // Yields Sheet2D objects through OptimizeSheetList's own enumerator.
            return m_OptimizeSheetList.GetEnumerator();
        }
    }
}
