/*
 * Declares, as a COM import, the dispatch interface of an image viewer ActiveX control so managed
 * code can drive it. Each member is a declaration with no body, and the runtime turns each call
 * into an IDispatch invocation that carries the member's DISPID, its arguments and its return
 * value. No state is kept on the managed side. Whatever a call changes lives in the COM object
 * behind the interface, so any effect one method has on another comes from that object. Most
 * members take and return 16-bit shorts, pass text as BSTRs and pass times as doubles. A few hand
 * data back through ref parameters, and the declarations themselves impose no order of calls.
 */
namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport tells the runtime that this type describes an existing COM interface. A cast of a
    /// COM object's runtime wrapper to it is therefore settled by asking that object for the GUID
    /// below, not by checking managed type metadata.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.GuidAttribute("5F1BB3D1-FFBE-48B9-8838-686D5D8C2FA3")]
    public interface _DImageViewer {
        /// <summary>
        /// -552 is the standard DISPID reserved for an ActiveX control's About box. This member is
        /// therefore reached by that well-known identifier rather than by a number in the control's
        /// own sequence, which starts at 1 with Init.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-552)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AboutBox();
        
        /// <summary>
        /// Init takes no arguments and reports only through its returned short. The declaration
        /// gives no meaning to particular values, so interpreting the result rests entirely on the
        /// control.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short Init();
        
        /// <summary>
        /// Five arguments go out in this order: three BSTR strings, a 16-bit port and one more
        /// BSTR. A short holds -32768 to 32767, so only port numbers in that range can be passed. A
        /// null string reaches the control as a null BSTR, not an empty one.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short Connect([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrUsername, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrPassword, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrEngineHostname, 
                short nEnginePort, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrCameraName);
        
        /// <summary>
        /// Declared void, like AboutBox, Close and SetAviFormat, so this call returns nothing a
        /// caller could check. GetConnectionStatus below is the separate member that hands back a
        /// short afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Disconnect();
        
        /// <summary>
        /// Takes no arguments, so the short it returns can only reflect state already held inside
        /// the control from earlier calls on the same object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetConnectionStatus();
        
        /// <summary>
        /// The time goes out as a double, whose 53-bit mantissa holds whole numbers exactly up to
        /// 2^53. A count such as 1,000,000,000,000 milliseconds therefore crosses the call without
        /// rounding.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GoTo(double nImageMilliseconds);
        
        /// <summary>
        /// The marshaler converts the returned BSTR to a managed string and frees the native copy,
        /// so the caller is left holding no native memory. A null BSTR arrives as null.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetConnectError();
        
        /// <summary>
        /// Next and the five members after it, through End, take no arguments and each return a
        /// short. Whatever they step through is state the control already holds, not anything
        /// passed in.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short Next();
        
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short Previous();
        
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short NextSequence();
        
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PreviousSequence();
        
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short Begin();
        
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short End();
        
        /// <summary>
        /// This is the first of many Set...Status members that take a single short named as a flag.
        /// The declaration treats it as a plain 16-bit number, so it does not fix which non-zero
        /// value the control reads as enabled.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnClickEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnDoubleClickEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnImageReceivedEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Close();
        
        /// <summary>
        /// The four flag shorts are matched to the control by position alone. Swapping two of them
        /// still compiles because they share one type, yet it changes which header item each value
        /// reaches.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowImageHeaderStatus(short bEnable, short bDisplayCameraName, short bDisplayImageTimestamp, short bDisplayLiveIndicator);
        
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowFrameRateStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowNewImageSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnConnectResponseReceivedEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetSelectedStatus(short bEnable);
        
        /// <summary>
        /// LiveStart and LiveStop take no arguments and return a short each. Nothing in the
        /// declaration stops a caller from calling either one twice in a row, so how repeated calls
        /// behave is up to the control.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short LiveStart();
        
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short LiveStop();
        
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowNoRecordedImageSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnConnectionLostEventStatus(short bEnable);
        
        /// <summary>
        /// A caller reads this count first and then asks GetCodecName for each entry by index. Both
        /// the count and the index are shorts, so neither can go above 32767, and the declaration
        /// does not say whether indices start at zero or one.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetCodecCount();
        
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetCodecName(short nCodecIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnExportCompletedEventStatus(short bEnable);
        
        /// <summary>
        /// The seven arguments are two doubles bounding a time range, three BSTRs, a short rate and
        /// a short flag. The strings go out by value as newly made BSTRs, so any change the control
        /// makes to them never comes back to the caller's strings.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ExportAvi(double nStartTime, double nEndTime, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrPath, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFilename, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrCodecName, 
                short nFrameRate, short bIncludeTimeStamp);
        
        /// <summary>
        /// Works as a pair with GetRelevantCodecName just as GetCodecCount does with GetCodecName:
        /// read the short count, then request names one short index at a time.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetRelevantCodecsCount();
        
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetRelevantCodecName(short i);
        
        /// <summary>
        /// The three shorts are sent and the call returns void, so nothing comes back from this
        /// call to show how the control handled the width, height or depth.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetAviFormat(short iWidth, short iHeight, short iDepth);
        
        /// <summary>
        /// Takes the same two-double time range as ExportAvi, then one BSTR output path and a short
        /// flag. The bounds reach the control exactly as given, and nothing on the managed side
        /// checks that the start comes before the end.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ExportJpeg(double nStartTime, double nEndTime, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sOutPath, short bIncludeTimeStamp);
        
        /// <summary>
        /// Returns a single short, not a collection. Whatever the control finds for the given range
        /// is not handed back through this signature.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetAlarms(double nStartMilliseconds, double nStopMilliseconds);
        
        /// <summary>
        /// Marshaled the same way as GetConnectError: the BSTR result becomes a managed string, and
        /// the native copy is freed by the marshaler.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetExportError();
        
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnAviInfoReceivedEventStatus(short bEnable);
        
        /// <summary>
        /// Same shape as GetAlarms, with two doubles in and a short out, so any further information
        /// is not carried back by this call's return value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetAviInfo(double nStartMilliseconds, double nStopMilliseconds);
        
        /// <summary>
        /// The nine members from PtzLeft to PtzHome and the two zoom members after them take no
        /// arguments and differ only in DISPID, 38 through 48. The DispId each name sits under is
        /// the only thing that decides which native action runs.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(38)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzLeft();
        
        [System.Runtime.InteropServices.DispIdAttribute(39)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzRight();
        
        [System.Runtime.InteropServices.DispIdAttribute(40)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzUp();
        
        [System.Runtime.InteropServices.DispIdAttribute(41)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzDown();
        
        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzUpLeft();
        
        [System.Runtime.InteropServices.DispIdAttribute(43)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzDownLeft();
        
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzUpRight();
        
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzDownRight();
        
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzHome();
        
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzZoomIn();
        
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzZoomOut();
        
        /// <summary>
        /// PtzPreset and TriggerOutput pick their target by a BSTR name rather than a number. A
        /// misspelled name is therefore not caught at compile time and can show up only in the
        /// returned short.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzPreset([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrPresetName);
        
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short TriggerOutput([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrOutputName);
        
        /// <summary>
        /// Mixes types: a double point in time, a short count and a double span. Because the count
        /// is 16-bit, at most 32767 items can be requested in one call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetAlarmsAround(double nMilliseconds, short nNumAlarms, double nMilliSpan);
        
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetAutoReconnectStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnAlarmsReceivedEventStatus(short bEnable);
        
        /// <summary>
        /// The text is picked by a short number and the replacement travels as a BSTR. Which
        /// numbers are accepted is defined by the control, not by this declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ReplaceTextString(short nTextId, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrTextString);
        
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetImageQuality(short nImageQuality);
        
        /// <summary>
        /// Writes the mode as a short. GetIpixSplitMode, DISPID 72, reads a short back, so a caller
        /// can restore an earlier mode by passing that value here again.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetIpixSplitMode(short nSplitMode);
        
        /// <summary>
        /// Each of these three getters takes one short view index and returns a single-precision
        /// float. SetIpixViewpoint takes the same kind of index plus all three floats in the same
        /// pan, tilt, zoom order, so values read here can be passed back together in one call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        float GetIpixViewpointPan(short nSplitViewIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(58)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        float GetIpixViewpointTilt(short nSpiltModeViewIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        float GetIpixViewpointZoom(short nSpiltModeViewIndex);
        
        /// <summary>
        /// The three floats are single precision, about seven significant digits. A double value
        /// handed in from managed code is narrowed to float before the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetIpixViewpoint(short nSpiltModeViewIndex, float fPan, float fTilt, float fZoom);
        
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetAllowMouseControlledPtzStatus(short bEnable);
        
        /// <summary>
        /// All five values are 16-bit shorts, so every size and coordinate must fit between -32768
        /// and 32767. For example, a 4000 by 3000 reference fits, but a width of 40000 cannot be
        /// expressed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(62)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom);
        
        /// <summary>
        /// Shares its six-short layout with PtzRectangleAbsolute, SetExportDigitalZoomRectangle and
        /// the ref outputs of GetPtzRectangleAbsolute: reference width and height, then left, top,
        /// right and bottom. Keeping this order identical matters because the compiler cannot tell
        /// the shorts apart.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(63)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        
        /// <summary>
        /// Path and file name travel as two separate BSTRs, the same split ExportAvi uses. The
        /// control receives them apart rather than as one combined path string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(64)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SaveCurrentImage([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrPath, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrFilename);
        
        /// <summary>
        /// Returns a double directly instead of a short status, so the value itself is the result
        /// and no separate success code comes with it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        double GetCurrentImageTimestamp();
        
        /// <summary>
        /// Takes an XML setup as a BSTR and returns a BSTR. That is the same string type
        /// SetAllowJoystickControlledPtzStatus accepts as its XML argument.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(66)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string ShowJoystickSetupDialog([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrXmlSetup);
        
        [System.Runtime.InteropServices.DispIdAttribute(67)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetAllowJoystickControlledPtzStatus(short bEnable, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrXmlSetup);
        
        [System.Runtime.InteropServices.DispIdAttribute(68)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetImageSmoothingStatus(short bEnable);
        
        /// <summary>
        /// Replaces Connect's hostname, port and camera name with one XML BSTR. It has no short
        /// argument, so unlike Connect it is not limited by a 16-bit port parameter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(69)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ConnectUsingCameraConfigurationXml([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrUsername, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrPassword, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrCameraConfigurationXml);
        
        [System.Runtime.InteropServices.DispIdAttribute(70)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnMouseControlledPtzEventStatus(short bEnabled);
        
        /// <summary>
        /// This setter and SetOnMouseControlledPtzEventStatus above are two separate flags, each
        /// with its own DISPID. Setting one leaves the other unchanged as far as this declaration
        /// goes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(71)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetSendMouseControlledPtzCommandsToServerStatus(short bEnabled);
        
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetIpixSplitMode();
        
        [System.Runtime.InteropServices.DispIdAttribute(73)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnScrollWheelEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(74)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnMiddleButtonClickEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(75)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnRecordedImageDisplayedEventStatus(short bEnable);
        
        /// <summary>
        /// Width and height are written together here. GetGridSizeWidth and GetGridSizeHeight read
        /// them back one at a time, each as its own short.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetGridSize(short nWidth, short nHeight);
        
        [System.Runtime.InteropServices.DispIdAttribute(77)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetGridSizeWidth();
        
        [System.Runtime.InteropServices.DispIdAttribute(78)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetGridSizeHeight();
        
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowGridStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowGridLinesStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(81)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetAllowMouseControlledGridMaskSelectionStatus(short bEnable);
        
        /// <summary>
        /// The mask goes out as a BSTR here, and GetGridMask returns a BSTR. InvertGridMask acts on
        /// the mask without taking any argument, so the only way to learn its effect from managed
        /// code is a later GetGridMask.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(82)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetGridMask([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string strMask);
        
        [System.Runtime.InteropServices.DispIdAttribute(83)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        string GetGridMask();
        
        [System.Runtime.InteropServices.DispIdAttribute(84)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short InvertGridMask();
        
        [System.Runtime.InteropServices.DispIdAttribute(85)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetMouseControlledGridMaskSelectionSelectStatus(short bSelect);
        
        [System.Runtime.InteropServices.DispIdAttribute(86)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnGridMaskChangedEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(87)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowImageOverlayStatus(short bEnable);
        
        /// <summary>
        /// Takes width and height as shorts, a mask as a BSTR and a trailing short flag. The mask
        /// parameter has the same name as in SetGridMask, but nothing in the declaration links the
        /// two calls.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(88)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetImageOverlay(short nWidth, short nHeight, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string strMask, short bAutoDisableOnNavigation);
        
        [System.Runtime.InteropServices.DispIdAttribute(89)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowMotionOccurredSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(90)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowEventOccurredSignalStatus(short bEnable);
        
        /// <summary>
        /// A single short flag like the other setters. Any effect it has on the image members
        /// further down, such as GetCurrentDisplayedImageAsBitmap, is decided inside the control.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(91)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetDisplayUpdateStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(92)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnLiveImageDisplayedEventStatus(short bEnable);
        
        /// <summary>
        /// Only the colour format is a pure input; the other five parameters are ref, so the caller
        /// passes assignable variables and reads them after the call. pImageData is marshaled as a
        /// VARIANT in both directions and arrives as a managed object whose type the caller must
        /// test. The time comes back as a 64-bit long, while width, height and stride are shorts.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(93)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetCurrentDisplayedImageAsBitmap(short nImageColorFormat, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, ref short pnImageHeight, 
                ref short pnImageStride);
        
        [System.Runtime.InteropServices.DispIdAttribute(94)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetMaintainImageAspectRatioStatus(short bEnable);
        
        /// <summary>
        /// The two doubles are passed exactly as given. Nothing on the managed side keeps them
        /// positive or non-zero before the control receives them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(95)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetImageAspectRatioScaleFactor(double dWidthScaleFactor, double dHeightScaleFactor);
        
        [System.Runtime.InteropServices.DispIdAttribute(96)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetDigitalZoomEnabledStatus(short bEnable);
        
        /// <summary>
        /// Every parameter is ref, so the caller supplies six short variables and reads them after
        /// the call. Their order matches the inputs of PtzRectangleAbsolute, so the six values line
        /// up position for position with what that method accepts.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(97)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetPtzRectangleAbsolute(ref short pnRefWidth, ref short pnRefHeight, ref short pnLeft, ref short pnTop, ref short pnRight, 
                ref short pnBottom);
        
        [System.Runtime.InteropServices.DispIdAttribute(98)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short PtzRectangleAbsolute(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        
        [System.Runtime.InteropServices.DispIdAttribute(99)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnRightClickEventStatus(short bEnable);
        
        /// <summary>
        /// The attributes travel as one BSTR, so any structure inside that string is parsed by the
        /// control, not checked here.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(100)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetVideoStreamAttributes([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrAttributesString);
        
        [System.Runtime.InteropServices.DispIdAttribute(101)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnLiveInformationStatePackageChangedEventStatus(short bEnable);
        
        /// <summary>
        /// Pairs a short number with a BSTR name. GetPresetList returns only a short, and the two
        /// preset event members after it are flag setters, so no preset list ever reaches the
        /// caller through this interface's return values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(102)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetPreset(short iPresetNumber, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sPresetName);
        
        [System.Runtime.InteropServices.DispIdAttribute(103)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetPresetList();
        
        [System.Runtime.InteropServices.DispIdAttribute(104)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnPresetListReceivedEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(105)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetOnSetPresetResponseReceivedEventStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(106)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetExportDigitalZoomRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        
        /// <summary>
        /// The same as GetCurrentDisplayedImageAsBitmap but with an extra short flag inserted
        /// second. This shifts every later position by one, so an argument list written for the
        /// first form cannot be reused unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(107)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short GetCurrentDisplayedImageAsBitmap2(short nImageColorFormat, short bDigitalZoomAreaOnly, [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, 
                ref short pnImageHeight, ref short pnImageStride);
        
        [System.Runtime.InteropServices.DispIdAttribute(108)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowServerLostConnectionToCameraSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(109)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowServerDatabaseFailSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(110)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowLiveFeedStoppedSignalStatus(short bEnable);
        
        [System.Runtime.InteropServices.DispIdAttribute(111)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetShowServerRunningOutOfDiskSpaceSignalStatus(short bEnable);
        
        /// <summary>
        /// ClearAllSignals and the six single-signal Clear members that follow take no arguments
        /// and return a short. Each single one matches by name a SetShow...SignalStatus flag setter
        /// above: motion, event, lost camera connection, database failure, stopped live feed and
        /// disk space.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(112)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearAllSignals();
        
        [System.Runtime.InteropServices.DispIdAttribute(113)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearMotionOccurredSignal();
        
        [System.Runtime.InteropServices.DispIdAttribute(114)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearEventOccurredSignal();
        
        [System.Runtime.InteropServices.DispIdAttribute(115)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearServerLostConnectionToCameraSignal();
        
        [System.Runtime.InteropServices.DispIdAttribute(116)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearServerDatabaseFailSignal();
        
        [System.Runtime.InteropServices.DispIdAttribute(117)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearLiveFeedStoppedSignal();
        
        [System.Runtime.InteropServices.DispIdAttribute(118)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ClearServerRunningOutOfDiskSpaceSignal();
        
        /// <summary>
        /// Takes the same kind of XML BSTR that ConnectUsingCameraConfigurationXml receives as its
        /// third argument. Here it is passed on its own, without a username or password.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(119)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short SetCameraConfigurationXml([System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string bstrCameraConfigurationXml);
    }
}
