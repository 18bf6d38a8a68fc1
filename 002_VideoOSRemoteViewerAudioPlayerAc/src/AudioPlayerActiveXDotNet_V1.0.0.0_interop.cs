/*
 * Declares the managed COM interop bindings for an audio player ActiveX control. These are a
 * creatable coclass whose extern methods the runtime forwards to the native object, a dual
 * interface with the same operations, a dispatch-only events interface, and a sink that turns
 * incoming events into delegate calls. Only the sink has managed method bodies, so connecting,
 * playback and volume all run inside the COM object. Events travel from the COM object into the
 * sink through IDispatch by DispId, then to whichever delegates are assigned.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    /// <summary>
    /// The Guid is the class identifier the runtime uses to create the COM object, and FCanCreate
    /// allows creating it with new. The ComSourceInterfaces string names the outgoing event
    /// interfaces, separated and terminated by null characters, and here lists only
    /// IAudioPlayerActiveXEvents.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("31B3AFB3-462A-4135-80C4-151649CCD0D5"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient.IAudioPlayerActiveXEvents\0\0")]
    public class AudioPlayerActiveXImplClass : IAudioPlayerActiveXImpl, AudioPlayerActiveXImpl, IAudioPlayerActiveXEvents_Event
    {
        /// <summary>
        /// InternalCall with the Runtime code type makes the runtime route each call to the COM
        /// object. Every DispId here equals the one IAudioPlayerActiveXImpl gives the same member,
        /// 1 through 19.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Init();
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Reset();
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Close();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(4)]
        public virtual extern bool SetPreferredAudioRender([In] short nRenderType, [In] long llRenderParam);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]		
        [DispId(5)]
        public virtual extern bool IsCurrentAudioRenderValid();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]		
        [DispId(6)]
        public virtual extern bool Connect([In, MarshalAs(UnmanagedType.BStr)] string bstrUsername, [In, MarshalAs(UnmanagedType.BStr)] string bstrPassword, [In, MarshalAs(UnmanagedType.BStr)] string bstrEngineHostname, [In] short nEnginePort, [In, MarshalAs(UnmanagedType.BStr)] string bstrSourceGUID);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(7)]
        public virtual extern bool ConnectUsingConfigurationXml([In, MarshalAs(UnmanagedType.BStr)] string bstrUsername, [In, MarshalAs(UnmanagedType.BStr)] string bstrPassword, [In, MarshalAs(UnmanagedType.BStr)] string bstrConfigurationXml);
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SetConfigurationXml([In, MarshalAs(UnmanagedType.BStr)] string bstrConfigurationXml);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool Disconnect();
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool PlaybackStart([In] double dStartTimeInMilliseconds, [In] short nPlaybackDirection, [In] double dPlaybackSpeed);
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool PlaybackStop();
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool PlaybackReSync([In] double dSyncTimeInMilliseconds);
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool LiveStart();
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool LiveStop();
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetMuting([In] bool bMutingOn);
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SetVolume([In] double dVol);
        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetAutoReconnectStatus([In] bool bAutoReconnectOn);
        /// <summary>
        /// These two switches take one bool for each method of IAudioPlayerActiveXEvents. What a
        /// disabled event does is decided by the COM object.
        /// </summary>
        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetOnConnectionAttemptCompletedEventStatus([In] bool bEnableEvent);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(19)]
        public virtual extern void SetOnConnectionLostEventStatus([In] bool bEnableEvent);
    }
    /// <summary>
    /// Because it is IDispatch-only, the COM object fires events through Invoke with DispId 1 or 2,
    /// and the runtime maps those onto these methods of the sink.
    /// </summary>
    [ComImport, Guid("E7DDC1E3-B65E-4534-8799-BEA63D8C8F5F"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAudioPlayerActiveXEvents
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void OnConnectionAttemptCompleted([In] bool bConnectionSuccessful);
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void OnConnectionLost();
    }
    /// <summary>
    /// These delegates are hidden from COM and used only for the managed handlers the sink helper
    /// stores and calls.
    /// </summary>
    [ComVisible(false)]
    public delegate void IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler([In] bool bConnectionSuccessful);
    [ComVisible(false)]
    public delegate void IAudioPlayerActiveXEvents_OnConnectionLostEventHandler();
    /// <summary>
    /// Marked dual and nonextensible, so it can be called through the vtable or through IDispatch.
    /// Method order and DispIds must match the COM type's definition.
    /// </summary>
    [ComImport, Guid("C1037173-964F-49C9-9F35-CC8A4EA4576F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual)]
    public interface IAudioPlayerActiveXImpl
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Init();
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Reset();
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Close();
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool SetPreferredAudioRender([In] short nRenderType, [In] long llRenderParam);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(5)]
        bool IsCurrentAudioRenderValid();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(6)]
        bool Connect([In, MarshalAs(UnmanagedType.BStr)] string bstrUsername, [In, MarshalAs(UnmanagedType.BStr)] string bstrPassword, [In, MarshalAs(UnmanagedType.BStr)] string bstrEngineHostname, [In] short nEnginePort, [In, MarshalAs(UnmanagedType.BStr)] string bstrSourceGUID);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(7)]
        bool ConnectUsingConfigurationXml([In, MarshalAs(UnmanagedType.BStr)] string bstrUsername, [In, MarshalAs(UnmanagedType.BStr)] string bstrPassword, [In, MarshalAs(UnmanagedType.BStr)] string bstrConfigurationXml);
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool SetConfigurationXml([In, MarshalAs(UnmanagedType.BStr)] string bstrConfigurationXml);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool Disconnect();
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool PlaybackStart([In] double dStartTimeInMilliseconds, [In] short nPlaybackDirection, [In] double dPlaybackSpeed);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(11)]
        bool PlaybackStop();
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool PlaybackReSync([In] double dSyncTimeInMilliseconds);
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool LiveStart();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(14)]
        bool LiveStop();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(15)]
        void SetMuting([In] bool bMutingOn);
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        bool SetVolume([In] double dVol);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(17)]
        void SetAutoReconnectStatus([In] bool bAutoReconnectOn);
        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SetOnConnectionAttemptCompletedEventStatus([In] bool bEnableEvent);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(19)]
        void SetOnConnectionLostEventStatus([In] bool bEnableEvent);
    }
    /// <summary>
    /// ClassInterface None means COM sees this sink only through IAudioPlayerActiveXEvents.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class IAudioPlayerActiveXEvents_SinkHelper : IAudioPlayerActiveXEvents
    {
        /// <summary>
        /// There is one public handler field for each event. Assigning a delegate, or combining
        /// several with +, decides which managed code runs when the COM object fires.
        /// </summary>
        public IAudioPlayerActiveXEvents_OnConnectionLostEventHandler m_OnConnectionLostDelegate;
        public IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler m_OnConnectionAttemptCompletedDelegate;
        /// <summary>
        /// Starts at 0 and is never set in this class. In the COM connection-point pattern such a
        /// cookie identifies a registered sink so the registration can be removed later.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// When no handler is assigned the event is ignored. Otherwise the handler runs before this
        /// method returns to the COM object.
        /// </summary>
        public void OnConnectionLost()
        {
            if (this.m_OnConnectionLostDelegate != null)
            {
                this.m_OnConnectionLostDelegate();
                return;
            }
        }
        /// <summary>
        /// The success flag is passed through unchanged, and nothing about earlier attempts is kept
        /// here.
        /// </summary>
        public void OnConnectionAttemptCompleted(bool bConnectionSuccessful)
        {
            if (this.m_OnConnectionAttemptCompletedDelegate != null)
            {
                this.m_OnConnectionAttemptCompletedDelegate(bConnectionSuccessful);
                return;
            }
        }
        /// <summary>
        /// Being internal, it can only be created within this assembly. It starts with no handlers
        /// and a cookie of 0, so incoming events are ignored until a delegate is set.
        /// </summary>
        internal IAudioPlayerActiveXEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnConnectionLostDelegate = null;
            this.m_OnConnectionAttemptCompletedDelegate = null;
        }
    }
}
