/*
 * Runs the cutting engine once per distinct part material and collects the results. For each
 * material, StartOptimization filters the parts and the stock to that material and creates a fresh
 * engine with its progress and finish handlers. It loads one demand slot per required copy and one
 * repository slot per sheet, then starts the run. It then pumps Windows messages until the running
 * counter is back at zero, so runs never overlap. After the last material it raises the finished
 * event with m_ResultTotal.
 */
namespace Calronia.Optimize
{
    using Calronia.Optimize.Enumeration;
    using interop.belvonor;
    using Microsoft.Win32.SafeHandles;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;

    /// <summary>
    /// Start of the 2D optimisation: one engine run per material, one after the other.
    /// </summary>
    public partial class Optimize2D
    {
        public Optimize2D(OptimizeSettings optimizeSettings, CostPriceSettings costPriceSettings, SheetLayoutSettings sheetLayoutSettings)
        {
            m_OptimizeSettings = optimizeSettings;
            m_CostPriceSettings = costPriceSettings;
            m_SheetLayoutSettings = sheetLayoutSettings;
            handle = new SafeFileHandle(IntPtr.Zero, true);
        }

        /// <summary>
        /// Optimises the parts of each material on the stock of that material and raises
        /// OptimizationFinished with one Result2D per material. Sizes go to the engine in hundredths
        /// of a mm, with the part id and the raw material id as user data.
        /// </summary>
        public void StartOptimization(PartList2D partListToOptimize, RawMaterialList rawMaterialListForOptimize)
        {
            m_PartListToOptimize = partListToOptimize;
            m_RawMaterialListForOptimize = rawMaterialListForOptimize;
            // A new list on each call, so a second call does not add to the results of the first.
            m_ResultTotal = new List<Result2D>();

            // Materials come from the parts alone: stock of a material without parts is never
            // sent, and a material without stock still runs with zero repository pieces. Distinct
            // compares strings ordinally, so "Oak" and "oak" become separate runs.
            foreach (string material in partListToOptimize.List.Select(x => x.Material).Distinct().ToList())
            {
                PartList2D pieces = new PartList2D();
                partListToOptimize.List.FindAll(x => x.Material == material).ForEach(pieces.Add);
                m_Pieces = new OptimalPieces2D(pieces);
                List<RawMaterial> sheets = rawMaterialListForOptimize.List.FindAll(x => x.Material == material);

                m_Optimization = new Cut2DX();
                m_Optimization.OnProgress += optimization_OnProgress;
                m_Optimization.OnFinish += optimization_OnFinish;
                m_Optimization.BladeWidth = m_OptimizeSettings.BladeWidthCutting;

                // One demand piece per copy; a part with a grain direction keeps its orientation.
                m_Optimization.NumberOfDemandPieces = pieces.List.Sum(x => x.QuantityRequired);
                int index = 0;
                foreach (Part2D part in pieces)
                {
                    for (int i = 0; i < part.QuantityRequired; i++)
                        m_Optimization.SetDemandPiece(index++, ToEngineSize(part.Length), ToEngineSize(part.Width), part.Grain == 0 ? 1 : 0, part.Id, 0);
                }
                // Same scheme for stock: one slot per sheet copy, with the raw material id and its
                // priority passed along.
                m_Optimization.NumberOfRepositoryPieces = sheets.Sum(x => x.Quantity);
                index = 0;
                foreach (RawMaterial rawMaterial in sheets)
                {
                    for (int i = 0; i < rawMaterial.Quantity; i++)
                        m_Optimization.SetRepositoryPiece(index++, ToEngineSize(rawMaterial.Length), ToEngineSize(rawMaterial.Width), 0, 0, 0, 0, rawMaterial.Id, rawMaterial.Priority, 0);
                }

                m_CancelOptimization = false;
                // Seconds to milliseconds, e.g. 30 gives an interval of 30000. A value of 0 or
                // less starts no timer.
                if (m_OptimizeSettings.TimeOutSheet > 0)
                {
                    m_TimeoutTimer.Interval = m_OptimizeSettings.TimeOutSheet * 1000;
                    m_TimeoutTimer.Elapsed += TimeOutEvent;
                    m_TimeoutTimer.Start();
                }
                // The counters go up before the engine starts, so the wait loop below sees a
                // running run.
                m_OptimizationCountIn++;
                m_OptimizationsRunning++;
                // Every other OptimizeType, Guillotine included, takes the StartGuillotine path.
                if (m_OptimizeSettings.OptimizeType == OptimizeType.GuillotineMultiStage)
                    m_Optimization.StartMultiStages();
                else
                    m_Optimization.StartGuillotine();

                while (m_OptimizationsRunning > 0)
                    Application.DoEvents();
            }
            // Raised once, after all materials. With no parts at all it carries an empty list.
            OnOptimisationFinished(new OptimisationFinishedEventArgs(m_ResultTotal));
        }

        /// <summary>
        /// Millimetres to hundredths: 2440.5 gives 244050. decimal.Round rounds halves to even, so
        /// 0.125 mm gives 12, and a size beyond the int range throws OverflowException.
        /// </summary>
        private static int ToEngineSize(decimal size)
        {
            return decimal.ToInt32(decimal.Round(size * 100));
        }

        protected virtual void Dispose(bool disposing)
        {
            // A second call returns at once; with disposing false only the flag is set.
            if (disposed)
                return;
            if (disposing)
            {
                handle.Dispose();
                m_Optimization = null;
            }
            disposed = true;
        }
    }
}
