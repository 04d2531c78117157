using System.Runtime.InteropServices;

namespace interop.belvonor
{
    /// <summary>
    /// Managed events of the _ICut2DXEvents source interface; each handler is advised as a
    /// _ICut2DXEvents_SinkHelper.
    /// </summary>
    [ComVisible(false)]
    public interface _ICut2DXEvents_Event
    {
        event _ICut2DXEvents_OnProgressEventHandler OnProgress;

        event _ICut2DXEvents_OnFinishEventHandler OnFinish;
    }
}
