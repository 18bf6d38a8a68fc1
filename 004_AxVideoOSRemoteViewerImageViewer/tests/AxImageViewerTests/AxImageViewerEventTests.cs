using System.Collections.Generic;
using System.Windows.Forms;
using AxVideoOS.RemoteViewer.ImageViewerActiveXSmartClient;
using Xunit;

// The control's events come in through the multicaster (the sink that AxImageViewer advises on the
// control) and leave as the wrapper's .NET events. This path is managed code and runs here; the
// control itself needs COM and can't be created under Mono.
public class AxImageViewerEventTests
{
    private readonly AxImageViewer viewer = new AxImageViewer();
    private readonly AxImageViewerEventMulticaster sink;

    public AxImageViewerEventTests()
    {
        sink = new AxImageViewerEventMulticaster(viewer);
    }

    // The answer to Connect reaches the host, sent by the viewer.
    [Fact]
    public void ConnectResponseReachesTheHostFromTheViewer()
    {
        object sender = null;
        short granted = 0;
        viewer.onConnectResponseReceived += (s, e) => { sender = s; granted = e.bConnectionGranted; };
        sink.onConnectResponseReceived(1);
        Assert.Same(viewer, sender);
        Assert.Equal(1, granted);
    }

    // Playback reports the previous, current and next image times in that order.
    [Fact]
    public void RecordedImageTimesKeepTheirOrder()
    {
        string[] times = null;
        viewer.onRecordedImageDisplayed += (s, e) => times = new[] { e.bstrPreviousImageMilliseconds, e.bstrCurrentImageMilliseconds, e.bstrNextImageMilliseconds };
        sink.onRecordedImageDisplayed("1000", "2000", "3000");
        Assert.Equal(new[] { "1000", "2000", "3000" }, times);
    }

    // Presets and mouse-controlled PTZ carry each value in its own field.
    [Fact]
    public void PtzEventsCarryEachValueInItsOwnField()
    {
        var got = new List<object>();
        viewer.onPresetListReceived += (s, e) => got.Add(e.iResult + " " + e.sPresetListAsXml);
        viewer.onMouseControlledPtzCenter += (s, e) => got.Add(new[] { e.nRefWidth, e.nRefHeight, e.nCenterX, e.nCenterY, e.nZoom });
        viewer.onMouseControlledPtzRectangle += (s, e) => got.Add(new[] { e.nRefWidth, e.nRefHeight, e.nLeft, e.nTop, e.nRight, e.nBottom });
        sink.onPresetListReceived(2, "<presets/>");
        sink.onMouseControlledPtzCenter(320, 240, 160, 120, 3);
        sink.onMouseControlledPtzRectangle(320, 240, 10, 20, 30, 40);
        Assert.Equal(new object[] { "2 <presets/>", new short[] { 320, 240, 160, 120, 3 }, new short[] { 320, 240, 10, 20, 30, 40 } }, got);
    }

    // An alarm reported by the control reaches the host, sent by the viewer.
    [Fact]
    public void AlarmsReachTheHostFromTheViewer()
    {
        object sender = null;
        string alarms = null;
        viewer.onAlarmsReceived += (s, e) => { sender = s; alarms = e.bstrAlarms; };
        sink.onAlarmsReceived("<alarms><alarm id=\"7\"/></alarms>");
        Assert.Same(viewer, sender);
        Assert.Equal("<alarms><alarm id=\"7\"/></alarms>", alarms);
    }

    // The wheel and middle button report keys, buttons and cursor in their own fields.
    [Fact]
    public void MouseEventsCarryEachValueInItsOwnField()
    {
        var got = new List<short[]>();
        viewer.onScrollWheel += (s, e) => got.Add(new[] { e.nScrollValue, e.bCtrlKeyDown, e.bShiftKeyDown, e.bLeftMouseButtonDown, e.bMiddleMouseButtonDown, e.bRightMouseButtonDown, e.nCursorPosX, e.nCursorPosY });
        viewer.onMiddleButtonClick += (s, e) => got.Add(new[] { e.bCtrlKeyDown, e.bShiftKeyDown, e.bLeftMouseButtonDown, e.bMiddleMouseButtonDown, e.bRightMouseButtonDown, e.nCursorPosX, e.nCursorPosY });
        sink.onScrollWheel(-120, 1, 0, 0, 1, 0, 50, 60);
        sink.onMiddleButtonClick(0, 1, 1, 0, 0, 70, 80);
        Assert.Equal(new[] { new short[] { -120, 1, 0, 0, 1, 0, 50, 60 }, new short[] { 0, 1, 1, 0, 0, 70, 80 } }, got);
    }

    // Events without data: each reaches only its own handler.
    [Fact]
    public void EachEventWithoutDataReachesOnlyItsOwnHandler()
    {
        var fired = new List<string>();
        viewer.onClick += (s, e) => fired.Add("click");
        viewer.onDoubleClick += (s, e) => fired.Add("double");
        viewer.onRightClick += (s, e) => fired.Add("right");
        viewer.onGridMaskChanged += (s, e) => fired.Add("grid");
        viewer.onConnectionLost += (s, e) => fired.Add("lost");
        sink.onConnectionLost();
        sink.onRightClick();
        sink.onClick();
        sink.onGridMaskChanged();
        sink.onDoubleClick();
        Assert.Equal(new[] { "lost", "right", "click", "grid", "double" }, fired);
    }

    // An event that arrives while the host has no handler is dropped.
    [Fact]
    public void EventsWithoutHandlersAreDropped()
    {
        sink.onClick();
        sink.onImageReceived("1000");
    }

    // Until AxHost has created the control, a call can't reach it and says which call failed.
    [Fact]
    public void CallsBeforeTheControlExistsThrow()
    {
        var e = Assert.Throws<AxHost.InvalidActiveXStateException>(() => viewer.Connect("user", "pw", "127.0.0.1", 80, "Camera 1"));
        Assert.Contains("Connect", e.ToString());
    }
}
