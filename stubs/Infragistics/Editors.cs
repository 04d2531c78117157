// Stand-in for Infragistics.Win.UltraWinEditors: check editor (check box or toggle button),
// text editor with editor buttons (a drop-down button showing a control), combo editor;
// built on Windows Forms controls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>A check box that shows as a push button when Style is Button.</summary>
    public class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        private EditCheckStyle m_style;

        public new Appearance Appearance { get; set; } = new Appearance();
        public Appearance CheckedAppearance { get; set; } = new Appearance();
        /// <summary>
        /// ButtonStyle is only stored and nothing here reads it. The vendor's editor draws its
        /// button in the chosen style.
        /// </summary>
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Color BackColorInternal { get => BackColor; set => BackColor = value; }

        public EditCheckStyle Style
        {
            get => m_style;
            set
            {
                m_style = value;
                base.Appearance = value == EditCheckStyle.Button ? System.Windows.Forms.Appearance.Button : System.Windows.Forms.Appearance.Normal;
                if (value == EditCheckStyle.Button) TextAlign = ContentAlignment.MiddleCenter;
            }
        }

        protected override void OnCheckedChanged(EventArgs e)
        {
            // Only the images of Appearance and CheckedAppearance are shown. The vendor's editor
            // also applies their colors, font and other settings.
            var look = Checked && CheckedAppearance != null ? CheckedAppearance : Appearance;
            var img = look?.ResolveImage(null) ?? Appearance?.ResolveImage(null);
            if (img != null) Image = img;
            base.OnCheckedChanged(e);
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            var img = (Checked ? CheckedAppearance : Appearance)?.ResolveImage(null) ?? Appearance?.ResolveImage(null);
            if (img != null && Image == null)
            {
                Image = img;
                ImageAlign = ContentAlignment.MiddleCenter;
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A button at the side of an editor.</summary>
    public abstract class EditorButtonBase
    {
        public UltraTextEditor Editor { get; internal set; }
        internal abstract void Click();
    }

    /// <summary>An editor button that drops a control down under the editor.</summary>
    public class DropDownEditorButton : EditorButtonBase
    {
        private ToolStripDropDown m_dropDown;
        private Control m_oldParent;
        private Point m_oldLocation;

        public Control Control { get; set; }
        public bool IsDroppedDown => m_dropDown != null && m_dropDown.Visible;

        internal override void Click()
        {
            if (IsDroppedDown) { CloseUp(); return; }
            DropDown();
        }

        private void DropDown()
        {
            if (Editor == null || Control == null) return;
            var e = new BeforeEditorButtonDropDownEventArgs(this);
            Editor.RaiseBeforeEditorButtonDropDown(e);
            if (e.Cancel) return;
            m_oldParent = Control.Parent;
            m_oldLocation = Control.Location;
            m_oldParent?.Controls.Remove(Control);
            Control.Visible = true;
            var host = new ToolStripControlHost(Control) { AutoSize = false, Margin = Padding.Empty, Padding = Padding.Empty, Size = Control.Size };
            m_dropDown = new ToolStripDropDown { Padding = Padding.Empty, AutoSize = true };
            m_dropDown.Items.Add(host);
            m_dropDown.Closed += (s, a) => Restore();
            m_dropDown.Show(Editor, new Point(0, Editor.Height));
        }

        public void CloseUp()
        {
            if (m_dropDown == null) return;
            var dd = m_dropDown;
            dd.Close();
            Restore();
        }

        private void Restore()
        {
            if (m_dropDown == null) return;
            var dd = m_dropDown;
            m_dropDown = null;
            if (dd.Items.Count > 0 && dd.Items[0] is ToolStripControlHost host)
            {
                dd.Items.Remove(host);
            }
            if (Control.Parent != null) Control.Parent.Controls.Remove(Control);
            Control.Visible = false;
            if (m_oldParent != null)
            {
                m_oldParent.Controls.Add(Control);
                Control.Location = m_oldLocation;
            }
        }
    }

    public class EditorButtonsCollection : IEnumerable<EditorButtonBase>
    {
        private readonly List<EditorButtonBase> m_items = new List<EditorButtonBase>();
        private readonly UltraTextEditor m_owner;

        internal EditorButtonsCollection(UltraTextEditor owner) { m_owner = owner; }

        public int Count => m_items.Count;
        public EditorButtonBase this[int index] => m_items[index];

        public int Add(EditorButtonBase button)
        {
            button.Editor = m_owner;
            m_items.Add(button);
            m_owner.RebuildButtons();
            return m_items.Count - 1;
        }

        public IEnumerator<EditorButtonBase> GetEnumerator() => m_items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => m_items.GetEnumerator();
    }

    public class BeforeEditorButtonDropDownEventArgs : CancelEventArgs
    {
        public BeforeEditorButtonDropDownEventArgs(DropDownEditorButton button) { Button = button; }
        public DropDownEditorButton Button { get; }
    }

    public delegate void BeforeEditorButtonDropDownEventHandler(object sender, BeforeEditorButtonDropDownEventArgs e);

    /// <summary>A text box with buttons on its right.</summary>
    public class UltraTextEditor : UserControl, ISupportInitialize
    {
        private readonly TextBox m_text;
        private readonly List<Button> m_buttonControls = new List<Button>();

        public UltraTextEditor()
        {
            m_text = new TextBox { Dock = DockStyle.Fill, BorderStyle = BorderStyle.FixedSingle };
            m_text.TextChanged += (s, e) => OnTextChanged(e);
            m_text.KeyPress += (s, e) => OnKeyPress(e);
            m_text.KeyDown += (s, e) => OnKeyDown(e);
            m_text.Validated += (s, e) => OnValidated(e);
            Controls.Add(m_text);
            ButtonsRight = new EditorButtonsCollection(this);
            Size = new Size(100, 21);
        }

        public EditorButtonsCollection ButtonsRight { get; }

        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text { get => m_text.Text; set => m_text.Text = value; }

        public bool ReadOnly { get => m_text.ReadOnly; set => m_text.ReadOnly = value; }
        public bool WordWrap { get => m_text.WordWrap; set => m_text.WordWrap = value; }

        public event BeforeEditorButtonDropDownEventHandler BeforeEditorButtonDropDown;

        internal void RaiseBeforeEditorButtonDropDown(BeforeEditorButtonDropDownEventArgs e) => BeforeEditorButtonDropDown?.Invoke(this, e);

        internal void RebuildButtons()
        {
            foreach (var b in m_buttonControls) { Controls.Remove(b); b.Dispose(); }
            m_buttonControls.Clear();
            foreach (var eb in ButtonsRight)
            {
                var captured = eb;
                var btn = new Button { Dock = DockStyle.Right, Width = 18, FlatStyle = FlatStyle.Flat, TabStop = false };
                btn.FlatAppearance.BorderSize = 0;
                btn.Click += (s, e) => captured.Click();
                if (eb is DropDownEditorButton)
                {
                    btn.Paint += (s, e) =>
                    {
                        var b = (Button)s;
                        int cx = b.Width / 2, cy = b.Height / 2;
                        e.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 3) });
                    };
                }
                m_buttonControls.Add(btn);
                Controls.Add(btn);
            }
            m_text.BringToFront();
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A drop-down list of items.</summary>
    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
