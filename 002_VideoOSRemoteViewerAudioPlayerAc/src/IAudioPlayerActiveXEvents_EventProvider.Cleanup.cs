namespace VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    using System.Runtime.InteropServices;

    internal sealed partial class IAudioPlayerActiveXEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still advised and releases the connection point, so the next add
        /// runs Init again. Nothing to do while no sink is advised.
        /// </summary>
        private void Cleanup()
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (IAudioPlayerActiveXEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                {
                    this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                }
                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                this.m_ConnectionPoint = null;
                this.m_aEventSinkHelpers = null;
            }
        }
    }
}
