/*
 * Hosts a COM ActiveX control inside Windows Forms. Each public method checks that the interface
 * pointer `ocx` has been obtained, then passes its arguments unchanged to the member of the same
 * name on `_DImageViewer` and returns that member's result, if any. AxHost drives the lifecycle:
 * the constructor hands the class id to the base, `AttachInterfaces` casts `GetOcx()` into `ocx`,
 * and `CreateSink` connects an `AxImageViewerEventMulticaster` to the control's
 * `_DImageViewerEvents` connection point, which `DetachSink` later disconnects. Events flow the
 * other way. Subscribers are stored in one private delegate field per event through synchronized
 * add and remove accessors, and the internal `RaiseOnon` methods invoke those fields.
 */
namespace AxVideoOS.RemoteViewer.ImageViewerActiveXSmartClient
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Runtime.CompilerServices;
    using VideoOS.RemoteViewer.ImageViewerActiveXSmartClient;

    /// <summary>
    /// `DefaultEvent` makes `onClick` the event the designer wires on double-click. The `Clsid`
    /// value here and the string passed to the base constructor name the same class id, so they
    /// must be kept identical.
    /// </summary>
    [DefaultEvent("onClick"), DesignTimeVisible(true), ClsidAttribute("{B86E5A61-3F0D-4EFD-A040-A68A301A1BFA}")]
    public class AxImageViewer : AxHost
    {
        /// <summary>
        /// Stays null until `AttachInterfaces` succeeds. Until then, and if that cast fails, every
        /// forwarding method in this class throws instead of calling the control.
        /// </summary>
        private VideoOS.RemoteViewer.ImageViewerActiveXSmartClient._DImageViewer ocx;
        /// <summary>
        /// Created in `CreateSink` with this wrapper as its argument. It is the object handed to
        /// the connection point, and it stays referenced here for as long as the connection lasts.
        /// </summary>
        private AxImageViewerEventMulticaster eventMulticaster;
        /// <summary>
        /// Set in `CreateSink` once the connection point accepts the sink. `DetachSink` calls
        /// `Disconnect` on it. It stays null if `CreateSink` failed before the assignment.
        /// </summary>
        private ConnectionPointCookie cookie;
        /// <summary>
        /// Each field from here on backs one public event. It holds the combined invocation list,
        /// or null when nothing is subscribed, and only the matching add/remove accessors and
        /// `RaiseOnon` method touch it.
        /// </summary>
        private _DImageViewerEvents_onSetPresetResponseReceivedEventHandler ononSetPresetResponseReceivedEvent;
        private _DImageViewerEvents_onPresetListReceivedEventHandler ononPresetListReceivedEvent;
        private _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler ononLiveInformationStatePackageChangedEvent;
        /// <summary>
        /// The right-click, grid-mask, connection-lost, double-click and click events use plain
        /// `EventHandler`, so their handlers receive an `EventArgs` instead of a control-specific
        /// event-argument type.
        /// </summary>
        private EventHandler ononRightClickEvent;
        private _DImageViewerEvents_onLiveImageDisplayedEventHandler ononLiveImageDisplayedEvent;
        private EventHandler ononGridMaskChangedEvent;
        private _DImageViewerEvents_onRecordedImageDisplayedEventHandler ononRecordedImageDisplayedEvent;
        private _DImageViewerEvents_onMiddleButtonClickEventHandler ononMiddleButtonClickEvent;
        private _DImageViewerEvents_onScrollWheelEventHandler ononScrollWheelEvent;
        private _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler ononMouseControlledPtzRectangleEvent;
        private _DImageViewerEvents_onMouseControlledPtzCenterEventHandler ononMouseControlledPtzCenterEvent;
        private _DImageViewerEvents_onAviInfoReceivedEventHandler ononAviInfoReceivedEvent;
        private _DImageViewerEvents_onAlarmsReceivedEventHandler ononAlarmsReceivedEvent;
        private _DImageViewerEvents_onExportCompletedEventHandler ononExportCompletedEvent;
        private EventHandler ononConnectionLostEvent;
        private _DImageViewerEvents_onConnectResponseReceivedEventHandler ononConnectResponseReceivedEvent;
        private _DImageViewerEvents_onImageReceivedEventHandler ononImageReceivedEvent;
        private EventHandler ononDoubleClickEvent;
        private EventHandler ononClickEvent;

        /// <summary>
        /// The AxHost base constructor only records the class id. The COM object is created later
        /// by AxHost, so `ocx` is still null when this constructor returns and no forwarding method
        /// can be called yet.
        /// </summary>
        public AxImageViewer() : base("B86E5A61-3F0D-4EFD-A040-A68A301A1BFA")
        {
            // Routes AxHost's about-box request to `AboutBox` below. That method is subject to the
            // same null check, so asking for the about box before the control exists throws.
            this.SetAboutBoxDelegate(new AxHost.AboutBoxDelegate(this.AboutBox));
        }

        /// <summary>
        /// The XML is passed as a plain string with no parsing or validation in this layer. The
        /// short result is whatever the control reports.
        /// </summary>
        public virtual short SetCameraConfigurationXml(string bstrCameraConfigurationXml)
        {
            // Every method in this class repeats this guard. A null `ocx` is reported as
            // `InvalidActiveXStateException`, carrying the method name and `MethodInvoke`, rather
            // than surfacing as a `NullReferenceException` on the next line.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetCameraConfigurationXml", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetCameraConfigurationXml(bstrCameraConfigurationXml);
        }

        /// <summary>
        /// Takes no arguments and returns the control's short result unchanged. It is the first of
        /// several `Clear...Signal` wrappers that each reach a separate control member.
        /// </summary>
        public virtual short ClearServerRunningOutOfDiskSpaceSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearServerRunningOutOfDiskSpaceSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearServerRunningOutOfDiskSpaceSignal();
        }

        /// <summary>
        /// Independent of the other `Clear...Signal` calls; calling one does not call any other
        /// wrapper in this class.
        /// </summary>
        public virtual short ClearLiveFeedStoppedSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearLiveFeedStoppedSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearLiveFeedStoppedSignal();
        }

        /// <summary>
        /// Forwards with no arguments. Any failure shows up only in the returned short, or as an
        /// exception from the COM call itself.
        /// </summary>
        public virtual short ClearServerDatabaseFailSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearServerDatabaseFailSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearServerDatabaseFailSignal();
        }

        /// <summary>
        /// Same shape as the neighbouring clear calls: a guard, then a single forwarded call with
        /// nothing cached on the .NET side.
        /// </summary>
        public virtual short ClearServerLostConnectionToCameraSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearServerLostConnectionToCameraSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearServerLostConnectionToCameraSignal();
        }

        /// <summary>
        /// No state is kept in the wrapper, so a cleared signal is not remembered here; repeated
        /// calls simply forward again.
        /// </summary>
        public virtual short ClearEventOccurredSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearEventOccurredSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearEventOccurredSignal();
        }

        /// <summary>
        /// Forwards to the control's member of the same name with no arguments.
        /// </summary>
        public virtual short ClearMotionOccurredSignal()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearMotionOccurredSignal", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearMotionOccurredSignal();
        }

        /// <summary>
        /// Makes one call to the control's `ClearAllSignals`. It does not loop over the individual
        /// `Clear...Signal` wrappers above, so overrides of those virtual methods in a subclass are
        /// not reached from here.
        /// </summary>
        public virtual short ClearAllSignals()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearAllSignals", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClearAllSignals();
        }

        /// <summary>
        /// `bEnable` is a 16-bit value passed through untouched. The wrapper does no bool mapping,
        /// so the caller must supply whatever numeric values the control expects for on and off.
        /// The same holds for every `short` flag parameter in this class.
        /// </summary>
        public virtual short SetShowServerRunningOutOfDiskSpaceSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowServerRunningOutOfDiskSpaceSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowServerRunningOutOfDiskSpaceSignalStatus(bEnable);
        }

        /// <summary>
        /// Forwards the flag as given. The wrapper keeps no copy of the setting, so there is no way
        /// to read it back through this class.
        /// </summary>
        public virtual short SetShowLiveFeedStoppedSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowLiveFeedStoppedSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowLiveFeedStoppedSignalStatus(bEnable);
        }

        /// <summary>
        /// Same flag pass-through as the other `SetShow...SignalStatus` methods. The returned short
        /// comes straight from the control.
        /// </summary>
        public virtual short SetShowServerDatabaseFailSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowServerDatabaseFailSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowServerDatabaseFailSignalStatus(bEnable);
        }

        /// <summary>
        /// Forwards one short flag. Nothing here ties this setting to
        /// `ClearServerLostConnectionToCameraSignal`; each is a separate call.
        /// </summary>
        public virtual short SetShowServerLostConnectionToCameraSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowServerLostConnectionToCameraSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowServerLostConnectionToCameraSignalStatus(bEnable);
        }

        /// <summary>
        /// All five ref parameters are read on entry and overwritten by whatever the control writes
        /// back, so callers must pass initialized variables. `pImageData` is typed as `object`, so
        /// its runtime type has to be checked before use. At this layer, the only difference from
        /// `GetCurrentDisplayedImageAsBitmap` is the extra `bDigitalZoomAreaOnly` argument.
        /// </summary>
        public virtual short GetCurrentDisplayedImageAsBitmap2(short nImageColorFormat, short bDigitalZoomAreaOnly, ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, ref short pnImageHeight, ref short pnImageStride)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetCurrentDisplayedImageAsBitmap2", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetCurrentDisplayedImageAsBitmap2(nImageColorFormat, bDigitalZoomAreaOnly, ref pImageData, ref pllImageMilliseconds, ref pnImageWidth, ref pnImageHeight, ref pnImageStride);
        }

        /// <summary>
        /// Takes a reference width and height, then left, top, right and bottom, forwarded in that
        /// order; `PtzRectangle` and `PtzRectangleAbsolute` use the same layout. Each value is a
        /// signed 16-bit number, so only -32768 to 32767 can be expressed. For example, a
        /// 40000-wide reference frame cannot be passed without an unchecked cast that turns it into
        /// -25536.
        /// </summary>
        public virtual short SetExportDigitalZoomRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetExportDigitalZoomRectangle", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetExportDigitalZoomRectangle(nRefWidth, nRefHeight, nLeft, nTop, nRight, nBottom);
        }

        /// <summary>
        /// Pairs by name with the `onSetPresetResponseReceived` event below, but the two are
        /// independent in this class. Subscribing to the event does not call this method, and
        /// calling it does not touch the subscriber list.
        /// </summary>
        public virtual short SetOnSetPresetResponseReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnSetPresetResponseReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnSetPresetResponseReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// Custom accessors replace the compiler's default field-like event.
        /// `MethodImplOptions.Synchronized` on an instance accessor locks this instance, so
        /// concurrent adds and removes cannot lose a handler to a race between reading and writing
        /// the field.
        /// </summary>
        public event _DImageViewerEvents_onSetPresetResponseReceivedEventHandler onSetPresetResponseReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // `Delegate.Combine` appends to the list. Starting from null, adding handler A
                // yields A, and then adding B yields A followed by B, which run in that order.
                // Adding the same handler twice makes it run twice.
                ononSetPresetResponseReceivedEvent = ((_DImageViewerEvents_onSetPresetResponseReceivedEventHandler) Delegate.Combine(ononSetPresetResponseReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // `Delegate.Remove` drops the last occurrence of the handler. Removing the only
                // handler leaves null, so the raise method skips the call. Removing a handler that
                // is not in the list leaves the field unchanged.
                ononSetPresetResponseReceivedEvent = ((_DImageViewerEvents_onSetPresetResponseReceivedEventHandler) Delegate.Remove(ononSetPresetResponseReceivedEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag for the preset-list notification. It has no effect on the .NET
        /// subscriber list of `onPresetListReceived`.
        /// </summary>
        public virtual short SetOnPresetListReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnPresetListReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnPresetListReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// Returns only a short result code. No list comes back through this call; the only other
        /// preset-list path in this class is the `onPresetListReceived` event.
        /// </summary>
        public virtual short GetPresetList()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetPresetList", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetPresetList();
        }

        /// <summary>
        /// Sends both the number and the name as given. Nothing checks here that the number is in
        /// range or that the name is non-empty.
        /// </summary>
        public virtual short SetPreset(short iPresetNumber, string sPresetName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetPreset", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetPreset(iPresetNumber, sPresetName);
        }

        /// <summary>
        /// Accessors follow the same locked combine/remove pattern. `RaiseOnonPresetListReceived`
        /// is the only reader of the backing field.
        /// </summary>
        public event _DImageViewerEvents_onPresetListReceivedEventHandler onPresetListReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononPresetListReceivedEvent = ((_DImageViewerEvents_onPresetListReceivedEventHandler) Delegate.Combine(ononPresetListReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononPresetListReceivedEvent = ((_DImageViewerEvents_onPresetListReceivedEventHandler) Delegate.Remove(ononPresetListReceivedEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag. The corresponding event is `onLiveInformationStatePackageChanged`,
        /// whose handlers are kept separately below.
        /// </summary>
        public virtual short SetOnLiveInformationStatePackageChangedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnLiveInformationStatePackageChangedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnLiveInformationStatePackageChangedEventStatus(bEnable);
        }

        /// <summary>
        /// The attribute string is forwarded as one opaque value; any splitting or interpretation
        /// of its parts happens in the control, not here.
        /// </summary>
        public virtual short SetVideoStreamAttributes(string bstrAttributesString)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetVideoStreamAttributes", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetVideoStreamAttributes(bstrAttributesString);
        }

        /// <summary>
        /// Backing field is read only by `RaiseOnonLiveInformationStatePackageChanged`. Add and
        /// remove take the same instance lock as every other event here.
        /// </summary>
        public event _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler onLiveInformationStatePackageChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononLiveInformationStatePackageChangedEvent = ((_DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler) Delegate.Combine(ononLiveInformationStatePackageChangedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononLiveInformationStatePackageChangedEvent = ((_DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler) Delegate.Remove(ononLiveInformationStatePackageChangedEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag for right-click notification; `onRightClick` further down holds the
        /// .NET handlers.
        /// </summary>
        public virtual short SetOnRightClickEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnRightClickEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnRightClickEventStatus(bEnable);
        }

        /// <summary>
        /// Same six-value layout as `PtzRectangle`: reference size first, then the rectangle edges.
        /// Only the control member called differs.
        /// </summary>
        public virtual short PtzRectangleAbsolute(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzRectangleAbsolute", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzRectangleAbsolute(nRefWidth, nRefHeight, nLeft, nTop, nRight, nBottom);
        }

        /// <summary>
        /// Mirror of `PtzRectangleAbsolute`: the same six values in the same order, but as ref
        /// parameters the control fills in. Values passed in may be overwritten on return.
        /// </summary>
        public virtual short GetPtzRectangleAbsolute(ref short pnRefWidth, ref short pnRefHeight, ref short pnLeft, ref short pnTop, ref short pnRight, ref short pnBottom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetPtzRectangleAbsolute", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetPtzRectangleAbsolute(ref pnRefWidth, ref pnRefHeight, ref pnLeft, ref pnTop, ref pnRight, ref pnBottom);
        }

        /// <summary>
        /// Forwards one short flag; no digital-zoom state is kept in the wrapper.
        /// </summary>
        public virtual short SetDigitalZoomEnabledStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetDigitalZoomEnabledStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetDigitalZoomEnabledStatus(bEnable);
        }

        /// <summary>
        /// Both factors are doubles passed straight through. This layer does no check for zero,
        /// negative or NaN values, so any such input reaches the control as is.
        /// </summary>
        public virtual short SetImageAspectRatioScaleFactor(double dWidthScaleFactor, double dHeightScaleFactor)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetImageAspectRatioScaleFactor", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetImageAspectRatioScaleFactor(dWidthScaleFactor, dHeightScaleFactor);
        }

        /// <summary>
        /// Forwards the flag. Any interaction with `SetImageAspectRatioScaleFactor` is handled
        /// inside the control, since the wrapper stores neither value.
        /// </summary>
        public virtual short SetMaintainImageAspectRatioStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetMaintainImageAspectRatioStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetMaintainImageAspectRatioStatus(bEnable);
        }

        /// <summary>
        /// Same out-parameter pattern as `GetCurrentDisplayedImageAsBitmap2`, without the
        /// digital-zoom argument. `pllImageMilliseconds` is a 64-bit `long`, while
        /// `GetCurrentImageTimestamp` returns a `double`.
        /// </summary>
        public virtual short GetCurrentDisplayedImageAsBitmap(short nImageColorFormat, ref object pImageData, ref long pllImageMilliseconds, ref short pnImageWidth, ref short pnImageHeight, ref short pnImageStride)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetCurrentDisplayedImageAsBitmap", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetCurrentDisplayedImageAsBitmap(nImageColorFormat, ref pImageData, ref pllImageMilliseconds, ref pnImageWidth, ref pnImageHeight, ref pnImageStride);
        }

        /// <summary>
        /// Forwards the flag for the live-image notification, whose handlers live in the
        /// `onLiveImageDisplayed` event below.
        /// </summary>
        public virtual short SetOnLiveImageDisplayedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnLiveImageDisplayedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnLiveImageDisplayedEventStatus(bEnable);
        }

        /// <summary>
        /// Handlers receive the control-specific `_DImageViewerEvents_onLiveImageDisplayedEvent`
        /// argument, passed through unchanged by `RaiseOnonLiveImageDisplayed`.
        /// </summary>
        public event _DImageViewerEvents_onLiveImageDisplayedEventHandler onLiveImageDisplayed
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononLiveImageDisplayedEvent = ((_DImageViewerEvents_onLiveImageDisplayedEventHandler) Delegate.Combine(ononLiveImageDisplayedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononLiveImageDisplayedEvent = ((_DImageViewerEvents_onLiveImageDisplayedEventHandler) Delegate.Remove(ononLiveImageDisplayedEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag. The wrapper's own painting is AxHost's, so the control alone acts on
        /// this value.
        /// </summary>
        public virtual short SetDisplayUpdateStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetDisplayUpdateStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetDisplayUpdateStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged; pairs with `ClearEventOccurredSignal` only by name.
        /// </summary>
        public virtual short SetShowEventOccurredSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowEventOccurredSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowEventOccurredSignalStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged; pairs with `ClearMotionOccurredSignal` only by
        /// name.
        /// </summary>
        public virtual short SetShowMotionOccurredSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowMotionOccurredSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowMotionOccurredSignalStatus(bEnable);
        }

        /// <summary>
        /// Forwards size, mask and the auto-disable flag in that order. No relation between the
        /// length of `strMask` and `nWidth` × `nHeight` is checked here.
        /// </summary>
        public virtual short SetImageOverlay(short nWidth, short nHeight, string strMask, short bAutoDisableOnNavigation)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetImageOverlay", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetImageOverlay(nWidth, nHeight, strMask, bAutoDisableOnNavigation);
        }

        /// <summary>
        /// Forwards the flag. It is a separate call from `SetImageOverlay`, so setting the overlay
        /// content and switching its display are two round trips.
        /// </summary>
        public virtual short SetShowImageOverlayStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowImageOverlayStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowImageOverlayStatus(bEnable);
        }

        /// <summary>
        /// Forwards the flag for grid-mask change notification; `onGridMaskChanged` holds the
        /// handlers.
        /// </summary>
        public virtual short SetOnGridMaskChangedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnGridMaskChangedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnGridMaskChangedEventStatus(bEnable);
        }

        /// <summary>
        /// Plain `EventHandler` event, so handlers get an `EventArgs` and must call `GetGridMask`
        /// themselves to see the new mask.
        /// </summary>
        public event EventHandler onGridMaskChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononGridMaskChangedEvent = ((EventHandler) Delegate.Combine(ononGridMaskChangedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononGridMaskChangedEvent = ((EventHandler) Delegate.Remove(ononGridMaskChangedEvent, value));
            }
        }

        /// <summary>
        /// The parameter is named `bSelect` rather than `bEnable` but is forwarded the same way, as
        /// a raw short.
        /// </summary>
        public virtual short SetMouseControlledGridMaskSelectionSelectStatus(short bSelect)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetMouseControlledGridMaskSelectionSelectStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetMouseControlledGridMaskSelectionSelectStatus(bSelect);
        }

        /// <summary>
        /// No arguments. The wrapper does not compute the inversion; it forwards the request and
        /// returns the control's short result.
        /// </summary>
        public virtual short InvertGridMask()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InvertGridMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InvertGridMask();
        }

        /// <summary>
        /// Returns the mask as a string from the control. Because `SetGridMask` takes the same
        /// type, a value read here can be handed back unchanged through this layer.
        /// </summary>
        public virtual string GetGridMask()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetGridMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetGridMask();
        }

        /// <summary>
        /// The mask string is forwarded without length or content checks.
        /// </summary>
        public virtual short SetGridMask(string strMask)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetGridMask", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetGridMask(strMask);
        }

        /// <summary>
        /// Forwards the flag for mouse-driven grid selection;
        /// `SetMouseControlledGridMaskSelectionSelectStatus` is a separate call.
        /// </summary>
        public virtual short SetAllowMouseControlledGridMaskSelectionStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetAllowMouseControlledGridMaskSelectionStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetAllowMouseControlledGridMaskSelectionStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetShowGridLinesStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowGridLinesStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowGridLinesStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged; independent of `SetShowGridLinesStatus` at this
        /// layer.
        /// </summary>
        public virtual short SetShowGridStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowGridStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowGridStatus(bEnable);
        }

        /// <summary>
        /// Width and height are fetched by two separate calls, so reading both is two round trips
        /// and not a single atomic snapshot.
        /// </summary>
        public virtual short GetGridSizeHeight()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetGridSizeHeight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetGridSizeHeight();
        }

        /// <summary>
        /// Companion to `GetGridSizeHeight`; returns the control's short value as is.
        /// </summary>
        public virtual short GetGridSizeWidth()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetGridSizeWidth", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetGridSizeWidth();
        }

        /// <summary>
        /// Both sizes are signed 16-bit values forwarded without checks. Zero or negative sizes
        /// reach the control unchanged.
        /// </summary>
        public virtual short SetGridSize(short nWidth, short nHeight)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetGridSize", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetGridSize(nWidth, nHeight);
        }

        /// <summary>
        /// Plain `EventHandler` event backed by `ononRightClickEvent`. Handlers run only after the
        /// sink connection from `CreateSink` exists and the raise method is reached.
        /// </summary>
        public event EventHandler onRightClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononRightClickEvent = ((EventHandler) Delegate.Combine(ononRightClickEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononRightClickEvent = ((EventHandler) Delegate.Remove(ononRightClickEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag for recorded-image notification; `onRecordedImageDisplayed` holds the
        /// handlers.
        /// </summary>
        public virtual short SetOnRecordedImageDisplayedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnRecordedImageDisplayedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnRecordedImageDisplayedEventStatus(bEnable);
        }

        /// <summary>
        /// Handlers receive `_DImageViewerEvents_onRecordedImageDisplayedEvent`, passed through
        /// unchanged by the matching raise method.
        /// </summary>
        public event _DImageViewerEvents_onRecordedImageDisplayedEventHandler onRecordedImageDisplayed
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononRecordedImageDisplayedEvent = ((_DImageViewerEvents_onRecordedImageDisplayedEventHandler) Delegate.Combine(ononRecordedImageDisplayedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononRecordedImageDisplayedEvent = ((_DImageViewerEvents_onRecordedImageDisplayedEventHandler) Delegate.Remove(ononRecordedImageDisplayedEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag for middle-button notification.
        /// </summary>
        public virtual short SetOnMiddleButtonClickEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnMiddleButtonClickEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnMiddleButtonClickEventStatus(bEnable);
        }

        /// <summary>
        /// Backing field `ononMiddleButtonClickEvent` is read only by `RaiseOnonMiddleButtonClick`.
        /// </summary>
        public event _DImageViewerEvents_onMiddleButtonClickEventHandler onMiddleButtonClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononMiddleButtonClickEvent = ((_DImageViewerEvents_onMiddleButtonClickEventHandler) Delegate.Combine(ononMiddleButtonClickEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononMiddleButtonClickEvent = ((_DImageViewerEvents_onMiddleButtonClickEventHandler) Delegate.Remove(ononMiddleButtonClickEvent, value));
            }
        }

        /// <summary>
        /// Forwards the flag for scroll-wheel notification.
        /// </summary>
        public virtual short SetOnScrollWheelEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnScrollWheelEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnScrollWheelEventStatus(bEnable);
        }

        /// <summary>
        /// Handlers receive the control-specific scroll-wheel argument type. The add/remove lock is
        /// the same instance lock used by every event here.
        /// </summary>
        public event _DImageViewerEvents_onScrollWheelEventHandler onScrollWheel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononScrollWheelEvent = ((_DImageViewerEvents_onScrollWheelEventHandler) Delegate.Combine(ononScrollWheelEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononScrollWheelEvent = ((_DImageViewerEvents_onScrollWheelEventHandler) Delegate.Remove(ononScrollWheelEvent, value));
            }
        }

        /// <summary>
        /// Returns the current mode as a raw short. `SetIpixSplitMode` takes the same type, so a
        /// value read here can be restored later through this layer.
        /// </summary>
        public virtual short GetIpixSplitMode()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetIpixSplitMode", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpixSplitMode();
        }

        /// <summary>
        /// The parameter is named `bEnabled`, with a trailing d, but is forwarded like every other
        /// short flag.
        /// </summary>
        public virtual short SetSendMouseControlledPtzCommandsToServerStatus(short bEnabled)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetSendMouseControlledPtzCommandsToServerStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetSendMouseControlledPtzCommandsToServerStatus(bEnabled);
        }

        /// <summary>
        /// This single status call sits beside two events, `onMouseControlledPtzRectangle` and
        /// `onMouseControlledPtzCenter`; this class has no separate status method for each.
        /// </summary>
        public virtual short SetOnMouseControlledPtzEventStatus(short bEnabled)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnMouseControlledPtzEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnMouseControlledPtzEventStatus(bEnabled);
        }

        /// <summary>
        /// Handlers receive the rectangle-specific argument type. It is one of the two events
        /// grouped under `SetOnMouseControlledPtzEventStatus`.
        /// </summary>
        public event _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler onMouseControlledPtzRectangle
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononMouseControlledPtzRectangleEvent = ((_DImageViewerEvents_onMouseControlledPtzRectangleEventHandler) Delegate.Combine(ononMouseControlledPtzRectangleEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononMouseControlledPtzRectangleEvent = ((_DImageViewerEvents_onMouseControlledPtzRectangleEventHandler) Delegate.Remove(ononMouseControlledPtzRectangleEvent, value));
            }
        }

        /// <summary>
        /// Handlers receive the center-specific argument type; the backing field is
        /// `ononMouseControlledPtzCenterEvent`.
        /// </summary>
        public event _DImageViewerEvents_onMouseControlledPtzCenterEventHandler onMouseControlledPtzCenter
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononMouseControlledPtzCenterEvent = ((_DImageViewerEvents_onMouseControlledPtzCenterEventHandler) Delegate.Combine(ononMouseControlledPtzCenterEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononMouseControlledPtzCenterEvent = ((_DImageViewerEvents_onMouseControlledPtzCenterEventHandler) Delegate.Remove(ononMouseControlledPtzCenterEvent, value));
            }
        }

        /// <summary>
        /// One of two connect entry points in this class; the other is `Connect`. Credentials and
        /// XML are passed as plain strings with no processing in the wrapper.
        /// </summary>
        public virtual short ConnectUsingCameraConfigurationXml(string bstrUsername, string bstrPassword, string bstrCameraConfigurationXml)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ConnectUsingCameraConfigurationXml", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ConnectUsingCameraConfigurationXml(bstrUsername, bstrPassword, bstrCameraConfigurationXml);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetImageSmoothingStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetImageSmoothingStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetImageSmoothingStatus(bEnable);
        }

        /// <summary>
        /// Takes a flag plus a setup string, forwarded in that order. The string type matches what
        /// `ShowJoystickSetupDialog` returns.
        /// </summary>
        public virtual short SetAllowJoystickControlledPtzStatus(short bEnable, string bstrXmlSetup)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetAllowJoystickControlledPtzStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetAllowJoystickControlledPtzStatus(bEnable, bstrXmlSetup);
        }

        /// <summary>
        /// Passes a setup string in and returns the control's string result. The wrapper does not
        /// compare or store either value.
        /// </summary>
        public virtual string ShowJoystickSetupDialog(string bstrXmlSetup)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ShowJoystickSetupDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ShowJoystickSetupDialog(bstrXmlSetup);
        }

        /// <summary>
        /// Returns a `double`, unlike the `long` millisecond value from the bitmap methods. Callers
        /// mixing the two must convert explicitly.
        /// </summary>
        public virtual double GetCurrentImageTimestamp()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetCurrentImageTimestamp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetCurrentImageTimestamp();
        }

        /// <summary>
        /// Path and file name are forwarded as two separate strings. No joining, validation or
        /// existence check of the folder happens here.
        /// </summary>
        public virtual short SaveCurrentImage(string bstrPath, string bstrFilename)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SaveCurrentImage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SaveCurrentImage(bstrPath, bstrFilename);
        }

        /// <summary>
        /// Same six-value layout as `PtzRectangleAbsolute`. The two differ only in which control
        /// member receives the values.
        /// </summary>
        public virtual short PtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzRectangle", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzRectangle(nRefWidth, nRefHeight, nLeft, nTop, nRight, nBottom);
        }

        /// <summary>
        /// Five shorts: reference width and height, center X and Y, then zoom, forwarded in that
        /// order. Each is limited to the signed 16-bit range.
        /// </summary>
        public virtual short PtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzCenter", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzCenter(nRefWidth, nRefHeight, nCenterX, nCenterY, nZoom);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetAllowMouseControlledPtzStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetAllowMouseControlledPtzStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetAllowMouseControlledPtzStatus(bEnable);
        }

        /// <summary>
        /// The view index comes first, then pan, tilt and zoom as floats. Reading a full viewpoint
        /// back takes three separate getter calls below.
        /// </summary>
        public virtual short SetIpixViewpoint(short nSpiltModeViewIndex, float fPan, float fTilt, float fZoom)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetIpixViewpoint", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetIpixViewpoint(nSpiltModeViewIndex, fPan, fTilt, fZoom);
        }

        /// <summary>
        /// Returns one float component for the given view index. No index range check is made in
        /// the wrapper.
        /// </summary>
        public virtual float GetIpixViewpointZoom(short nSpiltModeViewIndex)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetIpixViewpointZoom", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpixViewpointZoom(nSpiltModeViewIndex);
        }

        /// <summary>
        /// Same shape as `GetIpixViewpointZoom`, returning the tilt component.
        /// </summary>
        public virtual float GetIpixViewpointTilt(short nSpiltModeViewIndex)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetIpixViewpointTilt", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpixViewpointTilt(nSpiltModeViewIndex);
        }

        /// <summary>
        /// The parameter name differs from the zoom and tilt getters, but it is forwarded in the
        /// same position with the same type.
        /// </summary>
        public virtual float GetIpixViewpointPan(short nSplitViewIndex)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetIpixViewpointPan", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpixViewpointPan(nSplitViewIndex);
        }

        /// <summary>
        /// Forwards the mode as a raw short; `GetIpixSplitMode` reads it back.
        /// </summary>
        public virtual short SetIpixSplitMode(short nSplitMode)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetIpixSplitMode", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetIpixSplitMode(nSplitMode);
        }

        /// <summary>
        /// Forwards a single short. Any valid range is enforced, if at all, by the control.
        /// </summary>
        public virtual short SetImageQuality(short nImageQuality)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetImageQuality", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetImageQuality(nImageQuality);
        }

        /// <summary>
        /// Forwards an id and replacement text; the wrapper keeps no table of ids or strings.
        /// </summary>
        public virtual short ReplaceTextString(short nTextId, string bstrTextString)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ReplaceTextString", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReplaceTextString(nTextId, bstrTextString);
        }

        /// <summary>
        /// Forwards the flag for alarm notification; `onAlarmsReceived` holds the handlers.
        /// </summary>
        public virtual short SetOnAlarmsReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnAlarmsReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnAlarmsReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged; the wrapper itself never reconnects.
        /// </summary>
        public virtual short SetAutoReconnectStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetAutoReconnectStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetAutoReconnectStatus(bEnable);
        }

        /// <summary>
        /// Takes a time point and a span as doubles and a count as a short. The call returns only a
        /// short code; alarm data reaches .NET code in this class only through `onAlarmsReceived`.
        /// </summary>
        public virtual short GetAlarmsAround(double nMilliseconds, short nNumAlarms, double nMilliSpan)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetAlarmsAround", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAlarmsAround(nMilliseconds, nNumAlarms, nMilliSpan);
        }

        /// <summary>
        /// The output name is forwarded as a plain string.
        /// </summary>
        public virtual short TriggerOutput(string bstrOutputName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("TriggerOutput", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TriggerOutput(bstrOutputName);
        }

        /// <summary>
        /// Selects by name, while `SetPreset` takes both a number and a name. This wrapper does not
        /// map between the two.
        /// </summary>
        public virtual short PtzPreset(string bstrPresetName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzPreset", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzPreset(bstrPresetName);
        }

        /// <summary>
        /// Backing field `ononAlarmsReceivedEvent` is invoked by `RaiseOnonAlarmsReceived` with the
        /// sender and arguments it is given.
        /// </summary>
        public event _DImageViewerEvents_onAlarmsReceivedEventHandler onAlarmsReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononAlarmsReceivedEvent = ((_DImageViewerEvents_onAlarmsReceivedEventHandler) Delegate.Combine(ononAlarmsReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononAlarmsReceivedEvent = ((_DImageViewerEvents_onAlarmsReceivedEventHandler) Delegate.Remove(ononAlarmsReceivedEvent, value));
            }
        }

        /// <summary>
        /// The directional and zoom calls from here to `PtzLeft` take no arguments, so step size
        /// and speed are not set through this wrapper.
        /// </summary>
        public virtual short PtzZoomOut()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzZoomOut", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzZoomOut();
        }

        /// <summary>
        /// No-argument forward; the short result is returned as is.
        /// </summary>
        public virtual short PtzZoomIn()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzZoomIn", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzZoomIn();
        }

        /// <summary>
        /// No-argument forward with the standard null guard.
        /// </summary>
        public virtual short PtzHome()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzHome", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzHome();
        }

        /// <summary>
        /// One of four diagonal moves, each forwarded as its own control call.
        /// </summary>
        public virtual short PtzDownRight()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzDownRight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzDownRight();
        }

        /// <summary>
        /// No-argument diagonal forward.
        /// </summary>
        public virtual short PtzUpRight()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzUpRight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzUpRight();
        }

        /// <summary>
        /// No-argument diagonal forward.
        /// </summary>
        public virtual short PtzDownLeft()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzDownLeft", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzDownLeft();
        }

        /// <summary>
        /// No-argument diagonal forward.
        /// </summary>
        public virtual short PtzUpLeft()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzUpLeft", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzUpLeft();
        }

        /// <summary>
        /// One of four straight moves, each a separate control call.
        /// </summary>
        public virtual short PtzDown()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzDown", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzDown();
        }

        /// <summary>
        /// No-argument straight forward.
        /// </summary>
        public virtual short PtzUp()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzUp", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzUp();
        }

        /// <summary>
        /// No-argument straight forward.
        /// </summary>
        public virtual short PtzRight()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzRight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzRight();
        }

        /// <summary>
        /// No-argument straight forward.
        /// </summary>
        public virtual short PtzLeft()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PtzLeft", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PtzLeft();
        }

        /// <summary>
        /// Start and stop are doubles in milliseconds by parameter name. No start-before-stop check
        /// is made here, and the call returns only a short code.
        /// </summary>
        public virtual short GetAviInfo(double nStartMilliseconds, double nStopMilliseconds)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetAviInfo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAviInfo(nStartMilliseconds, nStopMilliseconds);
        }

        /// <summary>
        /// Forwards the flag for the `onAviInfoReceived` notification.
        /// </summary>
        public virtual short SetOnAviInfoReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnAviInfoReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnAviInfoReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// Handlers receive `_DImageViewerEvents_onAviInfoReceivedEvent`. This is the only way this
        /// class surfaces information requested by `GetAviInfo`.
        /// </summary>
        public event _DImageViewerEvents_onAviInfoReceivedEventHandler onAviInfoReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononAviInfoReceivedEvent = ((_DImageViewerEvents_onAviInfoReceivedEventHandler) Delegate.Combine(ononAviInfoReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononAviInfoReceivedEvent = ((_DImageViewerEvents_onAviInfoReceivedEventHandler) Delegate.Remove(ononAviInfoReceivedEvent, value));
            }
        }

        /// <summary>
        /// Returns the control's string as is, with no caching. A later export may change it.
        /// </summary>
        public virtual string GetExportError()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetExportError", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetExportError();
        }

        /// <summary>
        /// Same start/stop double pair as `GetAviInfo`; returns only a short code.
        /// </summary>
        public virtual short GetAlarms(double nStartMilliseconds, double nStopMilliseconds)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetAlarms", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAlarms(nStartMilliseconds, nStopMilliseconds);
        }

        /// <summary>
        /// Forwards the time range, output path and timestamp flag. No path check happens in the
        /// wrapper.
        /// </summary>
        public virtual short ExportJpeg(double nStartTime, double nEndTime, string sOutPath, short bIncludeTimeStamp)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ExportJpeg", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ExportJpeg(nStartTime, nEndTime, sOutPath, bIncludeTimeStamp);
        }

        /// <summary>
        /// Returns nothing, so the only failure this layer can show is an exception from the guard
        /// or from the COM call.
        /// </summary>
        public virtual void SetAviFormat(short iWidth, short iHeight, short iDepth)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetAviFormat", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetAviFormat(iWidth, iHeight, iDepth);
        }

        /// <summary>
        /// Index `i` is a short passed through with no bounds check against
        /// `GetRelevantCodecsCount`.
        /// </summary>
        public virtual string GetRelevantCodecName(short i)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetRelevantCodecName", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetRelevantCodecName(i);
        }

        /// <summary>
        /// Count of relevant codecs as a short. It is a separate list from the one described by
        /// `GetCodecCount` and `GetCodecName`.
        /// </summary>
        public virtual short GetRelevantCodecsCount()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetRelevantCodecsCount", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetRelevantCodecsCount();
        }

        /// <summary>
        /// Seven arguments forwarded in order. The codec name is a string of the same type that
        /// `GetCodecName` and `GetRelevantCodecName` return, and the frame rate is limited to the
        /// signed 16-bit range.
        /// </summary>
        public virtual short ExportAvi(double nStartTime, double nEndTime, string bstrPath, string bstrFilename, string bstrCodecName, short nFrameRate, short bIncludeTimeStamp)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ExportAvi", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ExportAvi(nStartTime, nEndTime, bstrPath, bstrFilename, bstrCodecName, nFrameRate, bIncludeTimeStamp);
        }

        /// <summary>
        /// Forwards the flag for the `onExportCompleted` notification.
        /// </summary>
        public virtual short SetOnExportCompletedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnExportCompletedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnExportCompletedEventStatus(bEnable);
        }

        /// <summary>
        /// The index is forwarded without a bounds check against `GetCodecCount`.
        /// </summary>
        public virtual string GetCodecName(short nCodecIndex)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetCodecName", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetCodecName(nCodecIndex);
        }

        /// <summary>
        /// Returns the count as a short straight from the control.
        /// </summary>
        public virtual short GetCodecCount()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetCodecCount", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetCodecCount();
        }

        /// <summary>
        /// Forwards the flag for connection-lost notification; `onConnectionLost` holds the
        /// handlers.
        /// </summary>
        public virtual short SetOnConnectionLostEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnConnectionLostEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnConnectionLostEventStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetShowNoRecordedImageSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowNoRecordedImageSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowNoRecordedImageSignalStatus(bEnable);
        }

        /// <summary>
        /// No-argument forward; pairs by name with `LiveStart`, but the wrapper tracks no live
        /// state between them.
        /// </summary>
        public virtual short LiveStop()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LiveStop", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LiveStop();
        }

        /// <summary>
        /// No-argument forward; the short result is returned as is.
        /// </summary>
        public virtual short LiveStart()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LiveStart", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LiveStart();
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetSelectedStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetSelectedStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetSelectedStatus(bEnable);
        }

        /// <summary>
        /// Forwards the flag for the `onConnectResponseReceived` notification.
        /// </summary>
        public virtual short SetOnConnectResponseReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnConnectResponseReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnConnectResponseReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetShowNewImageSignalStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowNewImageSignalStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowNewImageSignalStatus(bEnable);
        }

        /// <summary>
        /// One short flag, forwarded unchanged.
        /// </summary>
        public virtual short SetShowFrameRateStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowFrameRateStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowFrameRateStatus(bEnable);
        }

        /// <summary>
        /// Takes four flags: the master flag, then camera name, timestamp and live indicator. They
        /// are forwarded in that exact order, so swapping arguments silently changes which item is
        /// affected.
        /// </summary>
        public virtual short SetShowImageHeaderStatus(short bEnable, short bDisplayCameraName, short bDisplayImageTimestamp, short bDisplayLiveIndicator)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetShowImageHeaderStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetShowImageHeaderStatus(bEnable, bDisplayCameraName, bDisplayImageTimestamp, bDisplayLiveIndicator);
        }

        /// <summary>
        /// Returns nothing. After this, `ocx` is still set, so later calls still pass the guard and
        /// reach the control.
        /// </summary>
        public virtual void Close()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Close", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Close();
        }

        /// <summary>
        /// Forwards the flag for the `onImageReceived` notification.
        /// </summary>
        public virtual short SetOnImageReceivedEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnImageReceivedEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnImageReceivedEventStatus(bEnable);
        }

        /// <summary>
        /// Forwards the flag for the `onDoubleClick` notification.
        /// </summary>
        public virtual short SetOnDoubleClickEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnDoubleClickEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnDoubleClickEventStatus(bEnable);
        }

        /// <summary>
        /// Forwards the flag for the `onClick` notification, which is also the designer's default
        /// event.
        /// </summary>
        public virtual short SetOnClickEventStatus(short bEnable)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetOnClickEventStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetOnClickEventStatus(bEnable);
        }

        /// <summary>
        /// Together with `Begin`, `Next`, `Previous`, `NextSequence` and `PreviousSequence`, this
        /// forms a set of no-argument navigation forwards, each returning the control's short
        /// result.
        /// </summary>
        public virtual short End()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("End", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.End();
        }

        /// <summary>
        /// No-argument navigation forward.
        /// </summary>
        public virtual short Begin()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Begin", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Begin();
        }

        /// <summary>
        /// No-argument navigation forward.
        /// </summary>
        public virtual short PreviousSequence()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("PreviousSequence", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PreviousSequence();
        }

        /// <summary>
        /// No-argument navigation forward.
        /// </summary>
        public virtual short NextSequence()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("NextSequence", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.NextSequence();
        }

        /// <summary>
        /// No-argument navigation forward.
        /// </summary>
        public virtual short Previous()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Previous", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Previous();
        }

        /// <summary>
        /// No-argument navigation forward.
        /// </summary>
        public virtual short Next()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Next", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Next();
        }

        /// <summary>
        /// Returns the control's error text as is. The wrapper does not tie it to a particular
        /// `Connect` call.
        /// </summary>
        public virtual string GetConnectError()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetConnectError", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetConnectError();
        }

        /// <summary>
        /// The target time is a double forwarded unchanged; range handling belongs to the control.
        /// </summary>
        public virtual short GoTo(double nImageMilliseconds)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GoTo", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GoTo(nImageMilliseconds);
        }

        /// <summary>
        /// Returns a raw short status. The wrapper defines no constants for its values.
        /// </summary>
        public virtual short GetConnectionStatus()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetConnectionStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetConnectionStatus();
        }

        /// <summary>
        /// Returns nothing and leaves `ocx` set, so later calls still pass the guard.
        /// </summary>
        public virtual void Disconnect()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Disconnect", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Disconnect();
        }

        /// <summary>
        /// Credentials, host and camera name are strings, and the port is a signed short. Ports
        /// above 32767 need an unchecked cast; for example, 50000 becomes -15536 before it is
        /// forwarded.
        /// </summary>
        public virtual short Connect(string bstrUsername, string bstrPassword, string bstrEngineHostname, short nEnginePort, string bstrCameraName)
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Connect", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Connect(bstrUsername, bstrPassword, bstrEngineHostname, nEnginePort, bstrCameraName);
        }

        /// <summary>
        /// No-argument forward. The wrapper does not enforce calling it before `Connect`.
        /// </summary>
        public virtual short Init()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Init", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Init();
        }

        /// <summary>
        /// Backing field `ononExportCompletedEvent` is invoked by `RaiseOnonExportCompleted`.
        /// </summary>
        public event _DImageViewerEvents_onExportCompletedEventHandler onExportCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononExportCompletedEvent = ((_DImageViewerEvents_onExportCompletedEventHandler) Delegate.Combine(ononExportCompletedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononExportCompletedEvent = ((_DImageViewerEvents_onExportCompletedEventHandler) Delegate.Remove(ononExportCompletedEvent, value));
            }
        }

        /// <summary>
        /// Plain `EventHandler` event. Handlers get no detail beyond `EventArgs`, and
        /// `GetConnectError` is a separate call.
        /// </summary>
        public event EventHandler onConnectionLost
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononConnectionLostEvent = ((EventHandler) Delegate.Combine(ononConnectionLostEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononConnectionLostEvent = ((EventHandler) Delegate.Remove(ononConnectionLostEvent, value));
            }
        }

        /// <summary>
        /// Handlers receive `_DImageViewerEvents_onConnectResponseReceivedEvent`, passed through
        /// unchanged.
        /// </summary>
        public event _DImageViewerEvents_onConnectResponseReceivedEventHandler onConnectResponseReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononConnectResponseReceivedEvent = ((_DImageViewerEvents_onConnectResponseReceivedEventHandler) Delegate.Combine(ononConnectResponseReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononConnectResponseReceivedEvent = ((_DImageViewerEvents_onConnectResponseReceivedEventHandler) Delegate.Remove(ononConnectResponseReceivedEvent, value));
            }
        }

        /// <summary>
        /// Backing field `ononImageReceivedEvent` is read only by `RaiseOnonImageReceived`.
        /// </summary>
        public event _DImageViewerEvents_onImageReceivedEventHandler onImageReceived
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononImageReceivedEvent = ((_DImageViewerEvents_onImageReceivedEventHandler) Delegate.Combine(ononImageReceivedEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononImageReceivedEvent = ((_DImageViewerEvents_onImageReceivedEventHandler) Delegate.Remove(ononImageReceivedEvent, value));
            }
        }

        /// <summary>
        /// Plain `EventHandler` event, kept separate from the base `Control.DoubleClick` event.
        /// </summary>
        public event EventHandler onDoubleClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononDoubleClickEvent = ((EventHandler) Delegate.Combine(ononDoubleClickEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononDoubleClickEvent = ((EventHandler) Delegate.Remove(ononDoubleClickEvent, value));
            }
        }

        /// <summary>
        /// This is the method registered with `SetAboutBoxDelegate` in the constructor. It is
        /// virtual, so an override also changes what AxHost's about-box request does.
        /// </summary>
        public virtual void AboutBox()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }

        /// <summary>
        /// Named by `DefaultEvent` on the class. It is a separate event from the base
        /// `Control.Click`.
        /// </summary>
        public event EventHandler onClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                ononClickEvent = ((EventHandler) Delegate.Combine(ononClickEvent, value));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                ononClickEvent = ((EventHandler) Delegate.Remove(ononClickEvent, value));
            }
        }

        /// <summary>
        /// AxHost calls this after `AttachInterfaces`, and the order matters: the cookie is built
        /// from `this.ocx`, so it needs the pointer set there. Any exception is caught and dropped.
        /// The forwarding methods then still work, but no control events reach the `RaiseOnon`
        /// methods through this connection.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The sink must exist before the cookie, because the cookie's constructor takes it
                // as the object to connect.
                this.eventMulticaster = new AxImageViewerEventMulticaster(this);
                // `typeof(_DImageViewerEvents)` selects which connection point on the control the
                // sink is attached to.
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(VideoOS.RemoteViewer.ImageViewerActiveXSmartClient._DImageViewerEvents));
            }
            catch (Exception exception)
            {
            }
        }

        /// <summary>
        /// Undoes `CreateSink`. If the cookie was never assigned, the call on a null field throws,
        /// and the exception is caught here as well.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // After `Disconnect`, the field still refers to the cookie; it is not cleared.
                this.cookie.Disconnect();
            }
            catch (Exception exception)
            {
            }
        }

        /// <summary>
        /// AxHost calls this once the COM object exists. `GetOcx()` returns it as an `object`, and
        /// the cast to `_DImageViewer` either succeeds or throws.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // On a failed cast, the exception is caught below, `ocx` stays null, and every
                // forwarding method throws `InvalidActiveXStateException` from then on.
                this.ocx = ((VideoOS.RemoteViewer.ImageViewerActiveXSmartClient._DImageViewer)(this.GetOcx()));
            }
            catch (Exception exception)
            {
            }
        }

        /// <summary>
        /// Passes `sender` and `e` to the subscribers unchanged. With no subscribers the field is
        /// null and the call is skipped. Being internal, it can be called only from within this
        /// assembly.
        /// </summary>
        internal void RaiseOnonSetPresetResponseReceived(object sender, _DImageViewerEvents_onSetPresetResponseReceivedEvent e)
        {
            if ((this.ononSetPresetResponseReceivedEvent != null))
            {
                this.ononSetPresetResponseReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same null-checked invoke, for the preset-list event.
        /// </summary>
        internal void RaiseOnonPresetListReceived(object sender, _DImageViewerEvents_onPresetListReceivedEvent e)
        {
            if ((this.ononPresetListReceivedEvent != null))
            {
                this.ononPresetListReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the live-information arguments as received.
        /// </summary>
        internal void RaiseOnonLiveInformationStatePackageChanged(object sender, _DImageViewerEvents_onLiveInformationStatePackageChangedEvent e)
        {
            if ((this.ononLiveInformationStatePackageChangedEvent != null))
            {
                this.ononLiveInformationStatePackageChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes a plain `EventArgs` through to the `onRightClick` subscribers.
        /// </summary>
        internal void RaiseOnonRightClick(object sender, EventArgs e)
        {
            if ((this.ononRightClickEvent != null))
            {
                this.ononRightClickEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the live-image arguments as received.
        /// </summary>
        internal void RaiseOnonLiveImageDisplayed(object sender, _DImageViewerEvents_onLiveImageDisplayedEvent e)
        {
            if ((this.ononLiveImageDisplayedEvent != null))
            {
                this.ononLiveImageDisplayedEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes a plain `EventArgs` through to the `onGridMaskChanged` subscribers.
        /// </summary>
        internal void RaiseOnonGridMaskChanged(object sender, EventArgs e)
        {
            if ((this.ononGridMaskChangedEvent != null))
            {
                this.ononGridMaskChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the recorded-image arguments as received.
        /// </summary>
        internal void RaiseOnonRecordedImageDisplayed(object sender, _DImageViewerEvents_onRecordedImageDisplayedEvent e)
        {
            if ((this.ononRecordedImageDisplayedEvent != null))
            {
                this.ononRecordedImageDisplayedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the middle-button arguments as received.
        /// </summary>
        internal void RaiseOnonMiddleButtonClick(object sender, _DImageViewerEvents_onMiddleButtonClickEvent e)
        {
            if ((this.ononMiddleButtonClickEvent != null))
            {
                this.ononMiddleButtonClickEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the scroll-wheel arguments as received.
        /// </summary>
        internal void RaiseOnonScrollWheel(object sender, _DImageViewerEvents_onScrollWheelEvent e)
        {
            if ((this.ononScrollWheelEvent != null))
            {
                this.ononScrollWheelEvent(sender, e);
            }
        }

        /// <summary>
        /// Fires only the rectangle event; the center event has its own raise method below.
        /// </summary>
        internal void RaiseOnonMouseControlledPtzRectangle(object sender, _DImageViewerEvents_onMouseControlledPtzRectangleEvent e)
        {
            if ((this.ononMouseControlledPtzRectangleEvent != null))
            {
                this.ononMouseControlledPtzRectangleEvent(sender, e);
            }
        }

        /// <summary>
        /// Fires only the center event's subscribers.
        /// </summary>
        internal void RaiseOnonMouseControlledPtzCenter(object sender, _DImageViewerEvents_onMouseControlledPtzCenterEvent e)
        {
            if ((this.ononMouseControlledPtzCenterEvent != null))
            {
                this.ononMouseControlledPtzCenterEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the AVI-information arguments as received.
        /// </summary>
        internal void RaiseOnonAviInfoReceived(object sender, _DImageViewerEvents_onAviInfoReceivedEvent e)
        {
            if ((this.ononAviInfoReceivedEvent != null))
            {
                this.ononAviInfoReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the alarm arguments as received.
        /// </summary>
        internal void RaiseOnonAlarmsReceived(object sender, _DImageViewerEvents_onAlarmsReceivedEvent e)
        {
            if ((this.ononAlarmsReceivedEvent != null))
            {
                this.ononAlarmsReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the export-completed arguments as received.
        /// </summary>
        internal void RaiseOnonExportCompleted(object sender, _DImageViewerEvents_onExportCompletedEvent e)
        {
            if ((this.ononExportCompletedEvent != null))
            {
                this.ononExportCompletedEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes a plain `EventArgs` through to the `onConnectionLost` subscribers.
        /// </summary>
        internal void RaiseOnonConnectionLost(object sender, EventArgs e)
        {
            if ((this.ononConnectionLostEvent != null))
            {
                this.ononConnectionLostEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the connect-response arguments as received.
        /// </summary>
        internal void RaiseOnonConnectResponseReceived(object sender, _DImageViewerEvents_onConnectResponseReceivedEvent e)
        {
            if ((this.ononConnectResponseReceivedEvent != null))
            {
                this.ononConnectResponseReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Forwards the image-received arguments as received.
        /// </summary>
        internal void RaiseOnonImageReceived(object sender, _DImageViewerEvents_onImageReceivedEvent e)
        {
            if ((this.ononImageReceivedEvent != null))
            {
                this.ononImageReceivedEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes a plain `EventArgs` through to the `onDoubleClick` subscribers.
        /// </summary>
        internal void RaiseOnonDoubleClick(object sender, EventArgs e)
        {
            if ((this.ononDoubleClickEvent != null))
            {
                this.ononDoubleClickEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes a plain `EventArgs` through to the `onClick` subscribers. Handlers run in the
        /// order they were added.
        /// </summary>
        internal void RaiseOnonClick(object sender, EventArgs e)
        {
            if ((this.ononClickEvent != null))
            {
                this.ononClickEvent(sender, e);
            }
        }
    }
}
