// Stand-in for the common types of Infragistics.Win (appearances, defaultable booleans,
// alignment and alpha enums, DPI setting, UI elements) used by the Windows Forms stand-ins.
using System.Drawing;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default = 0, True = 1, False = 2 }

    public enum Alpha { Default = 0, Opaque = 1, Transparent = 2, UseAlphaLevel = 3 }

    public enum HAlign { Default = 0, Left = 1, Center = 2, Right = 3 }

    public enum VAlign { Default = 0, Top = 1, Middle = 2, Bottom = 3 }

    /// <summary>Look of an editor's button; the designers set it by number.</summary>
    public enum UIElementButtonStyle
    {
        Default = 0, Borderless, Button, Button3D, Button3DOld, ButtonSoft, ButtonSoftExtended,
        Flat, FlatBorderless, Office2003ToolbarButton, Office2007ScrollbarButton, PopupBorderless,
        PopupSoft, PopupSoftBorderless, VisualStudio2005Button, WindowsVistaButton, WindowsXPCommandButton
    }

    /// <summary>How a check editor shows: a check box or a push button that stays down.</summary>
    public enum EditCheckStyle { Default = 0, Button = 1, Check = 2 }

    public enum InfragisticsDpiAwareness { Unaware = 0, DpiAware = 1, PerMonitor = 2, PerMonitorV2 = 3 }

    public static class DpiUtilities
    {
        public static InfragisticsDpiAwareness MaxInfragisticsDpiAwareness { get; set; } = InfragisticsDpiAwareness.Unaware;
    }

    public class FontData
    {
        public DefaultableBoolean Bold { get; set; }
    }

    /// <summary>Colours, image and font of an element. Image is an Image or an index into the
    /// owning control's image list.</summary>
    public class Appearance
    {
        public Color BackColor { get; set; } = Color.Empty;
        public Color BackColorDisabled { get; set; } = Color.Empty;
        public object Image { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public Alpha ThemedElementAlpha { get; set; }
        public Alpha BorderAlpha { get; set; }
        public FontData FontData { get; } = new FontData();

        /// <summary>The image itself: an Image, or the entry of the list at the index held.</summary>
        public Image ResolveImage(System.Windows.Forms.ImageList list)
        {
            if (Image is Image img) return img;
            if (Image is int i && list != null && i >= 0 && i < list.Images.Count) return list.Images[i];
            if (Image is string s && list != null && list.Images.ContainsKey(s)) return list.Images[s];
            return null;
        }
    }

    /// <summary>An area of a control on screen.</summary>
    public class UIElement
    {
        public UIElement(Rectangle rect) { Rect = rect; }

        public Rectangle Rect { get; }

        /// <summary>The innermost element under the point.</summary>
        public virtual UIElement ElementFromPoint(Point point) => Rect.Contains(point) ? this : null;
    }
}

namespace Infragistics.Win.Layout
{
    public enum GridBagLayoutAllowMoving { Default = 0, None = 1, AllowAll = 2, AllowOriginChange = 3, AllowSpanChange = 4 }
}

namespace Infragistics.Win.UltraWinScrollBar
{
    public enum ScrollBarViewStyle { Default = 0, Standard, Office2007, Office2010, Office2013 }

    public class ScrollBarLook
    {
        public ScrollBarViewStyle ViewStyle { get; set; }
    }
}

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabOrientation { Default = 0, TopLeft, TopRight, BottomLeft, BottomRight, LeftTop, LeftBottom, RightTop, RightBottom }
}
