/*
 * Declares a COM interop class that wraps an ActiveX image-viewer control, so managed code can use
 * it for camera connections, image navigation, live view, PTZ moves, AVI and JPEG export, alarm
 * queries, grids, overlays and on-screen signals. No method has a managed body. Each is an extern
 * whose implementation the runtime supplies, and it forwards the call to the COM object this class
 * wraps. The class holds no fields, so the managed side shares no state between calls. Any
 * connection, current image or enabled-event state lives inside the control and carries from one
 * call to the next.
 */
namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because of ComImport with this Guid, constructing ImageViewerClass makes the runtime create
    /// the COM object registered under that CLSID, and every member below is routed to it.
    /// ClassInterfaceType.None means no class interface is generated, so late-bound and interface
    /// callers see only the implemented interfaces. ComSourceInterfaces names the event source
    /// interface as a null-separated list ending in a double null. The TypeLibType flags mark the
    /// coclass as creatable and as a control. Each DispId identifies its member for IDispatch
    /// calls, and changing one would break late-bound callers that use the old id.
    /// </summary>
    [ComImport]
    [ComSourceInterfaces("VideoOS.RemoteViewer.ImageViewerActiveXSmartClient._DImageViewerEvents\0\0")]
    [Guid("B86E5A61-3F0D-4EFD-A040-A68A301A1BFA")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    public class ImageViewerClass : _DImageViewer, ImageViewer, _DImageViewerEvents_Event {
        // Methods
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        public virtual extern void AboutBox();
        /// <summary>
        /// Takes no arguments and returns the control's short result unchanged. Nothing on the
        /// managed side checks that result, so the caller has to test it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern short Init();
        /// <summary>
        /// Host, camera name and credentials travel as BSTRs, but the engine port is a signed
        /// 16-bit short with a maximum of 32767. A port such as 50000 therefore cannot be passed as
        /// a positive value: an unchecked cast gives 50000 - 65536 = -15536. What the control makes
        /// of a negative port is up to the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern short Connect([MarshalAs(UnmanagedType.BStr)] string bstrUsername, [MarshalAs(UnmanagedType.BStr)] string bstrPassword, [MarshalAs(UnmanagedType.BStr)] string bstrEngineHostname, short nEnginePort, [MarshalAs(UnmanagedType.BStr)] string bstrCameraName);
        /// <summary>
        /// Returns void, so unlike Connect it hands back no status code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void Disconnect();
        /// <summary>
        /// Returns a short code with no parameters. The code is not mapped to any managed enum
        /// here, so callers compare raw numbers.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern short GetConnectionStatus();
        /// <summary>
        /// The target time is a double in milliseconds. A double holds whole numbers exactly up to
        /// 2^53, which is about 9.0e15 ms or roughly 285,000 years, so any whole-millisecond
        /// timestamp passes through without rounding.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern short GoTo(double nImageMilliseconds);
        /// <summary>
        /// The control returns a BSTR. The interop marshaller copies it into a managed string and
        /// frees the native copy, so the caller owns nothing native afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetConnectError();
        /// <summary>
        /// Next, Previous, NextSequence, PreviousSequence, Begin and End take no arguments. The
        /// image they move to therefore depends only on the position the control already holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern short Next();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern short Previous();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern short NextSequence();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern short PreviousSequence();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern short Begin();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern short End();
        /// <summary>
        /// Each Set...EventStatus method takes a single short flag rather than a bool. C# callers
        /// must pass a numeric value, because true and false do not convert to short.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern short SetOnClickEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern short SetOnDoubleClickEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern short SetOnImageReceivedEventStatus(short bEnable);
        /// <summary>
        /// DispId 0x10 is 16, so it directly follows 15 above. The ids mix hex and decimal notation
        /// but stay in one unbroken sequence.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x10)]
        public virtual extern void Close();
        /// <summary>
        /// The header switch and its three display parts are four separate shorts in one call.
        /// Changing one part means passing all four again.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x11)]
        public virtual extern short SetShowImageHeaderStatus(short bEnable, short bDisplayCameraName, short bDisplayImageTimestamp, short bDisplayLiveIndicator);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x12)]
        public virtual extern short SetShowFrameRateStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x13)]
        public virtual extern short SetShowNewImageSignalStatus(short bEnable);
        /// <summary>
        /// DispId 20 follows 0x13 (19) with no gap, even though the notation changes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern short SetOnConnectResponseReceivedEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x15)]
        public virtual extern short SetSelectedStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x16)]
        public virtual extern short LiveStart();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x17)]
        public virtual extern short LiveStop();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x18)]
        public virtual extern short SetShowNoRecordedImageSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x19)]
        public virtual extern short SetOnConnectionLostEventStatus(short bEnable);
        /// <summary>
        /// Codec names are read in two steps: ask for the count here, then call GetCodecName once
        /// per short index. Whether the index starts at zero or one is decided by the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x1a)]
        public virtual extern short GetCodecCount();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x1b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCodecName(short nCodecIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x1c)]
        public virtual extern short SetOnExportCompletedEventStatus(short bEnable);
        /// <summary>
        /// Start and end times are double milliseconds, like GoTo. The path, file name and codec
        /// name are separate BSTRs, and the codec name can come from GetCodecName or
        /// GetRelevantCodecName. Frame rate and the timestamp flag are shorts, so the frame rate
        /// cannot exceed 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x1d)]
        public virtual extern short ExportAvi(double nStartTime, double nEndTime, [MarshalAs(UnmanagedType.BStr)] string bstrPath, [MarshalAs(UnmanagedType.BStr)] string bstrFilename, [MarshalAs(UnmanagedType.BStr)] string bstrCodecName, short nFrameRate, short bIncludeTimeStamp);
        /// <summary>
        /// This method and GetRelevantCodecName form a second count-and-index pair, with the same
        /// shape as GetCodecCount and GetCodecName.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(30)]
        public virtual extern short GetRelevantCodecsCount();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x1f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetRelevantCodecName(short i);
        /// <summary>
        /// Returns void, so the caller gets no result code for the width, height and depth it sets.
        /// Each value is a short, capped at 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x20)]
        public virtual extern void SetAviFormat(short iWidth, short iHeight, short iDepth);
        /// <summary>
        /// Uses the same time range as ExportAvi but only one output path plus the timestamp flag.
        /// There are no codec or frame-rate arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x21)]
        public virtual extern short ExportJpeg(double nStartTime, double nEndTime, [MarshalAs(UnmanagedType.BStr)] string sOutPath, short bIncludeTimeStamp);
        /// <summary>
        /// Has no output parameter, so only a short result comes back from the call itself.
        /// SetOnAlarmsReceivedEventStatus (0x35) controls the matching event.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x22)]
        public virtual extern short GetAlarms(double nStartMilliseconds, double nStopMilliseconds);
        /// <summary>
        /// The attributes are in a different order than on the other string getters, but attribute
        /// order has no effect on marshalling.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x23)]
        public virtual extern string GetExportError();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x24)]
        public virtual extern short SetOnAviInfoReceivedEventStatus(short bEnable);
        /// <summary>
        /// Follows the same pattern as GetAlarms: time range in, short result out, with a matching
        /// SetOnAviInfoReceivedEventStatus switch at 0x24.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x25)]
        public virtual extern short GetAviInfo(double nStartMilliseconds, double nStopMilliseconds);
        /// <summary>
        /// The eight direction calls, PtzHome and the two zoom calls each take no arguments and
        /// return only a short code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x26)]
        public virtual extern short PtzLeft();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x27)]
        public virtual extern short PtzRight();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(40)]
        public virtual extern short PtzUp();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x29)]
        public virtual extern short PtzDown();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2a)]
        public virtual extern short PtzUpLeft();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2b)]
        public virtual extern short PtzDownLeft();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2c)]
        public virtual extern short PtzUpRight();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2d)]
        public virtual extern short PtzDownRight();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2e)]
        public virtual extern short PtzHome();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x2f)]
        public virtual extern short PtzZoomIn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x30)]
        public virtual extern short PtzZoomOut();
        /// <summary>
        /// Picks a preset by its BSTR name, while SetPreset (0x66) stores one by number and name.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x31)]
        public virtual extern short PtzPreset([MarshalAs(UnmanagedType.BStr)] string bstrPresetName);
        /// <summary>
        /// Names the output as a BSTR and returns a short code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(50)]
        public virtual extern short TriggerOutput([MarshalAs(UnmanagedType.BStr)] string bstrOutputName);
        /// <summary>
        /// Mixes types: a double millisecond centre, a short count (at most 32767) and a double
        /// millisecond span.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x33)]
        public virtual extern short GetAlarmsAround(double nMilliseconds, short nNumAlarms, double nMilliSpan);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x34)]
        public virtual extern short SetAutoReconnectStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x35)]
        public virtual extern short SetOnAlarmsReceivedEventStatus(short bEnable);
        /// <summary>
        /// Pairs a short text id with the replacement BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x36)]
        public virtual extern short ReplaceTextString(short nTextId, [MarshalAs(UnmanagedType.BStr)] string bstrTextString);
        /// <summary>
        /// The quality level is a single short. Its accepted range is defined by the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x37)]
        public virtual extern short SetImageQuality(short nImageQuality);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x38)]
        public virtual extern short SetIpixSplitMode(short nSplitMode);
        /// <summary>
        /// The three viewpoint getters return the float value itself rather than a short status
        /// code. Each takes the split-view index as a short.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x39)]
        public virtual extern float GetIpixViewpointPan(short nSplitViewIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3a)]
        public virtual extern float GetIpixViewpointTilt(short nSpiltModeViewIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3b)]
        public virtual extern float GetIpixViewpointZoom(short nSpiltModeViewIndex);
        /// <summary>
        /// Takes pan, tilt and zoom as floats in the same order as the three getters. A viewpoint
        /// read with them can be passed back in one call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(60)]
        public virtual extern short SetIpixViewpoint(short nSpiltModeViewIndex, float fPan, float fTilt, float fZoom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3d)]
        public virtual extern short SetAllowMouseControlledPtzStatus(short bEnable);
        /// <summary>
        /// Sends a point plus zoom together with a reference width and height, all shorts, so each
        /// coordinate is limited to 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3e)]
        public virtual extern short PtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom);
        /// <summary>
        /// Sends four rectangle edges together with a reference width and height in one call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x3f)]
        public virtual extern short PtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        /// <summary>
        /// The folder and file name go as two separate BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x40)]
        public virtual extern short SaveCurrentImage([MarshalAs(UnmanagedType.BStr)] string bstrPath, [MarshalAs(UnmanagedType.BStr)] string bstrFilename);
        /// <summary>
        /// Returns the timestamp as a double, the same type GoTo accepts, so the value can be
        /// passed straight back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x41)]
        public virtual extern double GetCurrentImageTimestamp();
        /// <summary>
        /// Both takes and returns the setup as an XML BSTR. SetAllowJoystickControlledPtzStatus
        /// takes a setup string of the same kind.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x42)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ShowJoystickSetupDialog([MarshalAs(UnmanagedType.BStr)] string bstrXmlSetup);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x43)]
        public virtual extern short SetAllowJoystickControlledPtzStatus(short bEnable, [MarshalAs(UnmanagedType.BStr)] string bstrXmlSetup);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x44)]
        public virtual extern short SetImageSmoothingStatus(short bEnable);
        /// <summary>
        /// Takes credentials plus a configuration XML in place of Connect's host, port and camera
        /// name, so it avoids the short port limit.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x45)]
        public virtual extern short ConnectUsingCameraConfigurationXml([MarshalAs(UnmanagedType.BStr)] string bstrUsername, [MarshalAs(UnmanagedType.BStr)] string bstrPassword, [MarshalAs(UnmanagedType.BStr)] string bstrCameraConfigurationXml);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(70)]
        public virtual extern short SetOnMouseControlledPtzEventStatus(short bEnabled);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x47)]
        public virtual extern short SetSendMouseControlledPtzCommandsToServerStatus(short bEnabled);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x48)]
        public virtual extern short GetIpixSplitMode();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x49)]
        public virtual extern short SetOnScrollWheelEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4a)]
        public virtual extern short SetOnMiddleButtonClickEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4b)]
        public virtual extern short SetOnRecordedImageDisplayedEventStatus(short bEnable);
        /// <summary>
        /// Width and height are set together but read back through two separate getters,
        /// GetGridSizeWidth and GetGridSizeHeight.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4c)]
        public virtual extern short SetGridSize(short nWidth, short nHeight);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4d)]
        public virtual extern short GetGridSizeWidth();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4e)]
        public virtual extern short GetGridSizeHeight();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x4f)]
        public virtual extern short SetShowGridStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(80)]
        public virtual extern short SetShowGridLinesStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x51)]
        public virtual extern short SetAllowMouseControlledGridMaskSelectionStatus(short bEnable);
        /// <summary>
        /// The mask travels as a BSTR both in and out (see GetGridMask). InvertGridMask then
        /// changes it with no arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x52)]
        public virtual extern short SetGridMask([MarshalAs(UnmanagedType.BStr)] string strMask);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x53)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridMask();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x54)]
        public virtual extern short InvertGridMask();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x55)]
        public virtual extern short SetMouseControlledGridMaskSelectionSelectStatus(short bSelect);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x56)]
        public virtual extern short SetOnGridMaskChangedEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x57)]
        public virtual extern short SetShowImageOverlayStatus(short bEnable);
        /// <summary>
        /// The overlay mask is a BSTR sized by the short width and height in the same call. A
        /// fourth short flag decides whether navigation turns the overlay off.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x58)]
        public virtual extern short SetImageOverlay(short nWidth, short nHeight, [MarshalAs(UnmanagedType.BStr)] string strMask, short bAutoDisableOnNavigation);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x59)]
        public virtual extern short SetShowMotionOccurredSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(90)]
        public virtual extern short SetShowEventOccurredSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5b)]
        public virtual extern short SetDisplayUpdateStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5c)]
        public virtual extern short SetOnLiveImageDisplayedEventStatus(short bEnable);
        /// <summary>
        /// All outputs are ref parameters, so the caller must pass initialised locals. The image
        /// data comes back as a VARIANT in pImageData, and the time comes back as a 64-bit long
        /// rather than a double. Width and stride are returned separately; stride is the step
        /// between rows.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5d)]
        public virtual extern short GetCurrentDisplayedImageAsBitmap(short nImageColorFormat, [MarshalAs(UnmanagedType.Struct)] ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, ref short pnImageHeight, ref short pnImageStride);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5e)]
        public virtual extern short SetMaintainImageAspectRatioStatus(short bEnable);
        /// <summary>
        /// Two doubles scale width and height independently.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x5f)]
        public virtual extern short SetImageAspectRatioScaleFactor(double dWidthScaleFactor, double dHeightScaleFactor);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x60)]
        public virtual extern short SetDigitalZoomEnabledStatus(short bEnable);
        /// <summary>
        /// Fills six ref shorts whose layout matches PtzRectangleAbsolute's inputs. A rectangle
        /// read here can be sent back unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x61)]
        public virtual extern short GetPtzRectangleAbsolute(ref short pnRefWidth, ref short pnRefHeight, ref short pnLeft, ref short pnTop, ref short pnRight, ref short pnBottom);
        /// <summary>
        /// Uses the same six-short shape as PtzRectangle and GetPtzRectangleAbsolute.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x62)]
        public virtual extern short PtzRectangleAbsolute(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x63)]
        public virtual extern short SetOnRightClickEventStatus(short bEnable);
        /// <summary>
        /// Attributes go as a single BSTR, and their format is defined by the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(100)]
        public virtual extern short SetVideoStreamAttributes([MarshalAs(UnmanagedType.BStr)] string bstrAttributesString);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x65)]
        public virtual extern short SetOnLiveInformationStatePackageChangedEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x66)]
        public virtual extern short SetPreset(short iPresetNumber, [MarshalAs(UnmanagedType.BStr)] string sPresetName);
        /// <summary>
        /// Has no output parameter. SetOnPresetListReceivedEventStatus (0x68) controls the event
        /// that goes with it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x67)]
        public virtual extern short GetPresetList();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x68)]
        public virtual extern short SetOnPresetListReceivedEventStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x69)]
        public virtual extern short SetOnSetPresetResponseReceivedEventStatus(short bEnable);
        /// <summary>
        /// Same six-short rectangle shape as the PTZ rectangle calls, but used for export.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6a)]
        public virtual extern short SetExportDigitalZoomRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom);
        /// <summary>
        /// Matches GetCurrentDisplayedImageAsBitmap except for the added second argument,
        /// bDigitalZoomAreaOnly. All the same ref-parameter rules apply.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6b)]
        public virtual extern short GetCurrentDisplayedImageAsBitmap2(short nImageColorFormat, short bDigitalZoomAreaOnly, [MarshalAs(UnmanagedType.Struct)] ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, ref short pnImageHeight, ref short pnImageStride);
        /// <summary>
        /// Each Show...Signal switch has a matching Clear...Signal call further down.
        /// ClearAllSignals clears every one of them at once.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6c)]
        public virtual extern short SetShowServerLostConnectionToCameraSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6d)]
        public virtual extern short SetShowServerDatabaseFailSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(110)]
        public virtual extern short SetShowLiveFeedStoppedSignalStatus(short bEnable);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x6f)]
        public virtual extern short SetShowServerRunningOutOfDiskSpaceSignalStatus(short bEnable);
        /// <summary>
        /// Takes no arguments and returns a short code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x70)]
        public virtual extern short ClearAllSignals();
        /// <summary>
        /// The per-signal clear calls take no arguments and each return a short code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x71)]
        public virtual extern short ClearMotionOccurredSignal();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x72)]
        public virtual extern short ClearEventOccurredSignal();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x73)]
        public virtual extern short ClearServerLostConnectionToCameraSignal();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x74)]
        public virtual extern short ClearServerDatabaseFailSignal();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x75)]
        public virtual extern short ClearLiveFeedStoppedSignal();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x76)]
        public virtual extern short ClearServerRunningOutOfDiskSpaceSignal();
        /// <summary>
        /// This is the last DispId, 0x77 or 119. It takes a configuration XML like
        /// ConnectUsingCameraConfigurationXml but no credentials.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x77)]
        public virtual extern short SetCameraConfigurationXml([MarshalAs(UnmanagedType.BStr)] string bstrCameraConfigurationXml);
    }
}
