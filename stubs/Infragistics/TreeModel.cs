// Stand-in for Infragistics.Win.UltraWinTree's model: nodes, node collections, overrides,
// column sets, columns, cells, enums and event arguments. UltraTree.cs draws them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.Layout;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Holds the tree's data: nodes that own child nodes, cells and images, settings that a node
    /// can override over the tree's, and column sets with their columns. Each change to a node asks
    /// its tree to lay out or redraw again. Adding a node to a collection first takes it out of any
    /// former collection, then hands it and all its descendants that collection's tree.
    /// </summary>
    public enum NodeStyle { Default = 0, Standard, CheckBox, CheckBoxTriState, OptionButton, Synchronized }
    public enum SelectType { Default = 0, None, Single, SingleAutoDrag, Extended, ExtendedAutoDrag }
    public enum SortType { Default = 0, None, Ascending, Descending }
    public enum CellClickAction { Default = 0, ActivateCell, EditCell, SelectNodeOnly }
    public enum AllowCellEdit { Default = 0, Disabled, ReadOnly, Full }
    public enum ColumnAutoSizeMode { Default = 0, None, VisibleNodes, AllNodes, AllNodesWithDescendants }
    public enum ButtonDisplayStyle { Default = 0, Always, OnMouseEnter, OnCellActivate, OnNodeActivate }
    public enum NodeConnectorStyle { Default = 0, None, Dotted, Dashed, Solid, Inset }
    public enum ShowExpansionIndicator { Default = 0, Always, Never, CheckOnDisplay, CheckOnExpand }

    /// <summary>Settings of the tree or of one node; a node's own settings win over the tree's.</summary>
    public class Override
    {
        private UltraTreeColumnSet m_columnSet;

        internal UltraTree Tree { get; set; }

        public DefaultableBoolean LabelEdit { get; set; }
        public NodeStyle NodeStyle { get; set; }
        public SelectType SelectionType { get; set; }
        public SortType Sort { get; set; }
        public int ItemHeight { get; set; } = -1;
        public CellClickAction CellClickAction { get; set; }
        public int ColumnSetIndex { get; set; } = -1;
        public DefaultableBoolean ShowColumns { get; set; }
        public ShowExpansionIndicator ShowExpansionIndicator { get; set; }
        public Appearance NodeAppearance { get; set; } = new Appearance();
        public Appearance ExpandedNodeAppearance { get; set; } = new Appearance();

        /// <summary>The column set the nodes show: the one set here, else the tree's set at ColumnSetIndex.</summary>
        public UltraTreeColumnSet ColumnSet
        {
            get
            {
                if (m_columnSet != null) return m_columnSet;
                if (Tree != null && ColumnSetIndex >= 0 && ColumnSetIndex < Tree.ColumnSettings.ColumnSets.Count)
                    return Tree.ColumnSettings.ColumnSets[ColumnSetIndex];
                return null;
            }
            set { m_columnSet = value; }
        }
    }

    public class ColumnLayoutInfo
    {
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public int SpanX { get; set; } = 1;
        public int SpanY { get; set; } = 1;
        public Size PreferredCellSize { get; set; }
        public Size PreferredLabelSize { get; set; }
    }

    public class UltraTreeNodeColumn
    {
        public string Key { get; set; }
        public AllowCellEdit AllowCellEdit { get; set; }
        public GridBagLayoutAllowMoving AllowMoving { get; set; }
        public DefaultableBoolean AllowSorting { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public SortType SortType { get; set; }
        public Type DataType { get; set; } = typeof(string);
        public object EditorComponent { get; set; }
        public ColumnLayoutInfo LayoutInfo { get; } = new ColumnLayoutInfo();
        /// <summary>The header caption (set from the form's resources).</summary>
        public string Text { get; set; }
        public UltraTreeColumnSet ColumnSet { get; internal set; }

        /// <summary>Whether the cells show as check boxes.</summary>
        internal bool IsCheck => DataType == typeof(bool) || EditorComponent is CheckBox;
    }

    public class UltraTreeNodeColumnsCollection : IEnumerable<UltraTreeNodeColumn>
    {
        private readonly List<UltraTreeNodeColumn> m_items = new List<UltraTreeNodeColumn>();
        private readonly UltraTreeColumnSet m_owner;

        internal UltraTreeNodeColumnsCollection(UltraTreeColumnSet owner) { m_owner = owner; }

        public int Count => m_items.Count;
        public UltraTreeNodeColumn this[int index] => m_items[index];
        public UltraTreeNodeColumn this[string key] => m_items.Find(c => c.Key == key);

        public UltraTreeNodeColumn Add(UltraTreeNodeColumn column)
        {
            column.ColumnSet = m_owner;
            m_items.Add(column);
            return column;
        }


        public IEnumerator<UltraTreeNodeColumn> GetEnumerator() => m_items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => m_items.GetEnumerator();
    }

    public class UltraTreeColumnSet
    {
        public UltraTreeColumnSet() { Columns = new UltraTreeNodeColumnsCollection(this); }

        public string Key { get; set; }
        public AllowCellEdit AllowCellEdit { get; set; }
        public GridBagLayoutAllowMoving AllowColMoving { get; set; }
        public UltraTreeNodeColumnsCollection Columns { get; }
    }

    public class UltraTreeColumnSetsCollection : IEnumerable<UltraTreeColumnSet>
    {
        private readonly List<UltraTreeColumnSet> m_items = new List<UltraTreeColumnSet>();

        public int Count => m_items.Count;
        public UltraTreeColumnSet this[int index] => m_items[index];
        public UltraTreeColumnSet Add(UltraTreeColumnSet set) { m_items.Add(set); return set; }

        public IEnumerator<UltraTreeColumnSet> GetEnumerator() => m_items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => m_items.GetEnumerator();
    }

    public class UltraTreeColumnSettings
    {
        public Appearance ActiveCellAppearance { get; set; } = new Appearance();
        public AllowCellEdit AllowCellEdit { get; set; }
        public UltraTreeColumnSetsCollection ColumnSets { get; } = new UltraTreeColumnSetsCollection();
    }

    /// <summary>The value of one column in one node.</summary>
    public class UltraTreeNodeCell : SubObjectBase
    {
        private object m_value;

        internal UltraTreeNodeCell(UltraTreeNode node, string key) { Node = node; Key = key; }

        public UltraTreeNode Node { get; }
        public string Key { get; }
        public Appearance Appearance { get; set; } = new Appearance();

        public UltraTreeNodeColumn Column => Node.ColumnSetResolved?.Columns[Key];

        public object Value
        {
            get => m_value;
            set { m_value = value; Node.Control?.Invalidate(); }
        }

        public string Text => m_value == null ? "" : Convert.ToString(m_value);

        /// <summary>Where the cell is on screen, relative to the tree (empty when not shown).</summary>
        public UIElement UIElement => new UIElement(Node.Control?.CellRectangle(this) ?? Rectangle.Empty);
    }

    public class UltraTreeNodeCellsCollection
    {
        private readonly Dictionary<string, UltraTreeNodeCell> m_items = new Dictionary<string, UltraTreeNodeCell>();
        private readonly UltraTreeNode m_node;

        internal UltraTreeNodeCellsCollection(UltraTreeNode node) { m_node = node; }

        public UltraTreeNodeCell this[string key]
        {
            get
            {
                if (!m_items.TryGetValue(key, out var cell))
                {
                    cell = new UltraTreeNodeCell(m_node, key);
                    m_items[key] = cell;
                }
                return cell;
            }
        }
    }

    public class ImagesCollection : IEnumerable
    {
        private readonly List<object> m_items = new List<object>();
        private readonly UltraTreeNode m_node;

        internal ImagesCollection(UltraTreeNode node) { m_node = node; }

        public int Add(object image) { m_items.Add(image); m_node.Control?.Invalidate(); return m_items.Count - 1; }
        public IEnumerator GetEnumerator() => m_items.GetEnumerator();
    }

    public class UltraTreeNode : SubObjectBase
    {
        private string m_text = "";
        private CheckState m_checked = CheckState.Unchecked;
        private bool m_expanded;
        private Override m_override;
        private UltraTree m_tree;

        public UltraTreeNode() { Nodes = new TreeNodesCollection(this); LeftImages = new ImagesCollection(this); Cells = new UltraTreeNodeCellsCollection(this); }
        public UltraTreeNode(string key) : this() { Key = key; }
        public UltraTreeNode(string key, string text) : this() { Key = key; m_text = text ?? ""; }

        public string Key { get; set; }
        public object DataKey { get; set; }
        public string ForceApplyResources { get; set; }
        public TreeNodesCollection Nodes { get; }
        public UltraTreeNode Parent { get; internal set; }
        internal TreeNodesCollection ParentNodesCollection { get; set; }
        public ImagesCollection LeftImages { get; }
        public UltraTreeNodeCellsCollection Cells { get; }

        public UltraTree Control
        {
            get => m_tree;
            internal set
            {
                m_tree = value;
                if (m_override != null) m_override.Tree = value;
                foreach (var child in Nodes) child.Control = value;
            }
        }

        public Override Override
        {
            get
            {
                if (m_override == null) m_override = new Override { Tree = m_tree };
                return m_override;
            }
            set { m_override = value; if (value != null) value.Tree = m_tree; m_tree?.Invalidate(); }
        }

        internal Override OverrideOrNull => m_override;

        public string Text { get => m_text; set { m_text = value ?? ""; m_tree?.Invalidate(); } }

        public CheckState CheckedState
        {
            get => m_checked;
            set
            {
                // No BeforeCheck is raised here, so a check change cannot be cancelled, unlike the
                // real tree, which raises BeforeCheck before the change.
                if (m_checked == value) return;
                m_checked = value;
                m_tree?.RaiseAfterCheck(new NodeEventArgs(this));
                m_tree?.Invalidate();
            }
        }

        public bool Expanded
        {
            get => m_expanded;
            set
            {
                if (m_expanded == value) return;
                // Only expanding raises an event here, and nothing follows the change; the real
                // tree also raises BeforeCollapse, AfterExpand and AfterCollapse.
                if (m_tree != null && value)
                {
                    var e = new CancelableNodeEventArgs(this);
                    m_tree.RaiseBeforeExpand(e);
                    if (e.Cancel) return;
                }
                m_expanded = value;
                m_tree?.LayoutChanged();
            }
        }

        public bool Selected
        {
            get => m_tree != null && m_tree.SelectedNodes.Contains(this);
            set { m_tree?.SetNodeSelected(this, value, true); }
        }

        public bool HasNodes => Nodes.Count > 0;

        /// <summary>The next node shown below this one, in screen order.</summary>
        public UltraTreeNode NextVisibleNode => m_tree?.VisibleNeighbour(this, +1);

        public void BringIntoView()
        {
            for (var p = Parent; p != null; p = p.Parent) p.Expanded = true;
            m_tree?.EnsureVisible(this);
        }

        public void Remove() => ParentNodesCollection?.Remove(this);

        internal UltraTreeColumnSet ColumnSetResolved => m_override?.ColumnSet ?? m_tree?.Override.ColumnSet;

        public override string ToString() => m_text;
    }

    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> m_items = new List<UltraTreeNode>();

        internal TreeNodesCollection(UltraTreeNode parent) { ParentNode = parent; }
        internal TreeNodesCollection(UltraTree tree) { m_tree = tree; }

        private readonly UltraTree m_tree;

        private UltraTreeNode ParentNode { get; }
        private UltraTree Control => m_tree ?? ParentNode?.Control;

        public int Count => m_items.Count;
        public UltraTreeNode this[int index] => m_items[index];

        public UltraTreeNode Add(string key) => Add(new UltraTreeNode(key));
        public UltraTreeNode Add(string key, string text) => Add(new UltraTreeNode(key, text));

        public UltraTreeNode Add(UltraTreeNode node)
        {
            Insert(m_items.Count, node);
            return node;
        }

        public void AddRange(UltraTreeNode[] nodes) { foreach (var n in nodes) Add(n); }

        private UltraTreeNode Insert(int index, UltraTreeNode node)
        {
            // A key is unique in the whole tree: a second node with a key already there is refused.
            if (!string.IsNullOrEmpty(node.Key))
            {
                var same = Control != null ? Control.GetNodeByKey(node.Key) : m_items.Find(n => n.Key == node.Key);
                if (same != null && same != node) throw new ArgumentException("Key already exists: " + node.Key, nameof(node));
            }
            node.ParentNodesCollection?.Remove(node);
            node.Parent = ParentNode;
            node.ParentNodesCollection = this;
            node.Control = Control;
            m_items.Insert(index, node);
            Control?.LayoutChanged();
            return node;
        }

        public void Remove(UltraTreeNode node)
        {
            if (!m_items.Remove(node)) return;
            var tree = Control;
            tree?.NodeRemoved(node);
            node.Parent = null;
            node.ParentNodesCollection = null;
            node.Control = null;
            tree?.LayoutChanged();
        }

        public void Clear()
        {
            var tree = Control;
            foreach (var n in m_items.ToArray())
            {
                tree?.NodeRemoved(n);
                n.Parent = null;
                n.ParentNodesCollection = null;
                n.Control = null;
            }
            m_items.Clear();
            tree?.LayoutChanged();
        }

        public bool Exists(string key) => m_items.Exists(n => n.Key == key);
        public int IndexOf(string key) => m_items.FindIndex(n => n.Key == key);

        public IEnumerator<UltraTreeNode> GetEnumerator() => m_items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => m_items.GetEnumerator();
    }

    public class NodeEnumerator : IEnumerator
    {
        private readonly IList<UltraTreeNode> m_items;
        private int m_index = -1;

        internal NodeEnumerator(IList<UltraTreeNode> items) { m_items = items; }

        public UltraTreeNode Current => m_items[m_index];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++m_index < m_items.Count;
        public void Reset() => m_index = -1;
    }

    /// <summary>A list of nodes, in the order they were selected.</summary>
    public class SelectedNodesCollection : IEnumerable
    {
        private readonly List<UltraTreeNode> m_items = new List<UltraTreeNode>();
        private readonly UltraTree m_tree;

        internal SelectedNodesCollection() { }
        internal SelectedNodesCollection(UltraTree tree) { m_tree = tree; }

        public int Count => m_items.Count;
        public UltraTreeNode this[int index] => m_items[index];
        internal bool Contains(UltraTreeNode node) => m_items.Contains(node);

        public void Clear()
        {
            if (m_tree != null) m_tree.ClearSelection();
            else m_items.Clear();
        }

        internal List<UltraTreeNode> Items => m_items;

        public NodeEnumerator GetEnumerator() => new NodeEnumerator(m_items.ToArray());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }

    public class CancelableNodeEventArgs : CancelEventArgs
    {
        public CancelableNodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }

    public class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }

    public class BeforeSelectEventArgs : CancelEventArgs
    {
        public BeforeSelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }

    public class BeforeCellActivateEventArgs : CancelEventArgs
    {
        public BeforeCellActivateEventArgs(UltraTreeNodeCell cell) { Cell = cell; }
        public UltraTreeNodeCell Cell { get; }
        public UltraTreeNodeColumn Column => Cell.Column;
    }

    public class BeforeCellEnterEditModeEventArgs : CancelEventArgs
    {
        public BeforeCellEnterEditModeEventArgs(UltraTreeNodeCell cell) { Cell = cell; }
        public UltraTreeNodeCell Cell { get; }
        public UltraTreeNodeColumn Column => Cell.Column;
    }

    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(UltraTreeNodeCell cell, object currentValue) { Cell = cell; CurrentValue = currentValue; }
        public UltraTreeNodeCell Cell { get; }
        public object CurrentValue { get; }
    }

    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void BeforeNodeSelectEventHandler(object sender, BeforeSelectEventArgs e);
    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);
    public delegate void BeforeNodeChangedEventHandler(object sender, CancelableNodeEventArgs e);
    public delegate void BeforeCellActivateEventHandler(object sender, BeforeCellActivateEventArgs e);
    public delegate void BeforeCellEnterEditModeEventHandler(object sender, BeforeCellEnterEditModeEventArgs e);
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);

    /// <summary>The part of the tree that shows a node's expansion sign (plus or minus).</summary>
    public class ExpansionIndicatorUIElement : UIElement
    {
        public ExpansionIndicatorUIElement(Rectangle rect) : base(rect) { }
    }

    /// <summary>The part of the tree that shows one node.</summary>
    public class NodeUIElement : UIElement
    {
        public NodeUIElement(Rectangle rect) : base(rect) { }
    }

    /// <summary>A list in which the user picks the columns a tree shows (only imported by the parts).</summary>
    public class UltraTreeColumnChooser : Control
    {
    }
}
