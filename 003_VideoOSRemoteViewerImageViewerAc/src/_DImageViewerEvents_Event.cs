namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    using System.Runtime.InteropServices;

    /// <summary>
    /// The .NET event side of _DImageViewerEvents on the coclass. Kept out of COM; the Windows Forms
    /// wrapper receives the events through its own sink instead.
    /// </summary>
    [ComVisible(false)]
    public interface _DImageViewerEvents_Event {
    }
}
