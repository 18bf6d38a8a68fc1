using System.Runtime.InteropServices;

namespace VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    /// <summary>
    /// The coclass interface of the component: its default interface IAudioPlayerActiveXImpl
    /// together with the event interface. It carries the default interface's GUID, and CoClass
    /// names AudioPlayerActiveXImplClass, so that creating this interface creates the component.
    /// </summary>
    [ComImport, Guid("C1037173-964F-49C9-9F35-CC8A4EA4576F"), CoClass(typeof(AudioPlayerActiveXImplClass))]
    public interface AudioPlayerActiveXImpl : IAudioPlayerActiveXImpl, IAudioPlayerActiveXEvents_Event
    {
    }
}
