// Stand-in for the CommX ActiveX control, which needs COM and Windows: a loopback plug in place of
// the serial line. It also does the runtime's part for events, creating the event provider that
// ICommXEvents_Event names over itself, and serves the provider's connection point.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using stdole;

namespace elrilia.Stubs;

public sealed class CommXStandIn : CommX, IConnectionPointContainer, IConnectionPoint
{
    private readonly ICommXEvents_Event events;
    private readonly Dictionary<int, ICommXEvents> sinks = new();
    private int lastCookie;
    private IFontDisp? font;
    private bool isOpen;
    private bool dtr;

    public CommXStandIn()
    {
        var eventInterface = typeof(ICommXEvents_Event).GetCustomAttribute<ComEventInterfaceAttribute>();
        events = (ICommXEvents_Event)Activator.CreateInstance(eventInterface.EventProvider,
            BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
    }

    public IFontDisp get_Font() => font!;

    public void let_Font(IFontDisp Value) => font = Value;

    public void set_Font(ref IFontDisp Value) => font = Value;

    public void AboutBox() => Console.WriteLine("CommX stand-in: a loopback plug in place of the serial-line control");

    public void OPEN() => isOpen = true;

    public void CLOSE() => isOpen = false;

    public void SETDTR(bool Value) => dtr = Value;

    public void SEND(string DATA)
    {
        if (!isOpen)
            return;
        foreach (ICommXEvents sink in sinks.Values.ToList())
            sink.OnReceive(DATA);
    }

    public event ICommXEvents_OnActivateEventHandler OnActivate { add => events.OnActivate += value; remove => events.OnActivate -= value; }

    public event ICommXEvents_OnClickEventHandler OnClick { add => events.OnClick += value; remove => events.OnClick -= value; }

    public event ICommXEvents_OnCreateEventHandler OnCreate { add => events.OnCreate += value; remove => events.OnCreate -= value; }

    public event ICommXEvents_OnDblClickEventHandler OnDblClick { add => events.OnDblClick += value; remove => events.OnDblClick -= value; }

    public event ICommXEvents_OnDestroyEventHandler OnDestroy { add => events.OnDestroy += value; remove => events.OnDestroy -= value; }

    public event ICommXEvents_OnDeactivateEventHandler OnDeactivate { add => events.OnDeactivate += value; remove => events.OnDeactivate -= value; }

    public event ICommXEvents_OnKeyPressEventHandler OnKeyPress { add => events.OnKeyPress += value; remove => events.OnKeyPress -= value; }

    public event ICommXEvents_OnPaintEventHandler OnPaint { add => events.OnPaint += value; remove => events.OnPaint -= value; }

    public event ICommXEvents_OnReceiveEventHandler OnReceive { add => events.OnReceive += value; remove => events.OnReceive -= value; }

    public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
    {
        if (riid != typeof(ICommXEvents).GUID)
            throw new COMException("No connection point for " + riid, unchecked((int)0x80040200));
        ppCP = this;
    }

    public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotSupportedException();

    public void Advise(object pUnkSink, out int pdwCookie)
    {
        pdwCookie = ++lastCookie;
        // The cast throws InvalidCastException for a sink that does not implement ICommXEvents,
        // whereas a COM connection point reports that it cannot connect instead.
        sinks.Add(pdwCookie, (ICommXEvents)pUnkSink);
    }

    /// <summary>
    /// An unknown cookie is silently ignored here, while a COM connection point returns a
    /// no-connection error for it.
    /// </summary>
    public void Unadvise(int dwCookie) => sinks.Remove(dwCookie);

    public void GetConnectionInterface(out Guid pIID) => pIID = typeof(ICommXEvents).GUID;

    public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = this;

    public void EnumConnections(out IEnumConnections ppEnum) => throw new NotSupportedException();
}
