using System.Runtime.InteropServices;

namespace VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    /// <summary>
    /// The .NET event side of IAudioPlayerActiveXEvents. ComEventInterface names the provider that
    /// advises one sink helper per subscriber on the component's connection point.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(IAudioPlayerActiveXEvents), typeof(IAudioPlayerActiveXEvents_EventProvider))]
    public interface IAudioPlayerActiveXEvents_Event
    {
    }
}
