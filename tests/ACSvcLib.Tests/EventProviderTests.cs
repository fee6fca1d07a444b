/*
 * Tests how the event provider wires ClientDoCmd handlers to the control's connection point,
 * observed through the control's Sinks and Lookups counters. Adding a handler looks up the point
 * and advises a sink. Removing a handler unadvises its earliest sink, and Dispose unadvises all
 * that remain. xUnit builds a new class instance per test, so each test starts with an empty
 * control.
 */
using System;
using System.Linq;
using ACSvcLib;
using ACSvcLib.Stubs;
using Xunit;

public class EventProviderTests
{
    private readonly ACSvcEventSource control = new ACSvcEventSource();
    private readonly _DACSvcEvents_EventProvider provider;
    private readonly _DACSvcEvents_Event events;

    public EventProviderTests()
    {
        provider = new _DACSvcEvents_EventProvider(control);
        events = provider;
    }

    /// <summary>
    /// The handler sets the code and joins prefix, command and data: 200, "done ", "GetStatus" and
    /// 7 give "done GetStatus:7".
    /// </summary>
    private static _DACSvcEvents_ClientDoCmdEventHandler Answering(int code, string prefix)
    {
        return (string strCmd, ref object pvarCmdData, ref int pRespCode, ref object pvarRespData) =>
        {
            pRespCode = code;
            pvarRespData = prefix + strCmd + ":" + pvarCmdData;
        };
    }

    [Fact]
    public void AddedHandlerGetsTheControlsCommandAndAnswersIt()
    {
        events.ClientDoCmd += Answering(200, "done ");

        Assert.Equal(1, control.Lookups);
        Assert.Single(control.Sinks);
        object reply;
        Assert.Equal(200, control.RaiseClientDoCmd("GetStatus", 7, out reply));
        Assert.Equal("done GetStatus:7", reply);
    }

    [Fact]
    public void RemoveTakesOnlyTheFirstSinkOfThatHandlerAndTheLastReleasesTheConnectionPoint()
    {
        var first = Answering(1, "a");
        var second = Answering(2, "b");
        events.ClientDoCmd += first;
        events.ClientDoCmd += second;
        events.ClientDoCmd += first;
        // SortedDictionary keys ascend, so cookies[0] and cookies[2] belong to the two additions
        // of first.
        int[] cookies = control.Sinks.Keys.ToArray();

        // A freshly built delegate equals no added handler, so no sink is unadvised.
        events.ClientDoCmd -= Answering(3, "unknown");
        Assert.Equal(cookies, control.Sinks.Keys);

        events.ClientDoCmd -= first;
        Assert.Equal(new[] { cookies[1], cookies[2] }, control.Sinks.Keys);
        events.ClientDoCmd -= first;
        object reply;
        // Only the sink of second remains, so the raise returns its code 2.
        Assert.Equal(2, control.RaiseClientDoCmd("x", null, out reply));

        // The last sink is unadvised, then the connection point goes to Marshal.ReleaseComObject,
        // which releases the control's real connection point; this stand-in is managed code, so
        // Mono refuses it as no COM object.
        var release = Assert.Throws<ArgumentException>(() => events.ClientDoCmd -= second);
        Assert.Empty(control.Sinks);
        Assert.Contains("Com object", release.Message);
        // All three additions reused the connection point found by the first lookup.
        Assert.Equal(1, control.Lookups);
    }

    [Fact]
    public void DisposeUnadvisesEverySinkLeft()
    {
        events.ClientDoCmd += Answering(1, "a");
        events.ClientDoCmd += Answering(2, "b");

        provider.Dispose();

        Assert.Empty(control.Sinks);
        events.ClientDoCmd += Answering(3, "c");
        // After Dispose, adding again needs a second lookup.
        Assert.Equal(2, control.Lookups);
        Assert.Single(control.Sinks);
    }
}
