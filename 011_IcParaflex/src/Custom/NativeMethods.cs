/*
 * Declares two user32 calls and two WinForms interop helpers. ConvertImage derives from AxHost to
 * reach its protected static GetIPictureDispFromPicture, which turns an Image into the
 * stdole.IPictureDisp OLE picture interface. WindowHandle wraps a raw window handle as an
 * IWin32Window for APIs that take an owner window.
 */
namespace IcParaflex.Custom
{
    #region

    using System;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    #endregion

    public static class NativeMethods
    {
        #region P-Invoke Declarations

        [DllImport("user32.dll", EntryPoint = "GetDesktopWindow")]
        public static extern IntPtr GetDesktopWindow();

        /// <summary>
        /// CharSet.Unicode makes this bind to MessageBoxW, and the return value is the ID of the
        /// button that was pressed.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "MessageBox", SetLastError = true, CharSet = CharSet.Unicode)]
        public static extern int MessageBox(IntPtr hwnd, string text, string title, uint type);

        #endregion

        public class ConvertImage : AxHost
        {
            /// <summary>
            /// 
            /// </summary>
            public ConvertImage()
                : base(string.Empty)
            {
            }

            /// <summary>
            /// 
            /// </summary>
            /// <param name="image"></param>
            /// <returns></returns>
            public static stdole.IPictureDisp ImageToPictureDisp(Image image)
            {
                return (stdole.IPictureDisp)AxHost.GetIPictureDispFromPicture(image);
            }
        }

        public class WindowHandle : IWin32Window
        {
            private readonly IntPtr m_WindowHandle;

            public WindowHandle(IntPtr handle)
            {
                m_WindowHandle = handle;
            }

            #region IWin32Window Members

            public IntPtr Handle
            {
                get { return m_WindowHandle; }
            }

            #endregion IWin32Window Members
        }
    }
}
