namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the control: its default interface _DImageViewer together with the
    /// event interface. It carries the default interface's GUID, and CoClass names ImageViewerClass,
    /// so that creating this interface creates the control.
    /// </summary>
    [ComImport]
    [Guid("5F1BB3D1-FFBE-48B9-8838-686D5D8C2FA3")]
    [CoClass(typeof(ImageViewerClass))]
    public interface ImageViewer : _DImageViewer, _DImageViewerEvents_Event {
    }
}
