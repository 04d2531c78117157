// Stand-in for Infragistics.Win.Misc (UltraPanel, UltraDropDownButton) and
// Infragistics.Win.UltraWinProgressBar (UltraProgressBar), built on Windows Forms controls.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    /// <summary>A panel whose child controls live in its ClientArea.</summary>
    public class UltraPanel : Panel
    {
        public UltraPanel()
        {
            ClientArea = new Panel { Dock = DockStyle.Fill, BackColor = Color.Transparent };
            Controls.Add(ClientArea);
        }

        public Panel ClientArea { get; }
    }

    /// <summary>A button with an image of a set size.</summary>
    public class UltraDropDownButton : Button, ISupportInitialize
    {
        public Size ImageSize { get; set; } = new Size(16, 16);

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinProgressBar
{
    public enum ProgressBarStyle { Default = 0, Continuous, Segmented, SegmentedPartial }

    /// <summary>A progress bar; Style takes the vendor's style names.</summary>
    public class UltraProgressBar : System.Windows.Forms.ProgressBar
    {
        private ProgressBarStyle m_style;

        public new ProgressBarStyle Style
        {
            get => m_style;
            set
            {
                m_style = value;
                base.Style = value == ProgressBarStyle.Continuous
                    ? System.Windows.Forms.ProgressBarStyle.Continuous
                    : System.Windows.Forms.ProgressBarStyle.Blocks;
            }
        }
    }
}
