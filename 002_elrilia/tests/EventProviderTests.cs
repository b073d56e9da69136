/*
 * Drives the event provider through CommXStandIn, whose OPEN must come before SEND for any data to
 * reach a handler. Each test adds OnReceive handlers, optionally removes one, then sends a string
 * and checks which lists recorded it.
 */
using System.Collections.Generic;
using elrilia;
using elrilia.Stubs;
using Xunit;

namespace elrilia.Tests;

public class EventProviderTests
{
    [Fact]
    public void OnReceiveHandlerGetsWhatSendPasses()
    {
        CommX port = new CommXStandIn();
        var received = new List<string>();
        port.OnReceive += DATA => received.Add(DATA);
        port.OPEN();
        port.SEND("ATZ");
        Assert.Equal(new[] { "ATZ" }, received);
    }

    [Fact]
    public void RemovingOneOfTwoHandlersUnadvisesOnlyItsSink()
    {
        CommX port = new CommXStandIn();
        var first = new List<string>();
        var second = new List<string>();
        ICommXEvents_OnReceiveEventHandler firstHandler = DATA => first.Add(DATA);
        port.OnReceive += firstHandler;
        port.OnReceive += DATA => second.Add(DATA);
        // Removing the first handler is expected to leave the second handler's delivery intact, so
        // one sink is unadvised and the other is not.
        port.OnReceive -= firstHandler;
        port.OPEN();
        port.SEND("x");
        Assert.Empty(first);
        Assert.Equal(new[] { "x" }, second);
    }

    [Fact]
    public void RemovingAHandlerNeverAddedChangesNothing()
    {
        CommX port = new CommXStandIn();
        var received = new List<string>();
        port.OnReceive += DATA => received.Add(DATA);
        // This lambda is a new delegate instance that matches no handler already added, so the
        // removal finds nothing and the handler from the line above still gets "y".
        port.OnReceive -= DATA => received.Add(DATA + "!");
        port.OPEN();
        port.SEND("y");
        Assert.Equal(new[] { "y" }, received);
    }
}
