using System.Collections.Generic;
using System.Windows.Forms;
using AxVideoOS.RemoteViewer.AudioPlayerActiveXSmartClient;
using Xunit;

// The component's events come in through the multicaster (the sink that AxAudioPlayerActiveXImpl
// advises on the component) and leave as the wrapper's .NET events. This path is managed code and
// runs here; the component itself needs COM and can't be created under Mono.
public class AxAudioPlayerEventTests
{
    private readonly AxAudioPlayerActiveXImpl player = new AxAudioPlayerActiveXImpl();
    private readonly AxAudioPlayerActiveXImplEventMulticaster sink;

    public AxAudioPlayerEventTests()
    {
        sink = new AxAudioPlayerActiveXImplEventMulticaster(player);
    }

    // The outcome of Connect reaches the host, sent by the player.
    [Fact]
    public void ConnectionAttemptOutcomeReachesTheHostFromThePlayer()
    {
        object sender = null;
        bool? successful = null;
        player.OnConnectionAttemptCompleted += (s, e) => { sender = s; successful = e.bConnectionSuccessful; };
        sink.OnConnectionAttemptCompleted(true);
        Assert.Same(player, sender);
        Assert.True(successful);
    }

    // A lost connection and a completed attempt each reach only their own handler.
    [Fact]
    public void EachEventReachesOnlyItsOwnHandler()
    {
        var fired = new List<string>();
        player.OnConnectionLost += (s, e) => fired.Add("lost from " + (s == player ? "player" : "other"));
        player.OnConnectionAttemptCompleted += (s, e) => fired.Add("attempt " + e.bConnectionSuccessful);
        sink.OnConnectionLost();
        sink.OnConnectionAttemptCompleted(false);
        Assert.Equal(new[] { "lost from player", "attempt False" }, fired);
    }

    // An event that arrives while the host has no handler is dropped.
    [Fact]
    public void EventsWithoutHandlersAreDropped()
    {
        sink.OnConnectionLost();
        sink.OnConnectionAttemptCompleted(true);
    }

    // Until AxHost has created the component, a call can't reach it and says which call failed.
    [Fact]
    public void CallsBeforeTheComponentExistsThrow()
    {
        var e = Assert.Throws<AxHost.InvalidActiveXStateException>(() => player.Connect("user", "pw", "127.0.0.1", 80, "source"));
        Assert.Contains("Connect", e.ToString());
    }
}
