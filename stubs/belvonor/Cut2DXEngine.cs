// Stand-in for the native 2D cutting engine that the interop.belvonor import drives (a COM server
// that cannot be had here). A managed guillotine packer: it places the demand pieces on the
// repository sheets, keeps the blade width between them, and answers the result queries with the
// real placements, the leftover rectangles (waste pieces) and the cuts. It runs inside Start*,
// raising OnProgress after each sheet and OnFinish at the end through the advised
// _ICut2DXEvents sinks. Sizes and positions are ints (hundredths of a millimetre for the library),
// X along the length, Y along the width, origin at the top left of the sheet.
// Members the library does not call throw NotSupportedException.
using System;
using System.Collections.Generic;
using System.Linq;

namespace interop.belvonor
{
    public class Cut2DXEngine : Cut2DX
    {
        private struct Rect
        {
            public int X1, Y1, X2, Y2;

            public Rect(int x1, int y1, int x2, int y2)
            {
                X1 = x1; Y1 = y1; X2 = x2; Y2 = y2;
            }

            public int Length => X2 - X1;

            public int Width => Y2 - Y1;

            public long Area => (long)Length * Width;
        }

        private class DemandPiece
        {
            public int Length, Width, CanRotate, UserData, Priority;
        }

        private class RepositoryPiece
        {
            public int Length, Width, TrimTop, TrimLeft, TrimBottom, TrimRight, UserData, Priority, NumberOfHoles;
        }

        private class PlacedPiece
        {
            public Rect Rect;
            public int Rotated;
            public int DemandIndex;
        }

        private class Sheet
        {
            public int RepositoryIndex;
            public List<PlacedPiece> Pieces = new List<PlacedPiece>();
            public List<Rect> Waste = new List<Rect>();
            public List<Rect> Cuts = new List<Rect>();

            public long Covered => Pieces.Sum(x => x.Rect.Area);
        }

        private DemandPiece[] m_Demand = new DemandPiece[0];
        private RepositoryPiece[] m_Repository = new RepositoryPiece[0];
        private readonly List<Sheet> m_Sheets = new List<Sheet>();
        private readonly List<_ICut2DXEvents_SinkHelper> m_Sinks = new List<_ICut2DXEvents_SinkHelper>();
        private bool m_Stop;

        #region Properties

        public int NumberOfDemandPieces
        {
            get { return m_Demand.Length; }
            set { m_Demand = new DemandPiece[value]; }
        }

        public int NumberOfRepositoryPieces
        {
            get { return m_Repository.Length; }
            set { m_Repository = new RepositoryPiece[value]; }
        }

        public int BladeWidth { get; set; }

        public int TotalNumberOfUtilizedRepositoryPieces => m_Sheets.Count;

        #endregion

        #region Events

        public event _ICut2DXEvents_OnProgressEventHandler OnProgress
        {
            add { m_Sinks.Add(new _ICut2DXEvents_SinkHelper { m_OnProgressDelegate = value }); }
            // This removes every sink whose delegate equals the handler, so a handler added twice
            // loses both sinks at once. The event provider that tlbimp generates for a COM event
            // stops at the first match and removes one sink per remove. The same holds for
            // OnFinish below.
            remove { m_Sinks.RemoveAll(sink => sink.m_OnProgressDelegate == value); }
        }

        public event _ICut2DXEvents_OnFinishEventHandler OnFinish
        {
            add { m_Sinks.Add(new _ICut2DXEvents_SinkHelper { m_OnFinishDelegate = value }); }
            remove { m_Sinks.RemoveAll(sink => sink.m_OnFinishDelegate == value); }
        }

        #endregion

        #region Input

        public void SetDemandPiece(int Index, int Length, int Width, int CanRotate, int UserData, int Priority)
        {
            m_Demand[Index] = new DemandPiece { Length = Length, Width = Width, CanRotate = CanRotate, UserData = UserData, Priority = Priority };
        }

        public void SetRepositoryPiece(int Index, int Length, int Width, int TrimTop, int TrimLeft, int TrimBottom, int TrimRight, int UserData, int Priority, int NumberOfHoles)
        {
            m_Repository[Index] = new RepositoryPiece { Length = Length, Width = Width, TrimTop = TrimTop, TrimLeft = TrimLeft, TrimBottom = TrimBottom, TrimRight = TrimRight, UserData = UserData, Priority = Priority, NumberOfHoles = NumberOfHoles };
        }

        public void GetRepositoryPiece(int Index, out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int UserData, out int Priority, out int NumberOfHoles)
        {
            RepositoryPiece piece = m_Repository[Index];
            Length = piece.Length;
            Width = piece.Width;
            TrimTop = piece.TrimTop;
            TrimLeft = piece.TrimLeft;
            TrimBottom = piece.TrimBottom;
            TrimRight = piece.TrimRight;
            UserData = piece.UserData;
            Priority = piece.Priority;
            NumberOfHoles = piece.NumberOfHoles;
        }

        #endregion

        #region Run

        /// <summary>
        /// Each piece goes into the free rectangle it fills best; the rest of that rectangle is
        /// split by the cut that leaves the larger offcut, or in strips where that covers more.
        /// </summary>
        public void StartGuillotine()
        {
            Run(false);
        }

        /// <summary>
        /// Strips first: the cut under a piece always runs across its whole free rectangle, and
        /// the pieces of a strip are then cut off it one by one.
        /// </summary>
        public void StartMultiStages()
        {
            Run(true);
        }

        /// <summary>
        /// Ends the run after the sheet being filled; OnFinish still follows.
        /// </summary>
        public void Stop()
        {
            m_Stop = true;
        }

        private void Run(bool stripsFirst)
        {
            m_Sheets.Clear();
            m_Stop = false;
            List<int> open = Enumerable.Range(0, m_Demand.Length).ToList();
            // Sheets by priority, then in the order they were set.
            IEnumerable<int> sheets = Enumerable.Range(0, m_Repository.Length).OrderBy(i => m_Repository[i].Priority);
            foreach (int repositoryIndex in sheets)
            {
                if (open.Count == 0 || m_Stop)
                    break;
                // Each sheet is filled in a few ways (largest pieces first by area, by longer side
                // or by length; free or strip splits; pieces kept as given or turned to leave the
                // narrower strip) and keeps the one that covers most.
                Sheet sheet = null;
                foreach (Func<DemandPiece, long> size in new Func<DemandPiece, long>[] { x => (long)x.Length * x.Width, x => Math.Max(x.Length, x.Width), x => x.Length })
                {
                    foreach (bool strips in stripsFirst ? new[] { true } : new[] { false, true })
                    {
                        foreach (bool narrowest in new[] { false, true })
                        {
                            Sheet candidate = Fill(repositoryIndex, open.OrderByDescending(i => size(m_Demand[i])).ToList(), strips, narrowest);
                            if (sheet == null || candidate.Covered > sheet.Covered)
                                sheet = candidate;
                        }
                    }
                }
                if (sheet.Pieces.Count == 0)
                    continue;
                sheet.Pieces.ForEach(x => open.Remove(x.DemandIndex));
                m_Sheets.Add(sheet);
                foreach (_ICut2DXEvents sink in m_Sinks.ToArray())
                    sink.OnProgress();
            }
            foreach (_ICut2DXEvents sink in m_Sinks.ToArray())
                sink.OnFinish();
        }

        private Sheet Fill(int repositoryIndex, List<int> open, bool stripsFirst, bool narrowest)
        {
            RepositoryPiece stock = m_Repository[repositoryIndex];
            Sheet sheet = new Sheet { RepositoryIndex = repositoryIndex };
            List<Rect> free = new List<Rect> { new Rect(stock.TrimLeft, stock.TrimTop, stock.Length - stock.TrimRight, stock.Width - stock.TrimBottom) };
            foreach (int demandIndex in open)
            {
                DemandPiece piece = m_Demand[demandIndex];
                int best = -1;
                bool rotated = false;
                long bestRest = long.MaxValue;
                int bestSide = int.MaxValue;
                for (int f = 0; f < free.Count; f++)
                {
                    for (int turn = 0; turn < (piece.CanRotate != 0 ? 2 : 1); turn++)
                    {
                        int length = turn == 0 ? piece.Length : piece.Width;
                        int width = turn == 0 ? piece.Width : piece.Length;
                        if (length > free[f].Length || width > free[f].Width)
                            continue;
                        // Smallest rest of the rectangle; with narrowest, on a tie the turn that
                        // leaves the narrower strip.
                        long rest = free[f].Area - (long)length * width;
                        int side = Math.Min(free[f].Length - length, free[f].Width - width);
                        if (rest < bestRest || (narrowest && rest == bestRest && side < bestSide))
                        {
                            bestRest = rest;
                            bestSide = side;
                            best = f;
                            rotated = turn == 1;
                        }
                    }
                }
                if (best < 0)
                    continue;
                Rect space = free[best];
                free.RemoveAt(best);
                Rect placed = new Rect(space.X1, space.Y1, space.X1 + (rotated ? piece.Width : piece.Length), space.Y1 + (rotated ? piece.Length : piece.Width));
                sheet.Pieces.Add(new PlacedPiece { Rect = placed, Rotated = rotated ? 1 : 0, DemandIndex = demandIndex });
                Split(sheet, free, space, placed, stripsFirst);
            }
            sheet.Waste.AddRange(free);
            return sheet;
        }

        /// <summary>
        /// Cuts the piece out of the top left corner of its free rectangle with two guillotine
        /// cuts, each taking BladeWidth, and adds the two offcuts that are left to the free list.
        /// </summary>
        private void Split(Sheet sheet, List<Rect> free, Rect space, Rect placed, bool stripsFirst)
        {
            int blade = BladeWidth;
            int below = space.Y2 - placed.Y2 - blade;
            int right = space.X2 - placed.X2 - blade;
            // Horizontal cut first: the offcut below spans the whole free rectangle.
            bool horizontalFirst = stripsFirst
                || Math.Max((long)space.Length * below, (long)right * placed.Width) >= Math.Max((long)right * space.Width, (long)placed.Length * below);
            int cutY = Math.Min(placed.Y2 + blade / 2, space.Y2);
            int cutX = Math.Min(placed.X2 + blade / 2, space.X2);
            if (horizontalFirst)
            {
                if (placed.Y2 < space.Y2)
                    sheet.Cuts.Add(new Rect(space.X1, cutY, space.X2, cutY));
                if (placed.X2 < space.X2)
                    sheet.Cuts.Add(new Rect(cutX, space.Y1, cutX, placed.Y2));
                AddFree(free, new Rect(space.X1, placed.Y2 + blade, space.X2, space.Y2));
                AddFree(free, new Rect(placed.X2 + blade, space.Y1, space.X2, placed.Y2));
            }
            else
            {
                if (placed.X2 < space.X2)
                    sheet.Cuts.Add(new Rect(cutX, space.Y1, cutX, space.Y2));
                if (placed.Y2 < space.Y2)
                    sheet.Cuts.Add(new Rect(space.X1, cutY, placed.X2, cutY));
                AddFree(free, new Rect(placed.X2 + blade, space.Y1, space.X2, space.Y2));
                AddFree(free, new Rect(space.X1, placed.Y2 + blade, placed.X2, space.Y2));
            }
        }

        private static void AddFree(List<Rect> free, Rect rect)
        {
            if (rect.Length > 0 && rect.Width > 0)
                free.Add(rect);
        }

        #endregion

        #region Results

        public void SurfaceCovered(int SheetIndex, out double SurfaceCovered, out int RepositoryIndex, out int RepositoryUserData)
        {
            Sheet sheet = m_Sheets[SheetIndex];
            RepositoryPiece stock = m_Repository[sheet.RepositoryIndex];
            SurfaceCovered = sheet.Covered * 100.0 / ((double)stock.Length * stock.Width);
            RepositoryIndex = sheet.RepositoryIndex;
            RepositoryUserData = stock.UserData;
        }

        public void NumberOfUtilizedDemandPieces(int SheetIndex, out int NumberOfUtilizedPieces, out int RepositoryIndex, out int RepositoryUserData)
        {
            NumberOfUtilizedPieces = m_Sheets[SheetIndex].Pieces.Count;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        public void GetUtilizedDemandPiece(int SheetIndex, int PieceIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int RepositoryIndex, out int DemandIndex, out int RepositoryUserData, out int DemandUserData)
        {
            PlacedPiece piece = m_Sheets[SheetIndex].Pieces[PieceIndex];
            TopX = piece.Rect.X1;
            TopY = piece.Rect.Y1;
            BottomX = piece.Rect.X2;
            BottomY = piece.Rect.Y2;
            Rotated = piece.Rotated;
            DemandIndex = piece.DemandIndex;
            DemandUserData = m_Demand[piece.DemandIndex].UserData;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        public void NumberOfWastePieces(int SheetIndex, out int NumberOfWastePieces, out int RepositoryIndex, out int RepositoryUserData)
        {
            NumberOfWastePieces = m_Sheets[SheetIndex].Waste.Count;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        public void GetWastePiece(int SheetIndex, int WasteIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int RepositoryIndex, out int RepositoryUserData)
        {
            Rect waste = m_Sheets[SheetIndex].Waste[WasteIndex];
            TopX = waste.X1;
            TopY = waste.Y1;
            BottomX = waste.X2;
            BottomY = waste.Y2;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        public void NumberOfCuttings(int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData)
        {
            NumberOfCuts = m_Sheets[SheetIndex].Cuts.Count;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        public void GetCut(int SheetIndex, int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int RepositoryIndex, out int RepositoryUserData)
        {
            Rect cut = m_Sheets[SheetIndex].Cuts[CutIndex];
            TopX = cut.X1;
            TopY = cut.Y1;
            BottomX = cut.X2;
            BottomY = cut.Y2;
            CutThickness = BladeWidth;
            SheetOf(SheetIndex, out RepositoryIndex, out RepositoryUserData);
        }

        private void SheetOf(int sheetIndex, out int repositoryIndex, out int repositoryUserData)
        {
            repositoryIndex = m_Sheets[sheetIndex].RepositoryIndex;
            repositoryUserData = m_Repository[repositoryIndex].UserData;
        }

        #endregion

        #region Not part of the replacement

        public void StartNested() { throw new NotSupportedException(); }
        public void GetDemandPiece(int Index, out int Length, out int Width, out int CanRotate, out int UserData, out int Priority) { throw new NotSupportedException(); }
        public void RegisterOptimization2DX(string UserName, string SerialNumber) { throw new NotSupportedException(); }
        public void DemandPieceUtilized(int DemandIndex, out int SheetIndex, out int RepositoryIndex, out int DemandUserData, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void RepositoryPieceUtilized(int Index, out int Utilized, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void GetUtilizedRepositoryPiece(int SheetIndex, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void ManualArrangeSetCut(int Index, int TopX, int TopY, int BottomX, int BottomY, int CutThickness) { throw new NotSupportedException(); }
        public void ManualArrangeSetDemandPiece(int Index, int TopX, int TopY, int BottomX, int BottomY, int Rotated, int UserData) { throw new NotSupportedException(); }
        public void ManualArrangeSetWaste(int Index, int TopX, int TopY, int BottomX, int BottomY) { throw new NotSupportedException(); }
        public void ManualArrangeGuillotineAddPiece(int TopX, int TopY, int BottomX, int BottomY, int Rotated, int CutType, int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd) { throw new NotSupportedException(); }
        public void ManualArrangeIsValidPositionForAPiece(int TopX, int TopY, int BottomX, int BottomY, int CutType, out int AllowCut) { throw new NotSupportedException(); }
        public void ManualArrangeNStagesAddPiece(int TopX, int TopY, int BottomX, int BottomY, int Rotated, int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd) { throw new NotSupportedException(); }
        public void ManualArrangeGuillotineRemovePiece(int IndexOfPiece) { throw new NotSupportedException(); }
        public void ManualArrangeGuillotineMovePiece(int Index, int TopX, int TopY, int BottomX, int BottomY, int Rotated, int CutType, out int AllowMove) { throw new NotSupportedException(); }
        public void ManualArrangeAddCut(int X, int Y, int CutType, int CutThickness, out int AllowCut, out int IndexOfAddedCut, out int IndexOfRemovedWaste, out int IndexOfAddedWaste1, out int IndexOfAddedWaste2) { throw new NotSupportedException(); }
        public void ManualArrangeGlueCuts(int IndexCut1, int IndexCut2, int IndexCut3, out int IndexNewCut1, out int IndexNewCut2, out int IndexNewCut3, out int AllowJoin) { throw new NotSupportedException(); }
        public void ManualArrangeRemoveCut(int IndexCut, out int IndexRemovedWaste1, out int IndexRemovedWaste2, out int IndexInsertedWaste) { throw new NotSupportedException(); }
        public void ManualArrangeSwitchCut(int IndexCut, out int JoinPerformed) { throw new NotSupportedException(); }
        public void ManualArrangeIsValidSwitchCut(int IndexCut, out int AllowSwitch) { throw new NotSupportedException(); }
        public void ManualArrangeIsValidRemoveCut(int IndexCut, out int AllowRemove) { throw new NotSupportedException(); }
        public void ManualArrangeSwitchCutOrientation(int IndexCut, int X, int Y, out int AllowSwitchOrientation) { throw new NotSupportedException(); }
        public void ManualArrangeIsValidSwitchCutOrientation(int IndexCut, int X, int Y, out int AllowSwitchOrientation) { throw new NotSupportedException(); }
        public void ManualArrangeIsValidAddCut(int X, int Y, int CutType, int CutThickness, out int AllowAddCut) { throw new NotSupportedException(); }
        public void ManualArrangeGuillotineIsValidPositionForAPiece(int TopX, int TopY, int BottomX, int BottomY, int CutType, out int AllowCut) { throw new NotSupportedException(); }
        public void SaveToFile(string FileName, int SaveInputData, int SaveParameters, int SaveResults) { throw new NotSupportedException(); }
        public void LoadFromFile(string FileName) { throw new NotSupportedException(); }
        public void SetRepositoryHole(int RepositoryIndex, int HoleIndex, int TopX, int TopY, int BottomX, int BottomY, int UserDataofHole) { throw new NotSupportedException(); }
        public void GetRepositoryHole(int RepositoryIndex, int HoleIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int UserDataofHole) { throw new NotSupportedException(); }
        public void BasicCNC(int SheetIndex, out string CNC, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void WasteSurface(int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void GarbageWaste(int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void CutSurface(int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void CutLength(int SheetIndex, out double Length, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void StartNestingRolls() { throw new NotSupportedException(); }
        public void BasicCNCNumberOfCuts(int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void BasicCNCGetCut(int SheetIndex, int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int Type, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void GetCutMultiStages(int SheetIndex, int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int RepositoryIndex, out int RepositoryUserData) { throw new NotSupportedException(); }
        public void ManualArrangeSetRepositoryPiece(int Length, int Width, int TrimTop, int TrimLeft, int TrimBottom, int TrimRight, int NumHoles) { throw new NotSupportedException(); }
        public void ManualArrangeGetRepositoryPiece(out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int NumHoles) { throw new NotSupportedException(); }
        public void ManualArrangeGetCut(int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Thickness) { throw new NotSupportedException(); }
        public void ManualArrangeGetDemandPiece(int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int UserDefinedData) { throw new NotSupportedException(); }
        public void ManualArrangeGetWaste(int Index, out int TopX, out int TopY, out int BottomX, out int BottomY) { throw new NotSupportedException(); }

        #endregion
    }
}
