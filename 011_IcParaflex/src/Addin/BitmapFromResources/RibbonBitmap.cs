namespace IcParaflex.Addin.BitmapFromResources
{
    #region

    using System;
    using System.Drawing;
    using IcParaflex.Custom;

    #endregion

    /// <summary>
    /// The pictures of the ribbon controls: blank placeholders of the given size, in the host's
    /// picture format.
    /// </summary>
    internal static class RibbonBitmap
    {
        /// <summary>
        /// Returns null where the platform has no COM pictures (Mono), so the host shows the
        /// control without an image.
        /// </summary>
        internal static stdole.IPictureDisp Picture(int size)
        {
            try
            {
                return NativeMethods.ConvertImage.ImageToPictureDisp(new Bitmap(size, size));
            }
            catch (NotImplementedException)
            {
                return null;
            }
        }
    }
}
