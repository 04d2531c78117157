// Stand-in for Infragistics.Win.UltraWinTree.UltraTree: a tree drawn by itself on a Windows
// Forms control, with expansion signs, check boxes, images, column cells, selection, label
// editing, scrolling and the tree's events.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Draws the model itself on one control. Expanded nodes are flattened, in display order, into
    /// a cached list of rows that LayoutChanged marks stale; scrolling, painting, hit testing and
    /// key moves all index into that list. LayoutRow measures a row's parts again each time it is
    /// painted or hit-tested, so drawing and clicks agree. Nodes and collections call back into
    /// LayoutChanged, NodeRemoved, SetNodeSelected and the Raise methods. BeginUpdate holds layout
    /// and painting until the matching EndUpdate brings the count back to zero.
    /// </summary>
    public class UltraTree : Control, ISupportInitialize
    {
        private const int IndicatorSize = 9;
        private const int CheckSize = 13;

        /// <summary>
        /// Only a vertical bar exists here; the real tree also scrolls sideways when rows are wider
        /// than the control.
        /// </summary>
        private readonly VScrollBar m_scroll;
        private Override m_override;
        private int m_updateCount;
        private int m_top;
        private List<Row> m_rows = new List<Row>();
        private bool m_rowsDirty = true;
        private TextBox m_editBox;
        private UltraTreeNode m_editNode;

        private sealed class Row
        {
            public UltraTreeNode Node;
            public int Level;
        }

        public UltraTree()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            Nodes = new TreeNodesCollection(this);
            SelectedNodes = new SelectedNodesCollection(this);
            m_scroll = new VScrollBar { Dock = DockStyle.Right, Visible = false, SmallChange = 1, LargeChange = 1 };
            m_scroll.ValueChanged += (s, e) => { m_top = m_scroll.Value; Invalidate(); };
            Controls.Add(m_scroll);
            Override = new Override();
            Size = new Size(150, 150);
        }

        public TreeNodesCollection Nodes { get; }
        public SelectedNodesCollection SelectedNodes { get; }
        public UltraTreeColumnSettings ColumnSettings { get; } = new UltraTreeColumnSettings();
        public ImageList ImageList { get; set; }
        public Color ImageTransparentColor { get; set; } = Color.Transparent;
        public int Indent { get; set; } = 16;
        public bool ShowRootLines { get; set; } = true;
        public bool HideSelection { get; set; } = true;
        public Color NodeConnectorColor { get; set; } = SystemColors.ControlDark;
        /// <summary>
        /// Stored but never drawn here; the real tree draws connector lines between nodes in this
        /// style and color.
        /// </summary>
        public NodeConnectorStyle NodeConnectorStyle { get; set; }
        public ScrollBarLook ScrollBarLook { get; set; } = new ScrollBarLook();
        public Size LeftImagesSize { get; set; } = new Size(16, 16);
        /// <summary>
        /// Private here, unlike the real tree, where ActiveNode and ActiveCell are public and can
        /// be set from outside.
        /// </summary>
        private UltraTreeNode ActiveNode { get; set; }
        private UltraTreeNodeCell ActiveCell { get; set; }
        public bool IsUpdating => m_updateCount > 0;

        public Override Override
        {
            get => m_override;
            set { m_override = value ?? new Override(); m_override.Tree = this; LayoutChanged(); }
        }

        /// <summary>The tree's whole area; finds the part under a point.</summary>
        public UIElement UIElement => new TreeUIElement(this);

        public event AfterNodeSelectEventHandler AfterSelect;
        public event BeforeNodeSelectEventHandler BeforeSelect;
        public event AfterNodeChangedEventHandler AfterCheck;
        public event BeforeNodeChangedEventHandler BeforeExpand;
        public event BeforeNodeChangedEventHandler BeforeLabelEdit;
        public event AfterNodeChangedEventHandler AfterLabelEdit;
        public event BeforeCellActivateEventHandler BeforeCellActivate;
        public event BeforeCellEnterEditModeEventHandler BeforeCellEnterEditMode;
        public event CellValueChangedEventHandler CellValueChanged;

        internal void RaiseAfterCheck(NodeEventArgs e) => AfterCheck?.Invoke(this, e);
        internal void RaiseBeforeExpand(CancelableNodeEventArgs e) => BeforeExpand?.Invoke(this, e);

        public void BeginUpdate() { m_updateCount++; }

        public void EndUpdate()
        {
            if (m_updateCount > 0) m_updateCount--;
            if (m_updateCount == 0) LayoutChanged();
        }

        public void BeginInit() { }
        public void EndInit() { LayoutChanged(); }

        /// <summary>The first node with this key anywhere in the tree.</summary>
        public UltraTreeNode GetNodeByKey(string key)
        {
            if (key == null) return null;
            return Find(Nodes, key);
        }

        private static UltraTreeNode Find(TreeNodesCollection nodes, string key)
        {
            foreach (var n in nodes)
            {
                if (n.Key == key) return n;
                var hit = Find(n.Nodes, key);
                if (hit != null) return hit;
            }
            return null;
        }

        public UltraTreeNode GetNodeFromPoint(Point point)
        {
            int i = RowIndexAt(point.Y);
            return i < 0 ? null : Rows[i].Node;
        }

        // ---------------------------------------------------------------- selection

        internal void ClearSelection()
        {
            if (SelectedNodes.Count == 0) return;
            SelectedNodes.Items.Clear();
            Invalidate();
        }

        /// <summary>Selects or unselects a node, raising BeforeSelect and AfterSelect.</summary>
        internal void SetNodeSelected(UltraTreeNode node, bool selected, bool replace)
        {
            var next = new SelectedNodesCollection();
            var mode = EffectiveSelectType();
            if (selected)
            {
                if (!replace && (mode == SelectType.Extended || mode == SelectType.ExtendedAutoDrag))
                    foreach (var n in SelectedNodes.Items) next.Items.Add(n);
                if (!next.Items.Contains(node)) next.Items.Add(node);
            }
            else
            {
                foreach (var n in SelectedNodes.Items) if (n != node) next.Items.Add(n);
            }
            if (next.Items.SequenceEqual(SelectedNodes.Items)) return;
            var before = new BeforeSelectEventArgs(next);
            BeforeSelect?.Invoke(this, before);
            if (before.Cancel) return;
            SelectedNodes.Items.Clear();
            SelectedNodes.Items.AddRange(next.Items);
            if (selected) ActiveNode = node;
            var after = new SelectedNodesCollection();
            after.Items.AddRange(next.Items);
            AfterSelect?.Invoke(this, new SelectEventArgs(after));
            Invalidate();
        }

        internal void NodeRemoved(UltraTreeNode node)
        {
            bool changed = false;
            foreach (var n in SelectedNodes.Items.ToArray())
            {
                for (var p = n; p != null; p = p.Parent)
                    if (p == node) { SelectedNodes.Items.Remove(n); changed = true; break; }
            }
            for (var p = ActiveNode; p != null; p = p.Parent)
                if (p == node) { ActiveNode = null; break; }
            if (ActiveCell != null)
                for (var p = ActiveCell.Node; p != null; p = p.Parent)
                    if (p == node) { ActiveCell = null; break; }
            if (changed) Invalidate();
        }

        private SelectType EffectiveSelectType()
        {
            var t = m_override.SelectionType;
            return t == SelectType.Default ? SelectType.Single : t;
        }

        // ---------------------------------------------------------------- layout

        internal void LayoutChanged()
        {
            m_rowsDirty = true;
            if (IsUpdating) return;
            UpdateScroll();
            Invalidate();
        }

        private List<Row> Rows
        {
            get
            {
                if (m_rowsDirty)
                {
                    var rows = new List<Row>();
                    AddRows(rows, null, Nodes, 0);
                    m_rows = rows;
                    m_rowsDirty = false;
                }
                return m_rows;
            }
        }

        private void AddRows(List<Row> rows, UltraTreeNode parent, TreeNodesCollection nodes, int level)
        {
            foreach (var n in SortedChildren(parent, nodes))
            {
                rows.Add(new Row { Node = n, Level = level });
                if (n.Expanded) AddRows(rows, n, n.Nodes, level + 1);
            }
        }

        /// <summary>The nodes in the order shown: by a sorted column's values where the nodes
        /// show columns, else by text where sorting is asked for, else as added.</summary>
        private IEnumerable<UltraTreeNode> SortedChildren(UltraTreeNode parent, TreeNodesCollection nodes)
        {
            var list = nodes.ToList();
            if (list.Count < 2) return list;
            var first = list[0];
            if (ShowsColumns(first))
            {
                var set = first.ColumnSetResolved;
                var col = set.Columns.FirstOrDefault(c => c.SortType == SortType.Ascending || c.SortType == SortType.Descending);
                if (col != null)
                {
                    var sorted = list.OrderBy(n => n.Cells[col.Key].Value, ValueComparer.Instance).ToList();
                    if (col.SortType == SortType.Descending) sorted.Reverse();
                    return sorted;
                }
            }
            var sort = parent?.OverrideOrNull?.Sort ?? SortType.Default;
            if (sort == SortType.Default) sort = m_override.Sort;
            if (sort == SortType.Ascending) return list.OrderBy(n => n.Text, StringComparer.CurrentCultureIgnoreCase).ToList();
            if (sort == SortType.Descending) return list.OrderByDescending(n => n.Text, StringComparer.CurrentCultureIgnoreCase).ToList();
            return list;
        }

        private sealed class ValueComparer : IComparer<object>
        {
            public static readonly ValueComparer Instance = new ValueComparer();

            public int Compare(object a, object b)
            {
                if (a == null || a is string sa && sa.Length == 0) return (b == null || b is string sb && sb.Length == 0) ? 0 : -1;
                if (b == null || b is string sb2 && sb2.Length == 0) return 1;
                if (IsNumber(a) && IsNumber(b)) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
                return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCultureIgnoreCase);
            }

            private static bool IsNumber(object o) => o is int || o is long || o is double || o is float || o is decimal || o is short;
        }

        internal bool ShowsColumns(UltraTreeNode node)
        {
            if (node.ColumnSetResolved == null) return false;
            var show = node.OverrideOrNull?.ShowColumns ?? DefaultableBoolean.Default;
            if (show == DefaultableBoolean.Default) show = m_override.ShowColumns;
            return show != DefaultableBoolean.False;
        }

        private NodeStyle EffectiveNodeStyle(UltraTreeNode node)
        {
            var s = node.OverrideOrNull?.NodeStyle ?? NodeStyle.Default;
            if (s == NodeStyle.Default && node.Parent != null) s = node.Parent.OverrideOrNull?.NodeStyle ?? NodeStyle.Default;
            if (s == NodeStyle.Default) s = m_override.NodeStyle;
            return s;
        }

        private bool HasIndicator(UltraTreeNode node)
        {
            var s = node.OverrideOrNull?.ShowExpansionIndicator ?? ShowExpansionIndicator.Default;
            if (s == ShowExpansionIndicator.Default) s = m_override.ShowExpansionIndicator;
            if (s == ShowExpansionIndicator.Always) return true;
            if (s == ShowExpansionIndicator.Never) return false;
            return node.Nodes.Count > 0;
        }

        private int RowHeight
        {
            get
            {
                if (m_override.ItemHeight > 0) return m_override.ItemHeight;
                int h = Font.Height + 4;
                h = Math.Max(h, LeftImagesSize.Height + 2);
                if (ImageList != null) h = Math.Max(h, ImageList.ImageSize.Height + 2);
                var set = m_override.ColumnSet;
                if (set != null)
                    foreach (var c in set.Columns) h = Math.Max(h, c.LayoutInfo.PreferredCellSize.Height);
                return h;
            }
        }

        private int HeaderHeight => m_override.ColumnSet != null && Rows.Any(r => ShowsColumns(r.Node)) ? Font.Height + 6 : 0;

        private int VisibleRowCount => Math.Max(1, (ClientSize.Height - HeaderHeight) / RowHeight);

        private void UpdateScroll()
        {
            int total = Rows.Count;
            int visible = VisibleRowCount;
            if (total > visible)
            {
                m_scroll.Maximum = total - 1;
                m_scroll.LargeChange = visible;
                m_top = Math.Min(m_top, total - visible);
                m_scroll.Value = Math.Max(0, m_top);
                m_scroll.Visible = true;
            }
            else
            {
                m_top = 0;
                m_scroll.Value = 0;
                m_scroll.Visible = false;
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (!IsUpdating) UpdateScroll();
        }

        internal void EnsureVisible(UltraTreeNode node)
        {
            int i = Rows.FindIndex(r => r.Node == node);
            if (i < 0) return;
            if (i < m_top) m_top = i;
            else if (i >= m_top + VisibleRowCount) m_top = i - VisibleRowCount + 1;
            UpdateScroll();
            Invalidate();
        }

        internal UltraTreeNode VisibleNeighbour(UltraTreeNode node, int step)
        {
            int i = Rows.FindIndex(r => r.Node == node);
            if (i < 0) return null;
            i += step;
            return i >= 0 && i < Rows.Count ? Rows[i].Node : null;
        }

        private int RowIndexAt(int y)
        {
            y -= HeaderHeight;
            if (y < 0) return -1;
            int i = m_top + y / RowHeight;
            return i < Rows.Count ? i : -1;
        }

        private Rectangle RowBounds(int index)
        {
            int width = ClientSize.Width - (m_scroll.Visible ? m_scroll.Width : 0);
            return new Rectangle(0, HeaderHeight + (index - m_top) * RowHeight, width, RowHeight);
        }

        /// <summary>Where the parts of one row are drawn.</summary>
        private sealed class RowLayout
        {
            public Rectangle Indicator = Rectangle.Empty;
            public Rectangle Check = Rectangle.Empty;
            public List<KeyValuePair<Image, Rectangle>> Images = new List<KeyValuePair<Image, Rectangle>>();
            public Rectangle Text = Rectangle.Empty;
            public List<KeyValuePair<UltraTreeNodeColumn, Rectangle>> Cells = new List<KeyValuePair<UltraTreeNodeColumn, Rectangle>>();
        }

        private RowLayout LayoutRow(Row row, Rectangle bounds)
        {
            var lay = new RowLayout();
            var n = row.Node;
            int x = 2 + row.Level * Indent;
            if (ShowRootLines || row.Level > 0)
            {
                if (HasIndicator(n))
                    lay.Indicator = new Rectangle(x + 2, bounds.Y + (bounds.Height - IndicatorSize) / 2, IndicatorSize, IndicatorSize);
                x += 16;
            }
            var style = EffectiveNodeStyle(n);
            // Only the check-box styles get a glyph; a node with the OptionButton style draws no
            // option button here, unlike the real tree.
            if (style == NodeStyle.CheckBox || style == NodeStyle.CheckBoxTriState)
            {
                lay.Check = new Rectangle(x, bounds.Y + (bounds.Height - CheckSize) / 2, CheckSize, CheckSize);
                x += CheckSize + 3;
            }
            foreach (var img in NodeImages(n))
            {
                var sz = LeftImagesSize;
                lay.Images.Add(new KeyValuePair<Image, Rectangle>(img, new Rectangle(x, bounds.Y + (bounds.Height - sz.Height) / 2, sz.Width, sz.Height)));
                x += sz.Width + 2;
            }
            if (ShowsColumns(n))
            {
                foreach (var col in n.ColumnSetResolved.Columns.OrderBy(c => c.LayoutInfo.OriginY).ThenBy(c => c.LayoutInfo.OriginX))
                {
                    int w = ColumnWidth(col);
                    lay.Cells.Add(new KeyValuePair<UltraTreeNodeColumn, Rectangle>(col, new Rectangle(x, bounds.Y, w, bounds.Height)));
                    x += w;
                }
            }
            else
            {
                int w = TextRenderer.MeasureText(n.Text, NodeFont(n)).Width + 6;
                lay.Text = new Rectangle(x, bounds.Y, w, bounds.Height);
            }
            return lay;
        }

        private IEnumerable<Image> NodeImages(UltraTreeNode n)
        {
            var ov = n.OverrideOrNull;
            if (ov != null)
            {
                var app = n.Expanded && ov.ExpandedNodeAppearance?.Image != null ? ov.ExpandedNodeAppearance : ov.NodeAppearance;
                var img = app?.ResolveImage(ImageList);
                if (img != null) yield return img;
            }
            foreach (var o in n.LeftImages)
            {
                var img = new Appearance { Image = o }.ResolveImage(ImageList);
                if (img != null) yield return img;
            }
        }

        private Font NodeFont(UltraTreeNode n)
        {
            var bold = n.OverrideOrNull?.NodeAppearance?.FontData.Bold ?? DefaultableBoolean.Default;
            if (bold == DefaultableBoolean.Default) bold = m_override.NodeAppearance?.FontData.Bold ?? DefaultableBoolean.Default;
            return bold == DefaultableBoolean.True ? new Font(Font, FontStyle.Bold) : Font;
        }

        private int ColumnWidth(UltraTreeNodeColumn col)
        {
            int w = col.LayoutInfo.PreferredCellSize.Width;
            if (w > 0) return w;
            w = TextRenderer.MeasureText(col.Text ?? col.Key ?? "", Font).Width + 8;
            if (col.AutoSizeMode == ColumnAutoSizeMode.AllNodes || col.AutoSizeMode == ColumnAutoSizeMode.VisibleNodes || col.AutoSizeMode == ColumnAutoSizeMode.AllNodesWithDescendants)
                foreach (var r in Rows)
                    if (ShowsColumns(r.Node) && r.Node.ColumnSetResolved == col.ColumnSet)
                        w = Math.Max(w, TextRenderer.MeasureText(r.Node.Cells[col.Key].Text, Font).Width + 8);
            return Math.Max(w, 24);
        }

        /// <summary>Where a cell is drawn now (empty when its node is not on screen).</summary>
        internal Rectangle CellRectangle(UltraTreeNodeCell cell)
        {
            var rows = Rows;
            for (int i = m_top; i < rows.Count && i < m_top + VisibleRowCount + 1; i++)
            {
                if (rows[i].Node != cell.Node) continue;
                var lay = LayoutRow(rows[i], RowBounds(i));
                foreach (var kv in lay.Cells)
                    if (kv.Key.Key == cell.Key) return kv.Value;
            }
            return Rectangle.Empty;
        }

        // ---------------------------------------------------------------- painting

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (IsUpdating) return;
            var g = e.Graphics;
            g.Clear(Enabled ? BackColor : SystemColors.Control);
            var rows = Rows;
            int headerH = HeaderHeight;
            Row headerRow = null;
            Rectangle headerBounds = Rectangle.Empty;
            for (int i = m_top; i < rows.Count && i <= m_top + VisibleRowCount; i++)
            {
                var row = rows[i];
                var bounds = RowBounds(i);
                var lay = LayoutRow(row, bounds);
                if (headerRow == null && lay.Cells.Count > 0) { headerRow = row; headerBounds = bounds; }
                PaintRow(g, row, bounds, lay);
            }
            if (headerH > 0)
            {
                if (headerRow == null)
                {
                    int k = rows.FindIndex(r => ShowsColumns(r.Node));
                    if (k >= 0) { headerRow = rows[k]; headerBounds = RowBounds(k); }
                }
                if (headerRow != null) PaintHeader(g, headerRow, headerBounds, headerH);
            }
        }

        private void PaintHeader(Graphics g, Row row, Rectangle bounds, int height)
        {
            var lay = LayoutRow(row, bounds);
            g.FillRectangle(SystemBrushes.Control, 0, 0, bounds.Width, height);
            foreach (var kv in lay.Cells)
            {
                var r = new Rectangle(kv.Value.X, 0, kv.Value.Width, height);
                var back = kv.Key.HeaderAppearance?.BackColor ?? Color.Empty;
                if (!back.IsEmpty) using (var b = new SolidBrush(back)) g.FillRectangle(b, r);
                g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
                TextRenderer.DrawText(g, kv.Key.Text ?? kv.Key.Key, Font, r, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis);
            }
        }

        private void PaintRow(Graphics g, Row row, Rectangle bounds, RowLayout lay)
        {
            var n = row.Node;
            bool selected = SelectedNodes.Contains(n) && (Focused || !HideSelection);
            if (!lay.Indicator.IsEmpty)
            {
                var r = lay.Indicator;
                g.FillRectangle(Brushes.White, r);
                g.DrawRectangle(SystemPens.ControlDark, r);
                int my = r.Y + r.Height / 2, mx = r.X + r.Width / 2;
                g.DrawLine(Pens.Black, r.X + 2, my, r.Right - 2, my);
                if (!n.Expanded) g.DrawLine(Pens.Black, mx, r.Y + 2, mx, r.Bottom - 2);
            }
            if (!lay.Check.IsEmpty)
            {
                var state = n.CheckedState == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal;
                ControlPaint.DrawCheckBox(g, lay.Check, state | ButtonState.Flat);
                if (n.CheckedState == CheckState.Indeterminate)
                    g.FillRectangle(SystemBrushes.ControlDark, Rectangle.Inflate(lay.Check, -3, -3));
            }
            foreach (var kv in lay.Images) g.DrawImage(kv.Key, kv.Value);
            var fore = Enabled ? ForeColor : SystemColors.GrayText;
            if (lay.Cells.Count == 0)
            {
                if (selected) g.FillRectangle(SystemBrushes.Highlight, lay.Text);
                TextRenderer.DrawText(g, n.Text, NodeFont(n), lay.Text, selected ? SystemColors.HighlightText : fore,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.NoPrefix);
                return;
            }
            foreach (var kv in lay.Cells)
            {
                var col = kv.Key;
                var r = kv.Value;
                var cell = n.Cells[col.Key];
                Color back = Color.Empty;
                if (ActiveCell == cell) back = ColumnSettings.ActiveCellAppearance?.BackColor ?? Color.Empty;
                if (back.IsEmpty && selected) back = SystemColors.Highlight;
                if (back.IsEmpty) back = cell.Appearance?.BackColor ?? Color.Empty;
                if (back.IsEmpty) back = col.CellAppearance?.BackColor ?? Color.Empty;
                if (!back.IsEmpty) using (var b = new SolidBrush(back)) g.FillRectangle(b, r);
                g.DrawRectangle(SystemPens.ControlLight, r.X, r.Y, r.Width - 1, r.Height - 1);
                var img = cell.Appearance?.ResolveImage(ImageList) ?? col.CellAppearance?.ResolveImage(ImageList);
                if (col.IsCheck)
                {
                    bool on = cell.Value is bool bv ? bv : cell.Value != null && cell.Text.Equals("true", StringComparison.OrdinalIgnoreCase);
                    var cr = new Rectangle(r.X + (r.Width - CheckSize) / 2, r.Y + (r.Height - CheckSize) / 2, CheckSize, CheckSize);
                    ControlPaint.DrawCheckBox(g, cr, (on ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
                }
                else if (img != null)
                {
                    int s = Math.Min(r.Height - 2, Math.Min(r.Width - 2, 16));
                    g.DrawImage(img, new Rectangle(r.X + (r.Width - s) / 2, r.Y + (r.Height - s) / 2, s, s));
                }
                else
                {
                    TextRenderer.DrawText(g, cell.Text, Font, r, selected && back == SystemColors.Highlight ? SystemColors.HighlightText : fore,
                        TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
                }
            }
        }

        // ---------------------------------------------------------------- input

        private enum HitPart { None, Indicator, Check, Image, Text, Cell }

        private HitPart HitTest(Point p, out UltraTreeNode node, out UltraTreeNodeColumn column, out Rectangle part)
        {
            node = null; column = null; part = Rectangle.Empty;
            int i = RowIndexAt(p.Y);
            if (i < 0) return HitPart.None;
            var row = Rows[i];
            node = row.Node;
            var bounds = RowBounds(i);
            var lay = LayoutRow(row, bounds);
            if (lay.Indicator.Contains(p) || (!lay.Indicator.IsEmpty && Rectangle.Inflate(lay.Indicator, 3, bounds.Height / 2).Contains(p))) { part = lay.Indicator; return HitPart.Indicator; }
            if (lay.Check.Contains(p)) { part = lay.Check; return HitPart.Check; }
            foreach (var kv in lay.Cells)
                if (kv.Value.Contains(p)) { column = kv.Key; part = kv.Value; return HitPart.Cell; }
            foreach (var kv in lay.Images)
                if (kv.Value.Contains(p)) { part = kv.Value; return HitPart.Image; }
            if (lay.Text.Contains(p)) { part = lay.Text; return HitPart.Text; }
            part = bounds;
            return HitPart.Text;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (!Focused) Focus();
            EndLabelEdit(true);
            if (e.Button == MouseButtons.Left)
            {
                var hit = HitTest(e.Location, out var node, out var column, out _);
                switch (hit)
                {
                    case HitPart.Indicator:
                        node.Expanded = !node.Expanded;
                        break;
                    case HitPart.Check:
                        ToggleCheck(node);
                        break;
                    case HitPart.Cell:
                        SelectByClick(node);
                        ClickCell(node.Cells[column.Key], column);
                        break;
                    case HitPart.Image:
                    case HitPart.Text:
                        bool wasOnlySelected = SelectedNodes.Count == 1 && SelectedNodes[0] == node;
                        SelectByClick(node);
                        if (wasOnlySelected && hit == HitPart.Text && LabelEditAllowed(node)) BeginLabelEdit(node);
                        break;
                }
            }
            base.OnMouseDown(e);
        }

        private void SelectByClick(UltraTreeNode node)
        {
            var mode = EffectiveSelectType();
            if (mode == SelectType.None) { ActiveNode = node; return; }
            bool extend = (ModifierKeys & Keys.Control) != 0 && (mode == SelectType.Extended || mode == SelectType.ExtendedAutoDrag);
            if (extend) SetNodeSelected(node, !SelectedNodes.Contains(node), false);
            else SetNodeSelected(node, true, true);
        }

        private void ToggleCheck(UltraTreeNode node)
        {
            var style = EffectiveNodeStyle(node);
            if (style == NodeStyle.CheckBoxTriState)
                node.CheckedState = node.CheckedState == CheckState.Unchecked ? CheckState.Checked
                    : node.CheckedState == CheckState.Checked ? CheckState.Indeterminate : CheckState.Unchecked;
            else
                node.CheckedState = node.CheckedState == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked;
        }

        private AllowCellEdit EffectiveCellEdit(UltraTreeNodeColumn column)
        {
            var a = column.AllowCellEdit;
            if (a == AllowCellEdit.Default && column.ColumnSet != null) a = column.ColumnSet.AllowCellEdit;
            if (a == AllowCellEdit.Default) a = ColumnSettings.AllowCellEdit;
            return a == AllowCellEdit.Default ? AllowCellEdit.Full : a;
        }

        /// <summary>A click on a cell activates it and, where editing is allowed, enters edit
        /// mode; a check-box cell then flips its value.</summary>
        private void ClickCell(UltraTreeNodeCell cell, UltraTreeNodeColumn column)
        {
            if (ActiveCell != cell)
            {
                var act = new BeforeCellActivateEventArgs(cell);
                BeforeCellActivate?.Invoke(this, act);
                if (act.Cancel) return;
                ActiveCell = cell;
                Invalidate();
            }
            var action = m_override.CellClickAction;
            if (action != CellClickAction.EditCell) return;
            if (EffectiveCellEdit(column) != AllowCellEdit.Full) return;
            var edit = new BeforeCellEnterEditModeEventArgs(cell);
            BeforeCellEnterEditMode?.Invoke(this, edit);
            if (edit.Cancel) return;
            // Only check-box cells change here; any other cell gets no editor after
            // BeforeCellEnterEditMode, while the real tree opens one for editing.
            if (column.IsCheck)
            {
                bool on = cell.Value is bool bv ? bv : cell.Value != null && cell.Text.Equals("true", StringComparison.OrdinalIgnoreCase);
                cell.Value = !on;
                CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(cell, cell.Value));
            }
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!m_scroll.Visible) return;
            int v = m_scroll.Value - Math.Sign(e.Delta) * 3;
            m_scroll.Value = Math.Max(0, Math.Min(m_scroll.Maximum - m_scroll.LargeChange + 1, v));
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            var node = ActiveNode;
            // Only the arrows, Space and F2 do anything here; the real tree also moves with Home,
            // End, Page Up and Page Down.
            switch (e.KeyCode)
            {
                case Keys.Down:
                case Keys.Up:
                    {
                        var next = node == null ? (Rows.Count > 0 ? Rows[0].Node : null) : VisibleNeighbour(node, e.KeyCode == Keys.Down ? 1 : -1);
                        if (next != null) { SetNodeSelected(next, true, true); EnsureVisible(next); }
                        e.Handled = true;
                        break;
                    }
                case Keys.Right:
                    if (node != null && HasIndicator(node)) node.Expanded = true;
                    e.Handled = true;
                    break;
                case Keys.Left:
                    if (node != null)
                    {
                        if (node.Expanded) node.Expanded = false;
                        else if (node.Parent != null) { SetNodeSelected(node.Parent, true, true); EnsureVisible(node.Parent); }
                    }
                    e.Handled = true;
                    break;
                case Keys.Space:
                    if (node != null)
                    {
                        var style = EffectiveNodeStyle(node);
                        if (style == NodeStyle.CheckBox || style == NodeStyle.CheckBoxTriState) ToggleCheck(node);
                    }
                    break;
                case Keys.F2:
                    if (node != null && LabelEditAllowed(node)) BeginLabelEdit(node);
                    break;
            }
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }

        // ---------------------------------------------------------------- label editing

        private bool LabelEditAllowed(UltraTreeNode node)
        {
            var le = node.OverrideOrNull?.LabelEdit ?? DefaultableBoolean.Default;
            if (le == DefaultableBoolean.Default) le = m_override.LabelEdit;
            return le == DefaultableBoolean.True;
        }

        /// <summary>Shows a text box over the node's text; Enter or leaving keeps the text, Escape drops it.</summary>
        internal void BeginLabelEdit(UltraTreeNode node)
        {
            EndLabelEdit(true);
            var before = new CancelableNodeEventArgs(node);
            BeforeLabelEdit?.Invoke(this, before);
            if (before.Cancel) return;
            EnsureVisible(node);
            int i = Rows.FindIndex(r => r.Node == node);
            if (i < 0) return;
            var lay = LayoutRow(Rows[i], RowBounds(i));
            m_editNode = node;
            m_editBox = new TextBox { Text = node.Text, BorderStyle = BorderStyle.FixedSingle, Font = Font };
            m_editBox.Bounds = new Rectangle(lay.Text.X, lay.Text.Y, Math.Max(lay.Text.Width + 40, 120), lay.Text.Height);
            m_editBox.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) { e.Handled = true; e.SuppressKeyPress = true; EndLabelEdit(true); Focus(); }
                else if (e.KeyCode == Keys.Escape) { e.Handled = true; e.SuppressKeyPress = true; EndLabelEdit(false); Focus(); }
            };
            m_editBox.LostFocus += (s, e) => EndLabelEdit(true);
            Controls.Add(m_editBox);
            m_editBox.Focus();
            m_editBox.SelectAll();
        }

        private void EndLabelEdit(bool keep)
        {
            if (m_editBox == null) return;
            var box = m_editBox;
            var node = m_editNode;
            m_editBox = null;
            m_editNode = null;
            Controls.Remove(box);
            if (keep && node.Text != box.Text)
            {
                node.Text = box.Text;
                AfterLabelEdit?.Invoke(this, new NodeEventArgs(node));
            }
            box.Dispose();
            Invalidate();
        }

        // ---------------------------------------------------------------- UI elements

        private sealed class TreeUIElement : UIElement
        {
            private readonly UltraTree m_tree;

            public TreeUIElement(UltraTree tree) : base(tree.ClientRectangle) { m_tree = tree; }

            public override UIElement ElementFromPoint(Point point)
            {
                if (!Rect.Contains(point)) return null;
                var hit = m_tree.HitTest(point, out var node, out _, out var part);
                if (hit == HitPart.Indicator) return new ExpansionIndicatorUIElement(part);
                if (hit != HitPart.None) return new NodeUIElement(part);
                return this;
            }
        }
    }
}
