/*
 * Receives the audio player's connection event callbacks and forwards each to the owning wrapper's
 * raise method, wrapping arguments in an event-argument object and passing the wrapper as sender.
 */
namespace AxVideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    using System;
    
    
    public class AxAudioPlayerActiveXImplEventMulticaster : VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient.IAudioPlayerActiveXEvents {
        
        /// <summary>
        /// Wrapper that raises the managed events; it is set once in the constructor, and a null
        /// here would make every callback throw.
        /// </summary>
        private AxAudioPlayerActiveXImpl parent;
        
        public AxAudioPlayerActiveXImplEventMulticaster(AxAudioPlayerActiveXImpl parent) {
            this.parent = parent;
        }
        
        public virtual void OnConnectionLost() {
            System.EventArgs c = new System.EventArgs();
            this.parent.RaiseOnOnConnectionLost(this.parent, c);
        }
        
        public virtual void OnConnectionAttemptCompleted(bool bConnectionSuccessful) {
            // The success flag travels inside the event object so handlers read it from the
            // arguments.
            IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent c = new IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent(bConnectionSuccessful);
            this.parent.RaiseOnOnConnectionAttemptCompleted(this.parent, c);
        }
    }
}
