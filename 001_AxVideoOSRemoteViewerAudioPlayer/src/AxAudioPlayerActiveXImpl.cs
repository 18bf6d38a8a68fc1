namespace AxVideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient;

    /// <summary>
    /// Windows Forms host of the audio player component. AxHost creates the component from the
    /// CLSID of AudioPlayerActiveXImplClass; the methods forward to its IAudioPlayerActiveXImpl and
    /// the component's events come back through AxAudioPlayerActiveXImplEventMulticaster.
    /// </summary>
    [DefaultEvent("OnConnectionAttemptCompleted"), DesignTimeVisible(true), ClsidAttribute("{31B3AFB3-462A-4135-80C4-151649CCD0D5}")]
    public class AxAudioPlayerActiveXImpl : AxHost
    {
        private IAudioPlayerActiveXImpl ocx;
        private AxAudioPlayerActiveXImplEventMulticaster eventMulticaster;
        private ConnectionPointCookie cookie;
        private EventHandler onOnConnectionLostEvent;
        private IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler onOnConnectionAttemptCompletedEvent;

        public AxAudioPlayerActiveXImpl() : base("31B3AFB3-462A-4135-80C4-151649CCD0D5")
        {
        }

        public virtual void Init()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Init", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Init();
        }

        public virtual bool Connect(string bstrUsername, string bstrPassword, string bstrEngineHostname, short nEnginePort, string bstrSourceGUID)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Connect", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Connect(bstrUsername, bstrPassword, bstrEngineHostname, nEnginePort, bstrSourceGUID);
        }

        public virtual bool LiveStart()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LiveStart", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LiveStart();
        }

        public virtual void Close()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Close", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Close();
        }

        public event EventHandler OnConnectionLost
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                onOnConnectionLostEvent = ((EventHandler) Delegate.Combine(onOnConnectionLostEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                onOnConnectionLostEvent = ((EventHandler) Delegate.Remove(onOnConnectionLostEvent, value));
            }
        }

        public event IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler OnConnectionAttemptCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                onOnConnectionAttemptCompletedEvent = ((IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler) Delegate.Combine(onOnConnectionAttemptCompletedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                onOnConnectionAttemptCompletedEvent = ((IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler) Delegate.Remove(onOnConnectionAttemptCompletedEvent, value));
            }
        }

        /// <summary>
        /// Hooks the multicaster to the component's IAudioPlayerActiveXEvents connection point. A
        /// failure leaves the component running without events.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                this.eventMulticaster = new AxAudioPlayerActiveXImplEventMulticaster(this);
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(IAudioPlayerActiveXEvents));
            }
            catch (Exception)
            {
            }
        }

        protected override void DetachSink()
        {
            try
            {
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// A failed cast leaves ocx null, and every method then throws InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                this.ocx = ((IAudioPlayerActiveXImpl)(this.GetOcx()));
            }
            catch (Exception)
            {
            }
        }

        internal void RaiseOnOnConnectionLost(object sender, EventArgs e)
        {
            if ((this.onOnConnectionLostEvent != null))
            {
                this.onOnConnectionLostEvent(sender, e);
            }
        }

        internal void RaiseOnOnConnectionAttemptCompleted(object sender, IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEvent e)
        {
            if ((this.onOnConnectionAttemptCompletedEvent != null))
            {
                this.onOnConnectionAttemptCompletedEvent(sender, e);
            }
        }
    }
}
