/*
 * Turns callbacks on the _DImageViewerEvents interface into calls on an AxImageViewer.
 * AxImageViewerEventMulticaster implements that interface. Each of its methods copies its
 * arguments into one of the small data classes declared here, or into a plain EventArgs when there
 * are none. It then hands that object to the matching RaiseOnon method of the parent it was built
 * with, passing the parent as sender. The data classes only hold public fields set in their
 * constructors, and there is one delegate per data class, each taking a sender and that class.
 */
using System;
using System.Windows.Forms;

namespace AxVideoOS.RemoteViewer.ImageViewerActiveXSmartClient
{
	/// <summary>
	/// _DImageViewerEvents_onSetPresetResponseReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onSetPresetResponseReceivedEvent
	{
		/// <summary>
		/// Result code is passed through unchanged from the callback; as a short it can carry
		/// values from -32768 to 32767, and no meaning is given to any value here.
		/// </summary>
		public short iResult;

		/// <summary>
		/// Stores the result as given, with no range or value check.
		/// </summary>
		public _DImageViewerEvents_onSetPresetResponseReceivedEvent(short iResult)
		{
			this.iResult = iResult;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onPresetListReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onPresetListReceivedEvent
	{
		public short iResult;
		/// <summary>
		/// The preset list is kept as an unparsed string, so any XML parsing, and any handling of a
		/// null or empty string, is left to the handler.
		/// </summary>
		public string sPresetListAsXml;

		/// <summary>
		/// Keeps both values together so a handler sees the result code and the list from the same
		/// callback.
		/// </summary>
		public _DImageViewerEvents_onPresetListReceivedEvent(short iResult, string sPresetListAsXml)
		{
			this.iResult = iResult;
			this.sPresetListAsXml = sPresetListAsXml;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onLiveInformationStatePackageChangedEvent
	/// </summary> 
	public class _DImageViewerEvents_onLiveInformationStatePackageChangedEvent
	{
		/// <summary>
		/// The package text is stored as given; this class neither parses it nor checks it for
		/// null.
		/// </summary>
		public string bstrLiveInformationPackage;

		public _DImageViewerEvents_onLiveInformationStatePackageChangedEvent(string bstrLiveInformationPackage)
		{
			this.bstrLiveInformationPackage = bstrLiveInformationPackage;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onLiveImageDisplayedEvent
	/// </summary> 
	public class _DImageViewerEvents_onLiveImageDisplayedEvent
	{
		/// <summary>
		/// The time value arrives as a string, not a number. A handler that wants to compare or
		/// sort times must parse it first and must cope with text that does not parse.
		/// </summary>
		public string bstrCurrentImageMilliseconds;

		public _DImageViewerEvents_onLiveImageDisplayedEvent(string bstrCurrentImageMilliseconds)
		{
			this.bstrCurrentImageMilliseconds = bstrCurrentImageMilliseconds;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onRecordedImageDisplayedEvent
	/// </summary> 
	public class _DImageViewerEvents_onRecordedImageDisplayedEvent
	{
		/// <summary>
		/// Each of these fields may be null or empty if the caller passes that, because nothing
		/// here substitutes a default.
		/// </summary>
		public string bstrPreviousImageMilliseconds;
		public string bstrCurrentImageMilliseconds;
		public string bstrNextImageMilliseconds;

		/// <summary>
		/// All three parameters are strings of one type, so the compiler cannot catch a call that
		/// passes them in the wrong order; they are stored in previous, current, next order exactly
		/// as given.
		/// </summary>
		public _DImageViewerEvents_onRecordedImageDisplayedEvent(string bstrPreviousImageMilliseconds
				, string bstrCurrentImageMilliseconds
				, string bstrNextImageMilliseconds)
		{
			this.bstrPreviousImageMilliseconds = bstrPreviousImageMilliseconds;
			this.bstrCurrentImageMilliseconds = bstrCurrentImageMilliseconds;
			this.bstrNextImageMilliseconds = bstrNextImageMilliseconds;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onMiddleButtonClickEvent
	/// </summary> 
	public class _DImageViewerEvents_onMiddleButtonClickEvent
	{
		/// <summary>
		/// Key and button states are shorts rather than bools, so a handler cannot use them
		/// directly in an if and must compare them against a value; no mapping from short to bool
		/// is made here.
		/// </summary>
		public short bCtrlKeyDown;
		public short bShiftKeyDown;
		public short bLeftMouseButtonDown;
		public short bMiddleMouseButtonDown;
		public short bRightMouseButtonDown;
		/// <summary>
		/// Cursor position is stored as given, with no scaling or clamping.
		/// </summary>
		public short nCursorPosX;
		public short nCursorPosY;

		/// <summary>
		/// Argument order mirrors the field order, and onMiddleButtonClick forwards its parameters
		/// in that same order. Because all seven are shorts, a reordering would still compile but
		/// would put values in the wrong fields.
		/// </summary>
		public _DImageViewerEvents_onMiddleButtonClickEvent(short bCtrlKeyDown
				, short bShiftKeyDown
				, short bLeftMouseButtonDown
				, short bMiddleMouseButtonDown
				, short bRightMouseButtonDown
				, short nCursorPosX
				, short nCursorPosY)
		{
			this.bCtrlKeyDown = bCtrlKeyDown;
			this.bShiftKeyDown = bShiftKeyDown;
			this.bLeftMouseButtonDown = bLeftMouseButtonDown;
			this.bMiddleMouseButtonDown = bMiddleMouseButtonDown;
			this.bRightMouseButtonDown = bRightMouseButtonDown;
			this.nCursorPosX = nCursorPosX;
			this.nCursorPosY = nCursorPosY;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onScrollWheelEvent
	/// </summary> 
	public class _DImageViewerEvents_onScrollWheelEvent
	{
		/// <summary>
		/// The scroll amount comes first, ahead of the same five state values and cursor position
		/// used by the middle-button class. The two classes share no base type, so code handling
		/// both must read each one separately.
		/// </summary>
		public short nScrollValue;
		public short bCtrlKeyDown;
		public short bShiftKeyDown;
		public short bLeftMouseButtonDown;
		public short bMiddleMouseButtonDown;
		public short bRightMouseButtonDown;
		public short nCursorPosX;
		public short nCursorPosY;

		/// <summary>
		/// Takes eight shorts in a fixed order, and onScrollWheel passes them straight through in
		/// that order.
		/// </summary>
		public _DImageViewerEvents_onScrollWheelEvent(short nScrollValue
				, short bCtrlKeyDown
				, short bShiftKeyDown
				, short bLeftMouseButtonDown
				, short bMiddleMouseButtonDown
				, short bRightMouseButtonDown
				, short nCursorPosX
				, short nCursorPosY)
		{
			this.nScrollValue = nScrollValue;
			this.bCtrlKeyDown = bCtrlKeyDown;
			this.bShiftKeyDown = bShiftKeyDown;
			this.bLeftMouseButtonDown = bLeftMouseButtonDown;
			this.bMiddleMouseButtonDown = bMiddleMouseButtonDown;
			this.bRightMouseButtonDown = bRightMouseButtonDown;
			this.nCursorPosX = nCursorPosX;
			this.nCursorPosY = nCursorPosY;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onMouseControlledPtzRectangleEvent
	/// </summary> 
	public class _DImageViewerEvents_onMouseControlledPtzRectangleEvent
	{
		/// <summary>
		/// A reference width and height travel with the rectangle edges; both are stored unchanged
		/// and no conversion between them happens here.
		/// </summary>
		public short nRefWidth;
		public short nRefHeight;
		public short nLeft;
		public short nTop;
		public short nRight;
		public short nBottom;

		/// <summary>
		/// Accepts any edge values, including a left greater than right or a top greater than
		/// bottom, and a zero reference size. A handler that divides by nRefWidth or nRefHeight
		/// must guard against zero itself.
		/// </summary>
		public _DImageViewerEvents_onMouseControlledPtzRectangleEvent(short nRefWidth
				, short nRefHeight
				, short nLeft
				, short nTop
				, short nRight
				, short nBottom)
		{
			this.nRefWidth = nRefWidth;
			this.nRefHeight = nRefHeight;
			this.nLeft = nLeft;
			this.nTop = nTop;
			this.nRight = nRight;
			this.nBottom = nBottom;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onMouseControlledPtzCenterEvent
	/// </summary> 
	public class _DImageViewerEvents_onMouseControlledPtzCenterEvent
	{
		/// <summary>
		/// Uses the same reference-size pair as the rectangle class, paired here with a centre
		/// point and a zoom value instead of four edges.
		/// </summary>
		public short nRefWidth;
		public short nRefHeight;
		public short nCenterX;
		public short nCenterY;
		public short nZoom;

		/// <summary>
		/// Values are stored unchanged; nZoom has no range check, so zero or negative values reach
		/// handlers as they are.
		/// </summary>
		public _DImageViewerEvents_onMouseControlledPtzCenterEvent(short nRefWidth
				, short nRefHeight
				, short nCenterX
				, short nCenterY
				, short nZoom)
		{
			this.nRefWidth = nRefWidth;
			this.nRefHeight = nRefHeight;
			this.nCenterX = nCenterX;
			this.nCenterY = nCenterY;
			this.nZoom = nZoom;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onAviInfoReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onAviInfoReceivedEvent
	{
		/// <summary>
		/// Frame rate, size and depth are all shorts, so each is limited to at most 32767, and
		/// nothing here checks them for zero or negative values.
		/// </summary>
		public short nFrameRate;
		public short nWidth;
		public short nHeight;
		public short nDepth;

		public _DImageViewerEvents_onAviInfoReceivedEvent(short nFrameRate
				, short nWidth
				, short nHeight
				, short nDepth)
		{
			this.nFrameRate = nFrameRate;
			this.nWidth = nWidth;
			this.nHeight = nHeight;
			this.nDepth = nDepth;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onAlarmsReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onAlarmsReceivedEvent
	{
		/// <summary>
		/// The alarm data is a single unparsed string, so splitting it into individual alarms is up
		/// to the handler.
		/// </summary>
		public string bstrAlarms;

		public _DImageViewerEvents_onAlarmsReceivedEvent(string bstrAlarms)
		{
			this.bstrAlarms = bstrAlarms;
		}
	}


	/// <summary>
	/// _DImageViewerEvents_onExportCompletedEvent
	/// </summary> 
	public class _DImageViewerEvents_onExportCompletedEvent
	{
		/// <summary>
		/// The outcome is a short, not a bool, so handlers compare it against a value rather than
		/// testing it directly.
		/// </summary>
		public short bSuccess;

		public _DImageViewerEvents_onExportCompletedEvent(short bSuccess)
		{
			this.bSuccess = bSuccess;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onConnectResponseReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onConnectResponseReceivedEvent
	{
		/// <summary>
		/// The grant value is stored as given; this class defines no short values that count as
		/// granted, so a handler must decide that itself.
		/// </summary>
		public short bConnectionGranted;

		public _DImageViewerEvents_onConnectResponseReceivedEvent(short bConnectionGranted)
		{
			this.bConnectionGranted = bConnectionGranted;
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onImageReceivedEvent
	/// </summary> 
	public class _DImageViewerEvents_onImageReceivedEvent
	{
		/// <summary>
		/// The time value is kept as a string, like the other image-time fields in this document,
		/// so it must be parsed before any numeric use.
		/// </summary>
		public string bstrImageMilliseconds;

		public _DImageViewerEvents_onImageReceivedEvent(string bstrImageMilliseconds)
		{
			this.bstrImageMilliseconds = bstrImageMilliseconds;
		}
	}

	/// <summary>
	/// AxImageViewerEventMulticaster
	/// </summary> 
	public class AxImageViewerEventMulticaster: VideoOS.RemoteViewer.ImageViewerActiveXSmartClient._DImageViewerEvents
	{
		/// <summary>
		/// This is the only state in the multicaster. Every callback dereferences it and uses it
		/// both as the target of the Raise call and as the sender argument.
		/// </summary>
		private AxImageViewer parent;

		/// <summary>
		/// Accepts a null parent without complaint, but every callback would then throw a
		/// NullReferenceException, so a non-null parent is required.
		/// </summary>
		public AxImageViewerEventMulticaster(AxImageViewer parent)
		{
			this.parent = parent;
		}

		/// <summary>
		/// Each callback follows one pattern: build a fresh args object from its parameters, then
		/// call the parent's matching RaiseOnon method with the parent itself as sender. The
		/// methods are virtual, so a subclass may override one to change or suppress forwarding of
		/// that callback.
		/// </summary>
		public virtual void onSetPresetResponseReceived(short iResult)
		{
			_DImageViewerEvents_onSetPresetResponseReceivedEvent e = new _DImageViewerEvents_onSetPresetResponseReceivedEvent(iResult);
			parent.RaiseOnonSetPresetResponseReceived(parent,e);
		}

		public virtual void onPresetListReceived(short iResult, string sPresetListAsXml)
		{
			_DImageViewerEvents_onPresetListReceivedEvent e = new _DImageViewerEvents_onPresetListReceivedEvent(iResult, sPresetListAsXml);
			parent.RaiseOnonPresetListReceived(parent,e);
		}

		public virtual void onLiveInformationStatePackageChanged(string bstrLiveInformationPackage)
		{
			_DImageViewerEvents_onLiveInformationStatePackageChangedEvent e = new _DImageViewerEvents_onLiveInformationStatePackageChangedEvent(bstrLiveInformationPackage);
			parent.RaiseOnonLiveInformationStatePackageChanged(parent,e);
		}

		/// <summary>
		/// Callbacks with no parameters pass a newly allocated EventArgs instead of a data class,
		/// so their handlers get no extra information.
		/// </summary>
		public virtual void onRightClick()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnonRightClick(parent,e);
		}

		public virtual void onLiveImageDisplayed(string bstrCurrentImageMilliseconds)
		{
			_DImageViewerEvents_onLiveImageDisplayedEvent e = new _DImageViewerEvents_onLiveImageDisplayedEvent(bstrCurrentImageMilliseconds);
			parent.RaiseOnonLiveImageDisplayed(parent,e);
		}

		public virtual void onGridMaskChanged()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnonGridMaskChanged(parent,e);
		}

		/// <summary>
		/// Forwards the three times in the same previous, current, next order as they were
		/// received.
		/// </summary>
		public virtual void onRecordedImageDisplayed(string bstrPreviousImageMilliseconds, string bstrCurrentImageMilliseconds, string bstrNextImageMilliseconds)
		{
			_DImageViewerEvents_onRecordedImageDisplayedEvent e = new _DImageViewerEvents_onRecordedImageDisplayedEvent(bstrPreviousImageMilliseconds, bstrCurrentImageMilliseconds, bstrNextImageMilliseconds);
			parent.RaiseOnonRecordedImageDisplayed(parent,e);
		}

		public virtual void onMiddleButtonClick(short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY)
		{
			_DImageViewerEvents_onMiddleButtonClickEvent e = new _DImageViewerEvents_onMiddleButtonClickEvent(bCtrlKeyDown
				, bShiftKeyDown
				, bLeftMouseButtonDown
				, bMiddleMouseButtonDown
				, bRightMouseButtonDown
				, nCursorPosX
				, nCursorPosY);
			parent.RaiseOnonMiddleButtonClick(parent,e);
		}

		/// <summary>
		/// Keeps the scroll value first; changing the order here without changing the constructor
		/// would shift every value into the wrong field.
		/// </summary>
		public virtual void onScrollWheel(short nScrollValue, short bCtrlKeyDown, short bShiftKeyDown, short bLeftMouseButtonDown, short bMiddleMouseButtonDown, short bRightMouseButtonDown, short nCursorPosX, short nCursorPosY)
		{
			_DImageViewerEvents_onScrollWheelEvent e = new _DImageViewerEvents_onScrollWheelEvent(nScrollValue
				, bCtrlKeyDown
				, bShiftKeyDown
				, bLeftMouseButtonDown
				, bMiddleMouseButtonDown
				, bRightMouseButtonDown
				, nCursorPosX
				, nCursorPosY);
			parent.RaiseOnonScrollWheel(parent,e);
		}

		/// <summary>
		/// Passes the reference size and all four edges on without validation or conversion.
		/// </summary>
		public virtual void onMouseControlledPtzRectangle(short nRefWidth, short nRefHeight, short nLeft, short nTop, short nRight, short nBottom)
		{
			_DImageViewerEvents_onMouseControlledPtzRectangleEvent e = new _DImageViewerEvents_onMouseControlledPtzRectangleEvent(nRefWidth
				, nRefHeight
				, nLeft
				, nTop
				, nRight
				, nBottom);
			parent.RaiseOnonMouseControlledPtzRectangle(parent,e);
		}

		public virtual void onMouseControlledPtzCenter(short nRefWidth, short nRefHeight, short nCenterX, short nCenterY, short nZoom)
		{
			_DImageViewerEvents_onMouseControlledPtzCenterEvent e = new _DImageViewerEvents_onMouseControlledPtzCenterEvent(nRefWidth
				, nRefHeight
				, nCenterX
				, nCenterY
				, nZoom);
			parent.RaiseOnonMouseControlledPtzCenter(parent,e);
		}

		public virtual void onAviInfoReceived(short nFrameRate, short nWidth, short nHeight, short nDepth)
		{
			_DImageViewerEvents_onAviInfoReceivedEvent e = new _DImageViewerEvents_onAviInfoReceivedEvent(nFrameRate
				, nWidth
				, nHeight
				, nDepth);
			parent.RaiseOnonAviInfoReceived(parent,e);
		}

		public virtual void onAlarmsReceived(string bstrAlarms)
		{
			_DImageViewerEvents_onAlarmsReceivedEvent e = new _DImageViewerEvents_onAlarmsReceivedEvent(bstrAlarms);
			parent.RaiseOnonAlarmsReceived(parent,e);
		}

		public virtual void onExportCompleted(short bSuccess)
		{
			_DImageViewerEvents_onExportCompletedEvent e = new _DImageViewerEvents_onExportCompletedEvent(bSuccess);
			parent.RaiseOnonExportCompleted(parent,e);
		}

		public virtual void onConnectionLost()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnonConnectionLost(parent,e);
		}

		public virtual void onConnectResponseReceived(short bConnectionGranted)
		{
			_DImageViewerEvents_onConnectResponseReceivedEvent e = new _DImageViewerEvents_onConnectResponseReceivedEvent(bConnectionGranted);
			parent.RaiseOnonConnectResponseReceived(parent,e);
		}

		/// <summary>
		/// Forwards the time string without parsing it, so an invalid value reaches handlers
		/// unchanged.
		/// </summary>
		public virtual void onImageReceived(string bstrImageMilliseconds)
		{
			_DImageViewerEvents_onImageReceivedEvent e = new _DImageViewerEvents_onImageReceivedEvent(bstrImageMilliseconds);
			parent.RaiseOnonImageReceived(parent,e);
		}

		public virtual void onDoubleClick()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnonDoubleClick(parent,e);
		}

		/// <summary>
		/// This is the last of the parameterless callbacks. It forwards to RaiseOnonClick in the
		/// same way that onDoubleClick forwards to its own Raise method.
		/// </summary>
		public virtual void onClick()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnonClick(parent,e);
		}
	}

	/// <summary>
	/// _DImageViewerEvents_onAlarmsReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onAlarmsReceivedEventHandler(object sender, _DImageViewerEvents_onAlarmsReceivedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onAviInfoReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onAviInfoReceivedEventHandler(object sender, _DImageViewerEvents_onAviInfoReceivedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onConnectResponseReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onConnectResponseReceivedEventHandler(object sender, _DImageViewerEvents_onConnectResponseReceivedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onExportCompletedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onExportCompletedEventHandler(object sender, _DImageViewerEvents_onExportCompletedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onImageReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onImageReceivedEventHandler(object sender, _DImageViewerEvents_onImageReceivedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onLiveImageDisplayedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onLiveImageDisplayedEventHandler(object sender, _DImageViewerEvents_onLiveImageDisplayedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onLiveInformationStatePackageChangedEventHandler(object sender, _DImageViewerEvents_onLiveInformationStatePackageChangedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onMiddleButtonClickEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onMiddleButtonClickEventHandler(object sender, _DImageViewerEvents_onMiddleButtonClickEvent e);

	/// <summary>
	/// _DImageViewerEvents_onMouseControlledPtzCenterEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onMouseControlledPtzCenterEventHandler(object sender, _DImageViewerEvents_onMouseControlledPtzCenterEvent e);

	/// <summary>
	/// _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onMouseControlledPtzRectangleEventHandler(object sender, _DImageViewerEvents_onMouseControlledPtzRectangleEvent e);

	/// <summary>
	/// _DImageViewerEvents_onPresetListReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onPresetListReceivedEventHandler(object sender, _DImageViewerEvents_onPresetListReceivedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onRecordedImageDisplayedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onRecordedImageDisplayedEventHandler(object sender, _DImageViewerEvents_onRecordedImageDisplayedEvent e);

	/// <summary>
	/// _DImageViewerEvents_onScrollWheelEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onScrollWheelEventHandler(object sender, _DImageViewerEvents_onScrollWheelEvent e);

	/// <summary>
	/// _DImageViewerEvents_onSetPresetResponseReceivedEventHandler
	/// </summary> 
	public delegate void _DImageViewerEvents_onSetPresetResponseReceivedEventHandler(object sender, _DImageViewerEvents_onSetPresetResponseReceivedEvent e);

}
