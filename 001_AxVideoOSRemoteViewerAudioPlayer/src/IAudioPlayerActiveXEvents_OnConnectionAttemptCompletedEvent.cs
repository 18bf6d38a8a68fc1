namespace AxVideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    /// <summary>
    /// Carries the component's OnConnectionAttemptCompleted argument to the host control's handlers.
    /// </summary>
    public class IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent
    {
        public bool bConnectionSuccessful;

        public IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent(bool bConnectionSuccessful)
        {
            this.bConnectionSuccessful = bConnectionSuccessful;
        }
    }

    public delegate void IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler(object sender, IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent e);
}
