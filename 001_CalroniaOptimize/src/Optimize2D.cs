/*
 * Drives one 2D cutting run through the Cut2DX interop object and turns its output into a
 * Result2D. The progress handler counts iterations and stops the engine once cancellation is
 * flagged. The finish handler stops the shared timeout timer, builds a Result2D and appends it to
 * m_ResultTotal. CreateResult reads each used sheet by index, draws its parts, offcuts and cuts
 * into a bitmap, and counts placed parts per sheet and across the run, then works out which
 * required copies were left over. The running count, the in and out counters and the cancel flag
 * are fields shared by these handlers, and the static timer is shared by all instances.
 */
namespace Calronia.Optimize
{
    using Calronia.Optimize.Utilities;
    using interop.belvonor;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Globalization;
    using System.IO;
    using System.Runtime.ConstrainedExecution;
    using System.Runtime.InteropServices;
    using System.Timers;
    using System.Windows.Forms;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Imaging;

    public partial class Optimize2D : IDisposable
    {
        /// <summary>
        /// Carries the result list to OptimizationFinished subscribers; the constructor stores the
        /// reference it is given.
        /// </summary>
        public class OptimisationFinishedEventArgs : EventArgs
        {
            private List<Result2D> m_optimisationResult;

            public OptimisationFinishedEventArgs(List<Result2D> result)
            {
                this.m_optimisationResult = result;
            }

            public List<Result2D> result =>
                this.m_optimisationResult;
        }

        /// <summary>
        /// Static, so every Optimize2D instance shares one timer; optimization_OnFinish stops it
        /// and detaches TimeOutEvent only when TimeOutSheet is above zero.
        /// </summary>
        private static System.Timers.Timer m_TimeoutTimer = new System.Timers.Timer();
        private interop.belvonor.Cut2DX m_Optimization;
        private int m_Iteration;
        private OptimizeSettings m_OptimizeSettings;
        private CostPriceSettings m_CostPriceSettings;
        private SheetLayoutSettings m_SheetLayoutSettings;
        private PartList2D m_PartListToOptimize;
        private RawMaterialList m_RawMaterialListForOptimize;
        private OptimalPieces2D m_Pieces;
        /// <summary>
        /// Runs still pending: lowered by one on each finish, whether or not CreateResult succeeds,
        /// and forced to zero by the timeout handler.
        /// </summary>
        private int m_OptimizationsRunning;
        private int m_OptimizationCountIn;
        private int m_OptimizationCountOut;
        private List<Result2D> m_ResultTotal;
        private bool disposed;
        private SafeHandle handle;
        /// <summary>
        /// Set by TimeOutEvent and read by optimization_OnProgress, which then asks the engine to
        /// stop.
        /// </summary>
        private bool m_CancelOptimization;

        public event EventHandler<OptimisationFinishedEventArgs> OptimizationFinished;

        /// <summary>
        /// Each call counts one iteration. Cancellation is acted on only here, so a timeout stops
        /// the engine at the next progress call, not at the moment the timer fires.
        /// </summary>
        private void optimization_OnProgress()
        {
            m_Iteration++;
            if (m_CancelOptimization) m_Optimization.Stop();
        }

        private void optimization_OnFinish()
        {
            Debug.Print("-------- Optimisation finished ------------");
            Debug.Print("-------- Stop the timer ------------");
            // With TimeOutSheet at zero or below, the timer is left as it is.
            if (m_OptimizeSettings.TimeOutSheet > 0)
            {
                m_TimeoutTimer.Stop();
                // After the handler is removed, a later Elapsed event no longer sets the cancel
                // flag.
                m_TimeoutTimer.Elapsed -= TimeOutEvent;
            };
            m_OptimizationCountOut++;
            Debug.Print(String.Format("optimization in/out [{0}/{1}]", m_OptimizationCountIn, m_OptimizationCountOut));
   

            try
            {
                Result2D result = CreateResult();
                Debug.Print(String.Format("output: {0} [{1}]", result.OptimizeSheetList.Material, result.OptimizeSheetList.List.Count));
                Debug.Print("-------- Result created ------------");
                m_ResultTotal.Add(result);
                m_OptimizationsRunning--;
            }
            catch (Exception ex)
            {
                // The count is lowered on the failure path too, so a failed result still counts as
                // finished. The new exception keeps only the message, not the original type or
                // stack trace.
                m_OptimizationsRunning--;
                throw new Exception(ex.Message);
            }
        }

        private void TimeOutEvent(Object source, ElapsedEventArgs e)
        {
            Debug.Print("Timeout");
            // Clears the running count at once; the engine itself stops only when the next
            // progress callback sees m_CancelOptimization.
            m_OptimizationsRunning = 0;
            m_CancelOptimization = true;
        }
        
       
        /// <summary>
        /// Reads the engine's solution sheet by sheet. For each sheet it draws a bitmap, keeps a
        /// per-sheet part count in optimizePartList and a run-wide count in optimizePartListResult,
        /// and adds a Sheet2D. After the loop it compares the run-wide counts with each part's
        /// QuantityRequired to build the leftover list. Any exception is thrown again as a plain
        /// Exception with the same message.
        /// </summary>
        private Result2D CreateResult()
        {
            Graphics graphics = null;
            Bitmap bitmap = null;
            // Rectangle buffer reused for every part, offcut and cut. It holds first-axis start,
            // first-axis end, second-axis start and second-axis end, in the order the drawing
            // helpers take.
            int[] po = new int[4];
            OptimizeSheetList2D optimizeSheetList = new OptimizeSheetList2D();
            OptimizePartList2D optimizePartListResult = new OptimizePartList2D();
            OptimizePartList2D optimizePartList = null;
            // Material of the current sheet. After the loop it holds the last sheet's material, or
            // stays empty if no sheet was used. The leftover check matches parts against it.
            string text = string.Empty;
            try
            {
                int sheetCount = m_Optimization.TotalNumberOfUtilizedRepositoryPieces;
                int num2 = m_Optimization.NumberOfDemandPieces;

                for (int i = 0; i < sheetCount; i++)
                {
                    int num4;
                    int num5;
                    int num6;
                    int num7;
                    int sheetLength;
                    int sheetWidth;
                    double density;
                    int num11;
                    int num12;
                    int num13;
                    // Fills density, which is passed to Sheet2D as the covered surface, and num6,
                    // which is used next as the index of the repository piece for this sheet.
                    m_Optimization.SurfaceCovered(i, out density, out num6, out num7);
                    m_Optimization.GetRepositoryPiece(num6, out sheetLength, out sheetWidth, out num13, out num11, out num12, out num5, out int rawMaterialId, out int partId, out int grain);
                    bitmap =  GraphicUtility.CreateSheetLayout(sheetLength, sheetWidth, m_SheetLayoutSettings);
                    graphics =  Graphics.FromImage(bitmap);
                    graphics.Clear(m_SheetLayoutSettings.ColorSheet);
                    graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    graphics.SmoothingMode = SmoothingMode.AntiAlias;
                    graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;

                    // Find returns null when no raw material has the reported id; reading
                    // rawMaterial.Material then throws, and the outer catch throws it again.
                    RawMaterial rawMaterial = m_RawMaterialListForOptimize.List.Find((RawMaterial x) => x.Id == rawMaterialId);
                    text = rawMaterial.Material;
                    // Example: the second of five sheets is labelled "[2/5] Oak
                    // 2800.0x2070.0x18.0".
                    string sheetText = string.Format(CultureInfo.CurrentCulture, "[{4}/{5}] {0} {1:F1}x{2:F1}x{3:F1}", rawMaterial.Material, rawMaterial.Length, rawMaterial.Width, rawMaterial.Thickness, (i + 1), sheetCount);
                    GraphicUtility.CreateSheetText(graphics, sheetText, m_SheetLayoutSettings);
                    // A new list for each sheet, so its quantities count only the parts on sheet
                    // i.
                    optimizePartList = new OptimizePartList2D();
                    m_Optimization.NumberOfUtilizedDemandPieces(i, out num4, out num6, out num7);
                    for (int j = 0; j < num4; j++)
                    {
                        m_Optimization.GetUtilizedDemandPiece(i, j, out int num15, out int num16, out int num17, out int num18, out int index, out num6, out num7, out rawMaterialId, out int extPartId);
                        // Spans are divided by 100 for display; a span of 60050 prints as 600.5.
                        string partSizeText =   string.Format(CultureInfo.CurrentCulture, "{0:F1}x{1:F1}", new object[] { ((decimal) (num17 - num15)) / 100, ((decimal) (num18 - num16)) / 100 });
                        po[0] = num15;
                        po[1] = num17;
                        po[2] = num16;
                        po[3] = num18;
                        System.Drawing.Color colorOptimizedPart = m_SheetLayoutSettings.ColorOptimizedPart;
                        GraphicUtility.CreatePartBackGround(graphics, po, m_SheetLayoutSettings, m_OptimizeSettings, colorOptimizedPart);
                        // Both lookups use the part id the engine returns. A part whose Material
                        // differs from the current sheet's is neither counted nor added.
                        Part2D part = m_PartListToOptimize.List.Find((Part2D x) => x.Id == extPartId);
                        OptimizePart2D optimizePart2D=optimizePartList.List.Find((OptimizePart2D x) => x.Part.Id == extPartId);
                        // The second and later copies on this sheet raise the existing entry; the
                        // first copy creates an entry with quantity 1.
                        if (optimizePart2D != null && optimizePart2D.Part.Material == text)
                        {
                            int optimizeQuantity = optimizePart2D.OptimizeQuantity;
                            optimizePart2D.OptimizeQuantity = optimizeQuantity + 1;
                        }
                        else if (part != null && part.Material == text)
                        {
                            optimizePart2D = new OptimizePart2D(part, 1);
                            optimizePartList.Add(optimizePart2D);
                        }
                        int placedCount = 0;
                        // Run-wide tally across all sheets; placedCount is the running count shown on
                        // the label, e.g. [3/10] for the third of ten copies.
                        OptimizePart2D resultPart = optimizePartListResult.List.Find(delegate(OptimizePart2D x) { return (x.Part.Id == extPartId); });
                        if (resultPart != null)
                        {
                            int optimizeQuantity = resultPart.OptimizeQuantity;
                            resultPart.OptimizeQuantity = optimizeQuantity + 1;
                            placedCount = optimizeQuantity + 1;
                        }
                        else if ((part != null) && (part.Material == text))
                        {
                            resultPart = new OptimizePart2D(part, 1);
                            optimizePartListResult.Add(resultPart);
                            placedCount = 1;
                        }
                        // Used when the engine's id matches no part in m_PartListToOptimize;
                        // placedCount then stays 0.
                        string partLabel = "unknown optimizedPart";
                        if (part != null)
                        {
                            partLabel = string.Format(CultureInfo.CurrentCulture, "[{0}] {1} [{2}/{3}]", new object[] { part.Id, part.PartName, placedCount, part.QuantityRequired });
                        }
                        string[] texts = new string[] { partLabel, partSizeText };
                        GraphicUtility.CreatePartText(graphics, texts, po, m_SheetLayoutSettings);
                    }
                    m_Optimization.NumberOfWastePieces(i, out num11, out num6, out num7);
                    if (num7 == 192459) 
                        Console.WriteLine("");
                    
                    for (int j = 0; j < num11; j++)
                    {
                        m_Optimization.GetWastePiece(i, j, out int num15, out int num16, out int num17, out int num18, out num6, out num7);
                        int num21 = num17 - num15;
                        int num22 = num18 - num16;
                        // Each offcut is checked against the minimum remnant length, width and
                        // surface in the settings. The spans are divided by 100 first, the same
                        // scale used for the labels.
                        bool isWaste = OptimizeUtilities.IsWaste(((decimal) num21) / 100, ((decimal) num22) / 100, (decimal) m_OptimizeSettings.ReminantMinimumLengthCutting, (decimal) m_OptimizeSettings.ReminantMinimumWidthCutting, m_OptimizeSettings.ReminantMinimumSurfaceCutting);
                        // Waste is labelled "A" with no size; a reusable remnant gets "Rest" plus
                        // its size.
                        string offcutLabel = isWaste ? "A" : "Rest";
                        po[0] = num15;
                        po[1] = num17;
                        po[2] = num16;
                        po[3] = num18;
                        System.Drawing.Color color = isWaste ? m_SheetLayoutSettings.ColorWaste : m_SheetLayoutSettings.ColorRest;
                        GraphicUtility.CreatePartBackGround(graphics, po, m_SheetLayoutSettings, m_OptimizeSettings, color);
                        if (!isWaste)
                        {
                             string offcutSizeText = string.Format(CultureInfo.CurrentCulture, "{0:F1}x{1:F1}", new object[] { ((decimal) (num17 - num15)) / 100, ((decimal) (num18 - num16)) / 100 });
                            string[] textArray1 = new string[] { offcutLabel, offcutSizeText };
                            GraphicUtility.CreatePartText(graphics, textArray1, po, m_SheetLayoutSettings);
                        }
                        else
                        {
                            string[] textArray2 = new string[] { offcutLabel };
                            GraphicUtility.CreatePartText(graphics, textArray2, po, m_SheetLayoutSettings);
                        }
                    }
                    // Total length of the cuts on this sheet. It is reset for each sheet and
                    // passed to Sheet2D after division.
                    int cuttingLength = 0;
                    m_Optimization.NumberOfCuttings(i,out int num24, out num6, out num7);

                    for (int j = 0; j < num24; j++)
                    {
                        // A cut whose lookup or drawing throws is written to debug output and
                        // skipped, so it is neither drawn nor added to cuttingLength.
                        try
                        {
                            m_Optimization.GetCut(i, j, out int num15, out int num16, out int num17, out int num18, out num6, out num7, out int num27);
                            po[0] = num15;
                            po[1] = num17;
                            po[2] = num16;
                            po[3] = num18;
                            GraphicUtility.CreateCuttingLine(graphics, po, m_SheetLayoutSettings, m_OptimizeSettings);
                            // Each cut adds both of its spans, e.g. a cut from (0,500) to
                            // (28000,500) adds 28000 + 0.
                            int cutLength = (num17 - num15) + (num18 - num16);
                            cuttingLength += cutLength;
                        }
                        catch (Exception ex) 
                        {
                            System.Diagnostics.Debug.WriteLine(ex.Message);
                        }
                    }
                    GraphicUtility.CreateSheetBorder(graphics, sheetLength, sheetWidth, m_SheetLayoutSettings, m_OptimizeSettings);
                    // cuttingLength / 100 is integer division, so the remainder is dropped: 123456 becomes
                    // 1234.
                    Sheet2D item = new Sheet2D(rawMaterial, optimizePartList, density , bitmap, (cuttingLength / 100));
                    optimizeSheetList.Add(item);
                    // The layout is written only when the setting is on and a folder is given. A
                    // missing folder is created, and an existing file with the same name is
                    // deleted first.
                    if (m_OptimizeSettings.ResultLayoutToDisk && !string.IsNullOrEmpty(m_OptimizeSettings.ResultOutputFolder))
                    {
                        try
                        {
                            string path = m_OptimizeSettings.ResultOutputFolder;
                            if (!Directory.Exists(path))
                            {
                                Directory.CreateDirectory(path);
                            }
                            // Sheet 2 of 5 is saved as the cleaned rawMaterial.ToString() text
                            // followed by "_[2_5].png".
                            path = Path.Combine(path, string.Format("{0}_[{1}_{2}].png", new object[] { OptimizeUtilities.ReplaceInvalidCharactersFileName(rawMaterial.ToString(), "_", false), (i + 1), sheetCount }));
                            if (File.Exists(path))
                            {
                                File.Delete(path);
                                
                            }
                            bitmap.Save(path, ImageFormat.Png);
                        }
                        catch (ExternalException exception4)
                        {
                            // Save errors are shown in a message box and do not stop the loop, so
                            // later sheets are still built.
                            MessageBox.Show(exception4.Message);
                        }
                        catch (Exception exception2)
                        {
                            MessageBox.Show(exception2.Message);
                        }
                    }
                }
                // Leftover list: for each part to optimize, the number of copies that were not
                // placed.
                OptimizePartList2D optimizePartList2D = new OptimizePartList2D();
                foreach (Part2D part in m_PartListToOptimize)
                {
                    OptimizePart2D resultPart = optimizePartListResult.List.Find((OptimizePart2D x) => x.Part.Id == part.Id);
                    // The part was placed on this material. A shortfall adds the difference, e.g.
                    // 10 required and 7 placed adds 3; an exact match adds nothing.
                    if (resultPart != null && resultPart.Part.Material == text)
                    {
                        if (resultPart.OptimizeQuantity != part.QuantityRequired)
                        {
                            var diff = part.QuantityRequired - resultPart.OptimizeQuantity;
                            OptimizePart2D item = new OptimizePart2D(resultPart.Part, diff);
                            optimizePartList2D.Add(item);
                        }
                    }
                    else if (part.Material == text)
                    {
                        // The part was never placed but has the sheets' material, so all required
                        // copies are leftover. An entry with quantity zero also goes into the
                        // result list so that the part appears there.
                        OptimizePart2D item = new OptimizePart2D(part, part.QuantityRequired);
                        optimizePartList2D.Add(item);
                        if (item.OptimizeQuantity == item.Part.QuantityRequired)
                        {
                            optimizePartListResult.Add(new OptimizePart2D(part, 0));
                        }
                    }
                    else if (!string.IsNullOrEmpty(part.Material) && string.IsNullOrEmpty(text))
                    {
                        // Reached when text is empty, for example when no sheet was used. A part
                        // with a material is listed in full once for each entry in
                        // m_Pieces.PartList that has the same id and material.
                        foreach (Part2D piecePart in m_Pieces.PartList)
                        {
                            if (piecePart.Material == part.Material && piecePart.Id == part.Id)
                            {
                                OptimizePart2D item = new OptimizePart2D(part, part.QuantityRequired);
                                optimizePartList2D.Add(item);
                            }
                        }
                    }
                }
                return new Result2D(optimizeSheetList, optimizePartListResult, optimizePartList2D, m_CostPriceSettings);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The delegate is copied to a local before the null check, so if a subscriber is removed
        /// between the check and the call, the call still has a delegate to invoke.
        /// </summary>
        protected virtual void OnOptimisationFinished(OptimisationFinishedEventArgs e)
        {
            EventHandler<OptimisationFinishedEventArgs> handler = OptimizationFinished;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Calls the Dispose(bool) overload, forces a garbage collection, then suppresses
        /// finalization for this instance.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.Collect();
            GC.SuppressFinalize(this);
        }
    }
}
