/*
 * Forwards a set of viewer event callbacks to delegates held in public fields. The class
 * implements _DImageViewerEvents, so each interface method is the entry point for one event. Each
 * method checks its matching delegate field and, if one is assigned, calls it with the same
 * arguments; otherwise it returns without doing anything. Other code in the assembly creates the
 * helper through the internal constructor, which starts every delegate as null and m_dwCookie as
 * zero, and then assigns the delegates it wants to receive. No method here reads or writes
 * m_dwCookie, and no method changes any delegate field.
 */
namespace VideoOS.RemoteViewer.ImageViewerActiveXSmartClient {
    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM clients
    /// reach this object only through the interfaces it implements, here _DImageViewerEvents.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _DImageViewerEvents_SinkHelper : _DImageViewerEvents
    {
            
        /// <summary>
        /// Holds an integer that the constructor sets to zero; the code in this class never reads
        /// or changes it, so its meaning comes from whatever code assigns it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Each delegate field pairs with the interface method of the same event name. Assigning a
        /// field replaces any earlier handler rather than adding to it, unless the assigned
        /// delegate is itself a combined delegate. Setting a field back to null turns that event
        /// into a no-op.
        /// </summary>
        public _DImageViewerEvents_onSetPresetResponseReceivedEventHandler m_onSetPresetResponseReceivedDelegate;

        public _DImageViewerEvents_onPresetListReceivedEventHandler m_onPresetListReceivedDelegate;

        public _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler m_onLiveInformationStatePackageChangedDelegate;

        public _DImageViewerEvents_onRightClickEventHandler m_onRightClickDelegate;

        public _DImageViewerEvents_onLiveImageDisplayedEventHandler m_onLiveImageDisplayedDelegate;

        public _DImageViewerEvents_onGridMaskChangedEventHandler m_onGridMaskChangedDelegate;

        public _DImageViewerEvents_onRecordedImageDisplayedEventHandler m_onRecordedImageDisplayedDelegate;

        public _DImageViewerEvents_onMiddleButtonClickEventHandler m_onMiddleButtonClickDelegate;

        public _DImageViewerEvents_onScrollWheelEventHandler m_onScrollWheelDelegate;

        public _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler m_onMouseControlledPtzRectangleDelegate;

        public _DImageViewerEvents_onMouseControlledPtzCenterEventHandler m_onMouseControlledPtzCenterDelegate;

        public _DImageViewerEvents_onAviInfoReceivedEventHandler m_onAviInfoReceivedDelegate;

        public _DImageViewerEvents_onAlarmsReceivedEventHandler m_onAlarmsReceivedDelegate;

        public _DImageViewerEvents_onExportCompletedEventHandler m_onExportCompletedDelegate;

        public _DImageViewerEvents_onConnectionLostEventHandler m_onConnectionLostDelegate;

        public _DImageViewerEvents_onConnectResponseReceivedEventHandler m_onConnectResponseReceivedDelegate;

        public _DImageViewerEvents_onImageReceivedEventHandler m_onImageReceivedDelegate;

        public _DImageViewerEvents_onDoubleClickEventHandler m_onDoubleClickDelegate;

        public _DImageViewerEvents_onClickEventHandler m_onClickDelegate;

        
        
        /// <summary>
        /// Every forwarding method follows this shape: a null check, so an event with no handler is
        /// silently dropped, then a direct call with the arguments unchanged. An exception thrown
        /// by the handler is not caught here and goes back to the caller of this method.
        /// </summary>
        public void onSetPresetResponseReceived(short iResult) {
            if (m_onSetPresetResponseReceivedDelegate != null) {
                m_onSetPresetResponseReceivedDelegate(iResult);
                return;
            }
        }

        /// <summary>
        /// The result code and the XML text are passed through as received; no parsing or null
        /// check of the string happens here.
        /// </summary>
        public void onPresetListReceived(short iResult, string sPresetListAsXml) {
            if (m_onPresetListReceivedDelegate != null) {
                m_onPresetListReceivedDelegate(iResult, sPresetListAsXml);
                return;
            }
        }

        public void onLiveInformationStatePackageChanged(string bstrLiveInformationPackage) {
            if (m_onLiveInformationStatePackageChangedDelegate != null) {
                m_onLiveInformationStatePackageChangedDelegate(bstrLiveInformationPackage);
                return;
            }
        }

        public void onRightClick() {
            if (m_onRightClickDelegate != null) {
                m_onRightClickDelegate();
                return;
            }
        }

        public void onLiveImageDisplayed(string bstrCurrentImageMilliseconds) {
            if (m_onLiveImageDisplayedDelegate != null) {
                m_onLiveImageDisplayedDelegate(bstrCurrentImageMilliseconds);
                return;
            }
        }

        public void onGridMaskChanged() {
            if (m_onGridMaskChangedDelegate != null) {
                m_onGridMaskChangedDelegate();
                return;
            }
        }

        /// <summary>
        /// Passes the three time strings in the order they arrive: previous, then current, then
        /// next.
        /// </summary>
        public void onRecordedImageDisplayed(string bstrPreviousImageMilliseconds, string bstrCurrentImageMilliseconds, string bstrNextImageMilliseconds) {
            if (m_onRecordedImageDisplayedDelegate != null) {
                m_onRecordedImageDisplayedDelegate(bstrPreviousImageMilliseconds, bstrCurrentImageMilliseconds, bstrNextImageMilliseconds);
                return;
            }
        }

        /// <summary>
        /// All seven short values, including the b-prefixed ones, are forwarded as shorts without
        /// conversion to bool, so handlers must interpret them themselves.
        /// </summary>
        public void onMiddleButtonClick(short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY) {
            if (m_onMiddleButtonClickDelegate != null) {
                m_onMiddleButtonClickDelegate(bCtrlKeyDown, bShiftKeyDown, bLeftMouseButtonDown, bMiddleMouseButtonDown, bRightMouseButtonDown, nCursorPosX, nCursorPosY);
                return;
            }
        }

        /// <summary>
        /// Matches the middle-button event but with the scroll value placed first. Arguments are
        /// positional, so their order here must match the delegate's parameter order exactly.
        /// </summary>
        public void onScrollWheel(short nScrollValue, short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY) {
            if (m_onScrollWheelDelegate != null) {
                m_onScrollWheelDelegate(nScrollValue, bCtrlKeyDown, bShiftKeyDown, bLeftMouseButtonDown, bMiddleMouseButtonDown, bRightMouseButtonDown, nCursorPosX, nCursorPosY);
                return;
            }
        }

        /// <summary>
        /// The rectangle coordinates arrive with a reference width and height. This method does not
        /// scale them, so any conversion to other sizes is left to the handler.
        /// </summary>
        public void onMouseControlledPtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom) {
            if (m_onMouseControlledPtzRectangleDelegate != null) {
                m_onMouseControlledPtzRectangleDelegate(nRefWidth, nRefHeight, nLeft, nTop, nRight, nBottom);
                return;
            }
        }

        public void onMouseControlledPtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom) {
            if (m_onMouseControlledPtzCenterDelegate != null) {
                m_onMouseControlledPtzCenterDelegate(nRefWidth, nRefHeight, nCenterX, nCenterY, nZoom);
                return;
            }
        }

        public void onAviInfoReceived(short nFrameRate, short nWidth, short nHeight, short nDepth) {
            if (m_onAviInfoReceivedDelegate != null) {
                m_onAviInfoReceivedDelegate(nFrameRate, nWidth, nHeight, nDepth);
                return;
            }
        }

        public void onAlarmsReceived(string bstrAlarms) {
            if (m_onAlarmsReceivedDelegate != null) {
                m_onAlarmsReceivedDelegate(bstrAlarms);
                return;
            }
        }

        /// <summary>
        /// bSuccess here, and bConnectionGranted below, are shorts forwarded without mapping to a
        /// boolean.
        /// </summary>
        public void onExportCompleted(short bSuccess) {
            if (m_onExportCompletedDelegate != null) {
                m_onExportCompletedDelegate(bSuccess);
                return;
            }
        }

        public void onConnectionLost() {
            if (m_onConnectionLostDelegate != null) {
                m_onConnectionLostDelegate();
                return;
            }
        }

        public void onConnectResponseReceived(short bConnectionGranted) {
            if (m_onConnectResponseReceivedDelegate != null) {
                m_onConnectResponseReceivedDelegate(bConnectionGranted);
                return;
            }
        }

        public void onImageReceived(string bstrImageMilliseconds) {
            if (m_onImageReceivedDelegate != null) {
                m_onImageReceivedDelegate(bstrImageMilliseconds);
                return;
            }
        }

        public void onDoubleClick() {
            if (m_onDoubleClickDelegate != null) {
                m_onDoubleClickDelegate();
                return;
            }
        }

        /// <summary>
        /// Like the other events without arguments, the click only signals that it happened; no
        /// position or key state is passed.
        /// </summary>
        public void onClick() {
            if (m_onClickDelegate != null) {
                m_onClickDelegate();
                return;
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can create a helper. Every field is reset
        /// explicitly, so the object starts with no handlers and every event is ignored until a
        /// delegate is assigned.
        /// </summary>
        internal _DImageViewerEvents_SinkHelper() {
            m_dwCookie = 0;
            m_onSetPresetResponseReceivedDelegate = null;
            m_onPresetListReceivedDelegate = null;
            m_onLiveInformationStatePackageChangedDelegate = null;
            m_onRightClickDelegate = null;
            m_onLiveImageDisplayedDelegate = null;
            m_onGridMaskChangedDelegate = null;
            m_onRecordedImageDisplayedDelegate = null;
            m_onMiddleButtonClickDelegate = null;
            m_onScrollWheelDelegate = null;
            m_onMouseControlledPtzRectangleDelegate = null;
            m_onMouseControlledPtzCenterDelegate = null;
            m_onAviInfoReceivedDelegate = null;
            m_onAlarmsReceivedDelegate = null;
            m_onExportCompletedDelegate = null;
            m_onConnectionLostDelegate = null;
            m_onConnectResponseReceivedDelegate = null;
            m_onImageReceivedDelegate = null;
            m_onDoubleClickDelegate = null;
            m_onClickDelegate = null;
        }
    }
}
