using System.Runtime.InteropServices;

namespace elrilia;

/// <summary>
/// The managed face of ICommXEvents. Adding a handler makes the runtime create the event provider
/// named here over the control.
/// </summary>
[ComVisible(false)]
[TypeLibType(TypeLibTypeFlags.FHidden)]
[ComEventInterface(typeof(ICommXEvents), typeof(ICommXEvents_EventProvider))]
public interface ICommXEvents_Event
{
    event ICommXEvents_OnActivateEventHandler OnActivate;

    event ICommXEvents_OnClickEventHandler OnClick;

    event ICommXEvents_OnCreateEventHandler OnCreate;

    event ICommXEvents_OnDblClickEventHandler OnDblClick;

    event ICommXEvents_OnDestroyEventHandler OnDestroy;

    event ICommXEvents_OnDeactivateEventHandler OnDeactivate;

    event ICommXEvents_OnKeyPressEventHandler OnKeyPress;

    event ICommXEvents_OnPaintEventHandler OnPaint;

    event ICommXEvents_OnReceiveEventHandler OnReceive;
}
