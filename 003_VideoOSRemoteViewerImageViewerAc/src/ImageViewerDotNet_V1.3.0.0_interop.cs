/*
 * Describes the outgoing IDispatch event interface of the ImageViewer ActiveX control, plus one
 * .NET delegate type for each of its events. The control raises an event by calling IDispatch
 * Invoke with a dispatch ID. The runtime then picks the method that carries the same
 * DispIdAttribute, so the IDs 1 through 19 here must stay in step with the control. An object
 * implementing _DImageViewerEvents receives those calls, and each delegate copies one method's
 * parameter list so the arguments can be passed on to handlers unchanged. Nothing holds state;
 * strings cross as BSTRs and every numeric argument is a 16-bit short.
 */
namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    /// <summary>
    ///    Definition of the interface that receives events from the ImageViewer
    ///    OCX control.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("977457B5-0F3C-4d86-AB48-1816C8374513")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _DImageViewerEvents {
        /// <summary>
        /// The PreserveSig and InternalCall flags, repeated on every method, keep the signature
        /// exactly as declared and leave the body to the runtime's COM binding. Calls arrive
        /// through Invoke by dispatch ID rather than by slot, so the number 1 must match, not the
        /// method's position in the interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        void onClick();
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        void onDoubleClick();
        
        /// <summary>
        /// The string arrives converted from a COM BSTR and is not parsed here. Turning the text
        /// into a number or time is the handler's job, and it must cope with whatever text the
        /// control supplies.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        void onImageReceived([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrImageMilliseconds);
        
        /// <summary>
        /// This flag-style argument is a short, not a bool, and the interface does no conversion,
        /// so a handler has to test the number itself.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        void onConnectResponseReceived(short bConnectionGranted);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        void onConnectionLost();
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void onExportCompleted(short bSuccess);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void onAlarmsReceived([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrAlarms);
        
        /// <summary>
        /// All four values are signed shorts, so none can exceed 32767; anything larger cannot be
        /// represented in this signature.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        void onAviInfoReceived(short nFrameRate, short nWidth, short nHeight, short nDepth);
        
        /// <summary>
        /// C# widens short arithmetic to int, so scaling with these values, such as 300 * 200 =
        /// 60000, stays correct as an int. Casting that result back to short before dividing would
        /// wrap it to -5536.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        void onMouseControlledPtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom);
        
        /// <summary>
        /// The runtime binds Invoke's arguments to these parameters by position. Reordering or
        /// retyping any of the six shorts would attach the control's values to the wrong names.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void onMouseControlledPtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        
        /// <summary>
        /// nScrollValue is signed, so it can carry negative as well as positive values. The five
        /// button and key flags that follow are plain shorts, not bools.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        void onScrollWheel(short nScrollValue, short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY);
        
        /// <summary>
        /// This list is onScrollWheel's without the leading scroll value, so every later argument
        /// sits one position earlier. Code that copies arguments between the two by index must
        /// allow for that shift.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        void onMiddleButtonClick(short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY);
        
        /// <summary>
        /// Three separate BSTRs arrive in the order previous, current, next. A handler that needs
        /// them as times must parse each one, and the order must stay as declared to match the
        /// control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        void onRecordedImageDisplayed([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrPreviousImageMilliseconds, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCurrentImageMilliseconds, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrNextImageMilliseconds);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        void onGridMaskChanged();
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        void onLiveImageDisplayed([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCurrentImageMilliseconds);
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        void onRightClick();
        
        /// <summary>
        /// The package text is passed through unread; its format is not defined or checked anywhere
        /// in this interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        void onLiveInformationStatePackageChanged([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrLiveInformationPackage);
        
        /// <summary>
        /// A short result code comes with the preset list as raw XML text. Nothing here parses the
        /// XML or interprets iResult, so both are left to the handler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        void onPresetListReceived(short iResult, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sPresetListAsXml);
        
        /// <summary>
        /// Dispatch ID 19 is the highest in use. A new event needs its own unused ID that the
        /// control also fires, and a matching delegate below.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        void onSetPresetResponseReceived(short iResult);
    }
    
    /// <summary>
    ///    Definition of signatures of the event handlers.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onClickEventHandler();
    
    /// <summary>
    /// ComVisible(false) keeps these delegates out of any type library exported from the assembly,
    /// so they serve .NET code only. Each one pairs with the interface method whose name it
    /// extends.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onDoubleClickEventHandler();
    
    /// <summary>
    /// A MarshalAs on a delegate parameter only takes effect if the delegate itself is passed to
    /// unmanaged code. Here it keeps the signature identical to onImageReceived.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onImageReceivedEventHandler([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrImageMilliseconds);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onConnectResponseReceivedEventHandler(short bConnectionGranted);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onConnectionLostEventHandler();
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onExportCompletedEventHandler(short bSuccess);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onAlarmsReceivedEventHandler([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrAlarms);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onAviInfoReceivedEventHandler(short nFrameRate, short nWidth, short nHeight, short nDepth);
    
    /// <summary>
    /// The parameter list must stay the same as onMouseControlledPtzCenter so the five shorts can
    /// be forwarded straight through without conversion or reordering.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onMouseControlledPtzCenterEventHandler(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
    
    /// <summary>
    /// The eight arguments follow onScrollWheel's order exactly, with the scroll value first and
    /// the cursor position last.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onScrollWheelEventHandler(short nScrollValue, short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onMiddleButtonClickEventHandler(short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY);
    
    /// <summary>
    /// The three strings keep the previous, current, next order of onRecordedImageDisplayed, so
    /// forwarding them in order preserves their meaning.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onRecordedImageDisplayedEventHandler([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrPreviousImageMilliseconds, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCurrentImageMilliseconds, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrNextImageMilliseconds);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onGridMaskChangedEventHandler();
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onLiveImageDisplayedEventHandler([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrCurrentImageMilliseconds);
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onRightClickEventHandler();
    
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrLiveInformationPackage);
    
    /// <summary>
    /// Carries the same result code and XML text as onPresetListReceived, still unparsed.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onPresetListReceivedEventHandler(short iResult, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sPresetListAsXml);
    
    /// <summary>
    /// Pairs with dispatch ID 19, onSetPresetResponseReceived, and forwards only its short result
    /// code.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void _DImageViewerEvents_onSetPresetResponseReceivedEventHandler(short iResult);
}
