// Stand-in for Infragistics.Win.UltraWinTabControl: a tab control whose tabs are objects
// pointing at page controls; draws its own tab strip and shows the selected tab's page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinTabControl
{
    /// <summary>The page a tab shows.</summary>
    public class UltraTabPageControl : Panel
    {
        public UltraTab Tab { get; internal set; }
    }

    /// <summary>The page holding controls shown on every tab.</summary>
    public class UltraTabSharedControlsPage : UltraTabPageControl
    {
    }

    public class UltraTab
    {
        private string m_text = "";
        private bool m_visible = true;

        public string ForceApplyResources { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance ActiveAppearance { get; set; } = new Appearance();
        public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        public UltraTabControl TabControl { get; internal set; }

        private UltraTabPageControl m_page;
        public UltraTabPageControl TabPage
        {
            get => m_page;
            set { m_page = value; if (value != null) value.Tab = this; TabControl?.LayoutPages(); }
        }

        public string Text { get => m_text; set { m_text = value ?? ""; TabControl?.Invalidate(); } }

        public int Index => TabControl == null ? -1 : TabControl.Tabs.IndexOf(this);

        public bool Visible
        {
            get => m_visible;
            set
            {
                m_visible = value;
                if (TabControl == null) return;
                if (!value && TabControl.SelectedTab == this) TabControl.SelectFirstVisible();
                TabControl.LayoutPages();
            }
        }

        public bool Selected
        {
            get => TabControl != null && TabControl.SelectedTab == this;
            set { if (value && TabControl != null) TabControl.SelectedTab = this; }
        }
    }

    public class UltraTabsCollection : IEnumerable<UltraTab>
    {
        private readonly List<UltraTab> m_items = new List<UltraTab>();
        private readonly UltraTabControl m_owner;

        internal UltraTabsCollection(UltraTabControl owner) { m_owner = owner; }

        public int Count => m_items.Count;
        public UltraTab this[int index] => m_items[index];

        public void AddRange(UltraTab[] tabs)
        {
            foreach (var tab in tabs)
            {
                tab.TabControl = m_owner;
                m_items.Add(tab);
            }
            m_owner.TabAdded();
        }

        public int IndexOf(UltraTab tab) => m_items.IndexOf(tab);

        public IEnumerator<UltraTab> GetEnumerator() => m_items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => m_items.GetEnumerator();
    }

    /// <summary>A tab control: a strip of tabs on one side, the selected tab's page beside it.</summary>
    public class UltraTabControl : Control, ISupportInitialize
    {
        private const int StripThickness = 22;
        private UltraTab m_selected;
        private UltraTabSharedControlsPage m_shared;

        public UltraTabControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Tabs = new UltraTabsCollection(this);
            Size = new Size(200, 100);
        }

        public UltraTabsCollection Tabs { get; }
        public Appearance ClientAreaAppearance { get; set; } = new Appearance();
        /// <summary>
        /// UseFlatMode is only stored and nothing here reads it. The vendor's control draws its
        /// tabs flat when it is True.
        /// </summary>
        public DefaultableBoolean UseFlatMode { get; set; }

        private TabOrientation m_orientation;
        public TabOrientation TabOrientation { get => m_orientation; set { m_orientation = value; LayoutPages(); } }

        public UltraTabSharedControlsPage SharedControlsPage
        {
            get => m_shared;
            set { m_shared = value; LayoutPages(); }
        }

        public UltraTab SelectedTab
        {
            get => m_selected;
            set
            {
                if (m_selected == value) return;
                m_selected = value;
                LayoutPages();
            }
        }

        internal void TabAdded()
        {
            if (m_selected == null) SelectFirstVisible();
            else LayoutPages();
        }

        internal void SelectFirstVisible()
        {
            foreach (var t in Tabs) if (t.Visible) { SelectedTab = t; return; }
            SelectedTab = null;
        }

        private bool Vertical => m_orientation >= TabOrientation.LeftTop;

        private int VerticalStripWidth()
        {
            int w = 40;
            foreach (var t in Tabs)
                if (t.Visible) w = Math.Max(w, TextRenderer.MeasureText(t.Text, Font).Width + 16);
            return w;
        }

        /// <summary>The area the pages take.</summary>
        private Rectangle ClientAreaRectangle
        {
            get
            {
                var r = ClientRectangle;
                switch (m_orientation)
                {
                    case TabOrientation.BottomLeft:
                    case TabOrientation.BottomRight:
                        return new Rectangle(r.X, r.Y, r.Width, Math.Max(0, r.Height - StripThickness));
                    case TabOrientation.LeftTop:
                    case TabOrientation.LeftBottom:
                        { int w = VerticalStripWidth(); return new Rectangle(r.X + w, r.Y, Math.Max(0, r.Width - w), r.Height); }
                    case TabOrientation.RightTop:
                    case TabOrientation.RightBottom:
                        { int w = VerticalStripWidth(); return new Rectangle(r.X, r.Y, Math.Max(0, r.Width - w), r.Height); }
                    default:
                        return new Rectangle(r.X, r.Y + StripThickness, r.Width, Math.Max(0, r.Height - StripThickness));
                }
            }
        }

        /// <summary>Where each visible tab sits in the strip.</summary>
        private List<KeyValuePair<UltraTab, Rectangle>> TabRectangles()
        {
            var list = new List<KeyValuePair<UltraTab, Rectangle>>();
            var r = ClientRectangle;
            if (Vertical)
            {
                int w = VerticalStripWidth();
                int x = (m_orientation == TabOrientation.LeftTop || m_orientation == TabOrientation.LeftBottom) ? r.X : r.Right - w;
                int y = r.Y;
                foreach (var t in Tabs)
                {
                    if (!t.Visible) continue;
                    list.Add(new KeyValuePair<UltraTab, Rectangle>(t, new Rectangle(x, y, w, StripThickness)));
                    y += StripThickness;
                }
            }
            else
            {
                bool bottom = m_orientation == TabOrientation.BottomLeft || m_orientation == TabOrientation.BottomRight;
                int y = bottom ? r.Bottom - StripThickness : r.Y;
                int x = r.X;
                foreach (var t in Tabs)
                {
                    if (!t.Visible) continue;
                    int w = TextRenderer.MeasureText(t.Text ?? "", Font).Width + 20;
                    list.Add(new KeyValuePair<UltraTab, Rectangle>(t, new Rectangle(x, y, w, StripThickness)));
                    x += w;
                }
            }
            return list;
        }

        internal void LayoutPages()
        {
            var area = ClientAreaRectangle;
            foreach (Control c in Controls)
            {
                if (!(c is UltraTabPageControl page)) continue;
                page.Bounds = area;
                // The shared controls page is always hidden here, so controls placed on it show on
                // no tab. The vendor's control shows them on every tab.
                bool show = page is UltraTabSharedControlsPage
                    ? false
                    : m_selected != null && m_selected.TabPage == page && m_selected.Visible;
                page.Visible = show;
                if (show)
                {
                    // Pages take only the back color from the appearances, and the tab strip drawn
                    // in OnPaint takes only back color and image. The vendor's control applies the
                    // other appearance settings as well.
                    var back = m_selected.ClientAreaAppearance?.BackColor ?? Color.Empty;
                    if (back.IsEmpty) back = ClientAreaAppearance?.BackColor ?? Color.Empty;
                    if (!back.IsEmpty) page.BackColor = back;
                    page.BringToFront();
                }
            }
            Invalidate();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            LayoutPages();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            LayoutPages();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            g.Clear(BackColor);
            foreach (var kv in TabRectangles())
            {
                var t = kv.Key;
                var rect = kv.Value;
                bool sel = t == m_selected;
                Color back = sel && !(t.ActiveAppearance?.BackColor ?? Color.Empty).IsEmpty ? t.ActiveAppearance.BackColor
                    : !(t.Appearance?.BackColor ?? Color.Empty).IsEmpty ? t.Appearance.BackColor
                    : sel ? SystemColors.Window : SystemColors.Control;
                using (var b = new SolidBrush(back)) g.FillRectangle(b, rect);
                g.DrawRectangle(sel ? SystemPens.ControlDarkDark : SystemPens.ControlDark, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
                var textColor = Enabled ? ForeColor : SystemColors.GrayText;
                var img = t.Appearance?.ResolveImage(null);
                var textRect = rect;
                if (img != null)
                {
                    int ih = Math.Min(16, rect.Height - 4);
                    g.DrawImage(img, new Rectangle(rect.X + 3, rect.Y + (rect.Height - ih) / 2, ih, ih));
                    textRect = new Rectangle(rect.X + ih + 4, rect.Y, rect.Width - ih - 4, rect.Height);
                }
                TextRenderer.DrawText(g, t.Text, sel ? new Font(Font, FontStyle.Bold) : Font, textRect, textColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (!Enabled) return;
            foreach (var kv in TabRectangles())
                if (kv.Value.Contains(e.Location)) { SelectedTab = kv.Key; return; }
        }

        public void BeginInit() { }
        public void EndInit() { LayoutPages(); }
    }
}
