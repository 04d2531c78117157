/*
 * Receives calls through the _ICut2DXEvents interface and relays each one to its matching public
 * delegate field, so a caller wires up handlers by assigning those fields.
 */
using System.Runtime.InteropServices;

namespace interop.belvonor {
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ICut2DXEvents_SinkHelper : _ICut2DXEvents {
        /// <summary>
        /// Each delegate starts null, and a null delegate makes the matching method return without
        /// doing anything.
        /// </summary>
        public _ICut2DXEvents_OnProgressEventHandler m_OnProgressDelegate;
        public _ICut2DXEvents_OnFinishEventHandler m_OnFinishDelegate;
        public _ICut2DXEvents_OnAfterManualArrangeEventHandler m_OnAfterManualArrangeDelegate;
        /// <summary>
        /// The constructor sets this to zero, and no code in this class reads it.
        /// </summary>
        public int m_dwCookie;

        public void OnProgress() {
            if (m_OnProgressDelegate != null)
                m_OnProgressDelegate();
        }

        public void OnFinish() {
            if (m_OnFinishDelegate != null)
                m_OnFinishDelegate();
        }

        public void OnAfterManualArrange() {
            if (m_OnAfterManualArrangeDelegate != null)
                m_OnAfterManualArrangeDelegate();
        }

        internal _ICut2DXEvents_SinkHelper() {
            m_dwCookie = 0;
            m_OnProgressDelegate = null;
            m_OnFinishDelegate = null;
            m_OnAfterManualArrangeDelegate = null;
        }
    }
}
