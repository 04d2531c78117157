// Stand-in for Infragistics.Documents.Excel: workbooks, worksheets, rows, cells, cell formats,
// images and formulas, handing the work on to the EPPlus package, which reads and writes
// Office Open XML workbooks (.xlsx, .xlsm). Row indexes, column indexes and sizes follow the
// vendor's conventions: 0-based indexes, font and row heights in twentieths of a point.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace Infragistics.Documents.Excel
{
    public enum WorkbookFormat { Excel97To2003 = 0, Excel2007 = 1, Excel2007MacroEnabled = 2, Excel2007MacroEnabledTemplate = 3, Excel2007Template = 4 }

    public enum CellReferenceMode { A1 = 0, R1C1 = 1 }

    public enum ExcelDefaultableBoolean { Default = 0, True = 1, False = 2 }

    /// <summary>A workbook. Excel97To2003 workbooks are also written as Office Open XML,
    /// since EPPlus writes no other form.</summary>
    public class Workbook
    {
        internal ExcelPackage Package { get; }

        public Workbook(WorkbookFormat format)
        {
            Package = new ExcelPackage();
            CurrentFormat = format;
            Worksheets = new WorksheetCollection(this);
            Styles = new WorkbookStyleCollection(this);
        }

        private Workbook(ExcelPackage package, WorkbookFormat format)
        {
            Package = package;
            CurrentFormat = format;
            Worksheets = new WorksheetCollection(this);
            Styles = new WorkbookStyleCollection(this);
        }

        public WorkbookFormat CurrentFormat { get; private set; }
        public CellReferenceMode CellReferenceMode { get; set; } = CellReferenceMode.A1;
        public WorksheetCollection Worksheets { get; }
        public WorkbookStyleCollection Styles { get; }

        public static Workbook Load(string fileName)
        {
            using (var fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                var wb = Load(fs);
                string ext = Path.GetExtension(fileName).ToLowerInvariant();
                if (ext == ".xlsm") wb.CurrentFormat = WorkbookFormat.Excel2007MacroEnabled;
                else if (ext == ".xltx") wb.CurrentFormat = WorkbookFormat.Excel2007Template;
                else if (ext == ".xltm") wb.CurrentFormat = WorkbookFormat.Excel2007MacroEnabledTemplate;
                return wb;
            }
        }

        public static Workbook Load(Stream stream)
        {
            // Only Office Open XML packages can be opened here, so a binary Excel 97-2003 file
            // fails to load. The vendor's Load also reads that format.
            var package = new ExcelPackage(stream);
            // Opening the workbook part makes a file that is no workbook fail here, as the vendor's Load does.
            var sheets = package.Workbook.Worksheets.Count;
            var format = package.Workbook.VbaProject != null ? WorkbookFormat.Excel2007MacroEnabled : WorkbookFormat.Excel2007;
            return new Workbook(package, format);
        }

        public void Save(string fileName) => Save(fileName, null);

        /// <summary>
        /// saveOptions is ignored here. The vendor's overload applies the WorkbookSaveOptions it is
        /// given.
        /// </summary>
        public void Save(string fileName, object saveOptions)
        {
            PrepareForSave();
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                Package.SaveAs(fs);
        }

        private void PrepareForSave()
        {
            if ((CurrentFormat == WorkbookFormat.Excel2007MacroEnabled || CurrentFormat == WorkbookFormat.Excel2007MacroEnabledTemplate)
                && Package.Workbook.VbaProject == null)
                Package.Workbook.CreateVBAProject();
            // An image is placed only once, at the first save after it is added, so anchors
            // changed after that save do not reach later saves. The vendor's workbook writes each
            // shape's current anchors on every save.
            foreach (var ws in Worksheets.All) ws.PlaceImages();
        }
    }

    public class WorksheetCollection
    {
        private readonly Workbook m_book;
        private readonly List<Worksheet> m_items = new List<Worksheet>();

        internal WorksheetCollection(Workbook book)
        {
            m_book = book;
            foreach (var ws in book.Package.Workbook.Worksheets) m_items.Add(new Worksheet(book, ws));
        }

        public int Count => m_items.Count;
        public Worksheet this[int index] => m_items[index];

        public Worksheet Add(string name)
        {
            var ws = new Worksheet(m_book, m_book.Package.Workbook.Worksheets.Add(name));
            m_items.Add(ws);
            return ws;
        }

        internal IEnumerable<Worksheet> All => m_items;
    }

    public class WorkbookStyleCollection
    {
        internal WorkbookStyleCollection(Workbook book) { NormalStyle = new WorkbookStyle(book); }
        public WorkbookStyle NormalStyle { get; }
    }

    /// <summary>The workbook's Normal style.</summary>
    public class WorkbookStyle
    {
        internal WorkbookStyle(Workbook book)
        {
            var named = book.Package.Workbook.Styles.NamedStyles;
            ExcelStyle style = null;
            // If the package has no style named Normal, the format holds no style. Its font then
            // reads Default and 220, and setting it changes nothing. The vendor's workbook always
            // has a Normal style that can be changed.
            foreach (var ns in named) if (ns.Name == "Normal") { style = ns.Style; break; }
            StyleFormat = new CellFormat(style, null);
        }

        public CellFormat StyleFormat { get; }
    }

    /// <summary>The look of a cell, a row or a style.</summary>
    public class CellFormat
    {
        private readonly ExcelStyle m_style;
        private readonly Action m_touch;

        internal CellFormat(ExcelStyle style, Action touch) { m_style = style; m_touch = touch; Font = new WorkbookFont(style, touch); }

        public WorkbookFont Font { get; }
    }

    public class WorkbookFont
    {
        private readonly ExcelStyle m_style;
        private readonly Action m_touch;

        internal WorkbookFont(ExcelStyle style, Action touch) { m_style = style; m_touch = touch; }

        public ExcelDefaultableBoolean Bold
        {
            get => m_style == null ? ExcelDefaultableBoolean.Default : m_style.Font.Bold ? ExcelDefaultableBoolean.True : ExcelDefaultableBoolean.False;
            // Setting Default leaves the current boldness as it is. The vendor's font drops its
            // own setting and goes back to the inherited one.
            set { m_touch?.Invoke(); if (m_style != null && value != ExcelDefaultableBoolean.Default) m_style.Font.Bold = value == ExcelDefaultableBoolean.True; }
        }

        /// <summary>Font height in twentieths of a point.</summary>
        public int Height
        {
            get => m_style == null ? 220 : (int)Math.Round(m_style.Font.Size * 20);
            set { m_touch?.Invoke(); if (m_style != null && value > 0) m_style.Font.Size = value / 20f; }
        }
    }

    public class Worksheet
    {
        internal ExcelWorksheet Sheet { get; }
        private readonly List<WorksheetImage> m_placed = new List<WorksheetImage>();

        internal Worksheet(Workbook book, ExcelWorksheet sheet)
        {
            Workbook = book;
            Sheet = sheet;
            Rows = new WorksheetRowCollection(this);
            Shapes = new WorksheetShapeCollection(this);
        }

        public Workbook Workbook { get; }
        public string Name { get => Sheet.Name; set => Sheet.Name = value; }
        public WorksheetRowCollection Rows { get; }
        public WorksheetShapeCollection Shapes { get; }

        /// <summary>Puts the images added since the last save into the sheet's drawings.</summary>
        internal void PlaceImages()
        {
            foreach (var img in Shapes.Images)
            {
                if (m_placed.Contains(img)) continue;
                img.Place(this);
                m_placed.Add(img);
            }
        }
    }

    public class WorksheetRowCollection
    {
        private readonly Worksheet m_sheet;
        private readonly Dictionary<int, WorksheetRow> m_rows = new Dictionary<int, WorksheetRow>();

        internal WorksheetRowCollection(Worksheet sheet) { m_sheet = sheet; }

        public WorksheetRow this[int index]
        {
            get
            {
                if (index < 0) throw new ArgumentOutOfRangeException(nameof(index));
                if (!m_rows.TryGetValue(index, out var row)) { row = new WorksheetRow(m_sheet, index); m_rows[index] = row; }
                return row;
            }
        }
    }

    public class WorksheetRow
    {
        private readonly Worksheet m_sheet;

        internal WorksheetRow(Worksheet sheet, int index)
        {
            m_sheet = sheet;
            Index = index;
            Cells = new WorksheetCellCollection(sheet, index);
            CellFormat = new CellFormat(sheet.Sheet.Row(index + 1).Style, null);
        }

        private int Index { get; }
        public WorksheetCellCollection Cells { get; }
        public CellFormat CellFormat { get; }

        /// <summary>Row height in twentieths of a point.</summary>
        public int Height
        {
            get => (int)Math.Round(m_sheet.Sheet.Row(Index + 1).Height * 20);
            set
            {
                var r = m_sheet.Sheet.Row(Index + 1);
                r.Height = value / 20.0;
                r.CustomHeight = true;
            }
        }
    }

    public class WorksheetCellCollection
    {
        private readonly Worksheet m_sheet;
        private readonly int m_row;
        private readonly Dictionary<int, WorksheetCell> m_cells = new Dictionary<int, WorksheetCell>();

        internal WorksheetCellCollection(Worksheet sheet, int row) { m_sheet = sheet; m_row = row; }

        public WorksheetCell this[int index]
        {
            get
            {
                if (index < 0) throw new ArgumentOutOfRangeException(nameof(index));
                if (!m_cells.TryGetValue(index, out var cell)) { cell = new WorksheetCell(m_sheet, m_row, index); m_cells[index] = cell; }
                return cell;
            }
        }
    }

    public class WorksheetCell
    {
        private static readonly Regex R1C1Ref = new Regex(@"(?<![A-Za-z])R\[?-?\d*\]?C\[?-?\d*\]?(?![A-Za-z(])", RegexOptions.Compiled);
        private static readonly Regex A1Ref = new Regex(@"(?<![A-Za-z])\$?[A-Za-z]{1,3}\$?\d+(?![\w(])", RegexOptions.Compiled);
        private CellFormat m_format;

        internal WorksheetCell(Worksheet sheet, int row, int column) { Worksheet = sheet; RowIndex = row; ColumnIndex = column; }

        internal Worksheet Worksheet { get; }
        internal int RowIndex { get; }
        internal int ColumnIndex { get; }

        private ExcelRange Range => Worksheet.Sheet.Cells[RowIndex + 1, ColumnIndex + 1];

        public object Value
        {
            get
            {
                var v = Range.Value;
                if (v is string s && s.Length == 0) return null;
                return v;
            }
            set
            {
                var r = Range;
                r.Value = value is DBNull ? null : value;
                if (value is DateTime && string.IsNullOrEmpty(r.Style.Numberformat.Format) || value is DateTime && r.Style.Numberformat.Format == "General")
                    r.Style.Numberformat.Format = "yyyy-mm-dd hh:mm:ss";
            }
        }

        public CellFormat CellFormat => m_format ?? (m_format = new CellFormat(Range.Style, null));

        /// <summary>Sets the cell's formula. References written as R1C1 ("=R8C19*R8C5",
        /// "=SUM(R7C8: R22C8)") are taken as R1C1 whatever the workbook's reference mode;
        /// others as A1. A formula that does not parse ("=() * R25C6") is refused.</summary>
        public void ApplyFormula(string formula)
        {
            if (formula == null) throw new ArgumentNullException(nameof(formula));
            var text = formula.Trim();
            if (text.StartsWith("=")) text = text.Substring(1);
            if (!FormulaSyntax.Parses(text)) throw new ArgumentException("The formula does not parse: " + formula, nameof(formula));
            // The vendor's ApplyFormula reads references by the workbook's CellReferenceMode
            // alone, so there an R1C1 formula in an A1 workbook does not parse. Here it is
            // accepted.
            bool r1c1 = Worksheet.Workbook.CellReferenceMode == CellReferenceMode.R1C1
                || (R1C1Ref.IsMatch(text) && !A1Ref.IsMatch(R1C1Ref.Replace(text, "")));
            var r = Range;
            if (r1c1)
            {
                text = Regex.Replace(text, @"\s*:\s*", ":");
                r.FormulaR1C1 = text;
            }
            else
            {
                r.Formula = text;
            }
        }
    }

    /// <summary>The formula grammar: operands (numbers, strings, references, ranges, names),
    /// function calls and bracketed expressions, joined by binary operators, with signs and
    /// percent signs.</summary>
    internal static class FormulaSyntax
    {
        private static readonly Regex Token = new Regex(@"\G\s*(""(?:[^""]|"""")*""|(?:'[^']*'!)?(?:\[-?\d+\]|[\w$.!])+|<>|<=|>=|[-+*/^&=<>:,()%])", RegexOptions.Compiled);
        private static readonly string[] Binary = { "+", "-", "*", "/", "^", "&", "=", "<", ">", "<=", ">=", "<>", ":" };

        public static bool Parses(string text)
        {
            var tokens = new List<string>();
            int at = 0;
            for (Match m = Token.Match(text); m.Success; m = Token.Match(text, at)) { tokens.Add(m.Groups[1].Value); at = m.Index + m.Length; }
            if (text.Substring(at).Trim().Length > 0) return false;
            int i = 0;
            return Expression(tokens, ref i) && i == tokens.Count;
        }

        private static bool Expression(List<string> t, ref int i)
        {
            if (!Operand(t, ref i)) return false;
            while (i < t.Count && Array.IndexOf(Binary, t[i]) >= 0)
            {
                i++;
                if (!Operand(t, ref i)) return false;
            }
            return true;
        }

        private static bool Operand(List<string> t, ref int i)
        {
            while (i < t.Count && (t[i] == "+" || t[i] == "-")) i++;
            if (i >= t.Count) return false;
            var s = t[i++];
            if (s == "(")
            {
                if (!Expression(t, ref i) || !Next(t, ref i, ")")) return false;
            }
            else if (s.Length == 1 && "+-*/^&=<>:,)%".IndexOf(s[0]) >= 0 || s == "<>" || s == "<=" || s == ">=")
                return false;
            else if (Next(t, ref i, "(") && !Next(t, ref i, ")"))
            {
                do { if (!Expression(t, ref i)) return false; } while (Next(t, ref i, ","));
                if (!Next(t, ref i, ")")) return false;
            }
            while (Next(t, ref i, "%")) { }
            return true;
        }

        private static bool Next(List<string> t, ref int i, string what)
        {
            if (i >= t.Count || t[i] != what) return false;
            i++;
            return true;
        }
    }

    public abstract class WorksheetShape
    {
        public WorksheetCell TopLeftCornerCell { get; set; }
        public PointF TopLeftCornerPosition { get; set; }
        public WorksheetCell BottomRightCornerCell { get; set; }
        public PointF BottomRightCornerPosition { get; set; }
    }

    /// <summary>A picture anchored to two cells; positions are percentages of the cells.</summary>
    public class WorksheetImage : WorksheetShape
    {
        private static int s_count;

        public WorksheetImage(Image image) { Image = image ?? throw new ArgumentNullException(nameof(image)); }

        public Image Image { get; }

        private const int EmuPerPixel = 9525;

        internal void Place(Worksheet sheet)
        {
            var ws = sheet.Sheet;
            var image = Image;
            if (image.HorizontalResolution <= 0 || image.VerticalResolution <= 0)
            {
                // EPPlus sizes the picture by its resolution, which Mono leaves at 0 for new bitmaps.
                var copy = new Bitmap(image);
                copy.SetResolution(96, 96);
                image = copy;
            }
            var pic = ws.Drawings.AddPicture("Picture" + (++s_count), image);
            var from = TopLeftCornerCell ?? sheet.Rows[0].Cells[0];
            var to = BottomRightCornerCell;
            int RowPx(int row) => (int)Math.Round(ws.Row(row + 1).Height * 96 / 72.0);
            int ColPx(int col) => (int)Math.Round(ws.Column(col + 1).Width * 7 + 5);
            pic.SetPosition(from.RowIndex, (int)(RowPx(from.RowIndex) * TopLeftCornerPosition.Y / 100),
                            from.ColumnIndex, (int)(ColPx(from.ColumnIndex) * TopLeftCornerPosition.X / 100));
            if (to != null)
            {
                pic.To.Row = to.RowIndex;
                pic.To.RowOff = (int)(RowPx(to.RowIndex) * BottomRightCornerPosition.Y / 100) * EmuPerPixel;
                pic.To.Column = to.ColumnIndex;
                pic.To.ColumnOff = (int)(ColPx(to.ColumnIndex) * BottomRightCornerPosition.X / 100) * EmuPerPixel;
            }
        }
    }

    public class WorksheetShapeCollection
    {
        private readonly Worksheet m_sheet;
        private readonly List<WorksheetShape> m_items = new List<WorksheetShape>();

        internal WorksheetShapeCollection(Worksheet sheet) { m_sheet = sheet; }

        /// <summary>
        /// Any shape can be added, but only WorksheetImage shapes are ever placed in the file, so
        /// other shapes are kept and never written. The vendor's workbook saves every shape kind it
        /// supports.
        /// </summary>
        public void Add(WorksheetShape shape) => m_items.Add(shape);

        internal IEnumerable<WorksheetImage> Images
        {
            get { foreach (var s in m_items) if (s is WorksheetImage i) yield return i; }
        }
    }
}
