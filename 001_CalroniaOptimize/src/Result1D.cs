/*
 * Bundles the outcome of a one-dimensional run: the bars used, the parts placed, the parts left
 * over and optional cost settings. Summary groups the bars by the RawMaterial instance they share.
 * For each group it counts the bars, averages their covered surface and sums cutting length and
 * placed parts. When cost settings are present, it also derives cutting time, cutting cost and
 * material cost. Enumerating the result yields the bars in list order.
 */
using System.Collections;
using System.Collections.Generic;

namespace Calronia.Optimize
{
    public class Result1D : IEnumerable
    {
        private OptimizeBarList1D m_OptimizeBarList;
        private OptimizePartList1D m_PartListOptimized;
        private OptimizePartList1D m_PartListNotOptimized;
        private CostPriceSettings m_CostPriceSettings;

        public Result1D(OptimizeBarList1D OptimizeBarList, OptimizePartList1D partListOptimized, OptimizePartList1D partListNotOptimized, CostPriceSettings costPriceSettings)
        {
            m_OptimizeBarList = OptimizeBarList;
            m_PartListOptimized = partListOptimized;
            m_PartListNotOptimized = partListNotOptimized;
            m_CostPriceSettings = costPriceSettings;
        }

        /// <summary>
        /// Optimize bar collection
        /// </summary>
        public OptimizeBarList1D OptimizeBarList
        {
            get { return m_OptimizeBarList; }
        }

        /// <summary>
        /// Optimize parts
        /// </summary>
        public OptimizePartList1D PartListOptimized
        {
            get { return m_PartListOptimized; }
        }

        /// <summary>
        /// Not optimized parts
        /// </summary>
        public OptimizePartList1D PartListNotOptimized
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
        public List<OptimizeSummary1D> Summary()
        {
            // An empty bar list leaves this list empty, and the cost settings are then never read.
            List<OptimizeSummary1D> summaryList = new List<OptimizeSummary1D>();
            OptimizeSummary1D summary = new OptimizeSummary1D();

            Bar1D _bar;
            bool _foundInList = false;
           
            decimal _cuttingTime;

            // This is a single pass over the bars. Each bar either joins an existing group or
            // opens a new one, and the totals below go to whichever group summary now refers to.
            for (int i = 0; i < OptimizeBarList.List.Count; i++)
            {
                _foundInList = false;

                for (int j = 0; j < summaryList.Count; j++)
                {
                    // A match needs the very same RawMaterial object, because the comparison is by
                    // reference, and equal rounded dimensions. Two equal-sized materials created
                    // as separate objects therefore form separate groups.
                    if (OptimizeBarList.List[i].RawMaterial == summaryList[j].Bar.RawMaterial &&
                        OptimizeBarList.List[i].RawMaterial.Length == summaryList[j].Bar.RawMaterial.Length &&
                        OptimizeBarList.List[i].RawMaterial.Width == summaryList[j].Bar.RawMaterial.Width &&
                        OptimizeBarList.List[i].RawMaterial.Thickness == summaryList[j].Bar.RawMaterial.Thickness)
                    {
                        summary = summaryList[j];
                        _bar = summaryList[j].Bar;
                        summary.Quantity++;

                        _foundInList = true;
                        break;
                    }
                }

                // No group matched, so a new summary is opened with this bar as its
                // representative. Each group therefore has a Quantity of at least 1, which the
                // later division relies on.
                if (!_foundInList)
                {
                    summary = new OptimizeSummary1D();
                    summaryList.Add(summary);

                    summary.Bar = OptimizeBarList.List[i];
                    summary.Quantity = 1;
                }

                summary.NetUsage += (decimal)OptimizeBarList.List[i].SurfaceCovered;
                summary.CuttingLength += (decimal)OptimizeBarList.List[i].CuttingLength;
                summary.PartsOptimized += OptimizeBarList.List[i].OptimizePartList.List.Count;
                // This is assigned, not summed: every group gets the total count of unplaced
                // parts. PartListNotOptimized must be non-null here, even though AllPartsOptimize
                // accepts null.
                summary.PartsNotOptimized = PartListNotOptimized.List.Count;
            }

            _cuttingTime = 0;
            for (int i = 0; i < summaryList.Count; i++)
            {
                // Turns summed coverage into a per-bar average; for example, bars covering 80 and
                // 60 give 140 / 2 = 70.
                summaryList[i].NetUsage = summaryList[i].NetUsage / summaryList[i].Quantity;

                if (m_CostPriceSettings != null)
                {
                    // Setup time counts once per bar. Assigning rather than adding discards the
                    // value left over from the previous group.
                    _cuttingTime = m_CostPriceSettings.SetupTimeSheet * summaryList[i].Quantity;
                    // For example, setup 2 × 3 bars = 6, plus cutting length 12 / speed 30 × 60 =
                    // 24, gives 30. CuttingTime is then 0.5, and with CostRate 40 CuttingCosts is
                    // 20. A zero CuttingSpeed throws DivideByZeroException.
                    _cuttingTime += (summaryList[i].CuttingLength / m_CostPriceSettings.CuttingSpeed * 60);

                    summaryList[i].CuttingTime = _cuttingTime / 60;
                    summaryList[i].CuttingCosts = (_cuttingTime / 60) * m_CostPriceSettings.CostRate;

                    // Adds the Costs of the representative bar's raw material once, whatever the
                    // group's Quantity.
                    summaryList[i].MaterialCosts += summaryList[i].Bar.RawMaterial.Costs;
                }
            }

            return summaryList;
        }

        /// <summary>
        /// Yields Bar1D objects straight from the bar list, not their parts.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_OptimizeBarList.List.GetEnumerator();
        }
    }
}
