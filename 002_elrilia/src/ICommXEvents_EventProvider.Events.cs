/*
 * Forwards each of the nine events of ICommXEvents_Event to the provider's add_ and remove_
 * methods of the same name, so adding a handler goes through the provider and never through a
 * field here. Finalize undoes all of that subscription work at once. It reads two shared fields,
 * the connection point and the list of sink helpers that each hold an advise cookie, and leaves
 * both null. Once that is done, a later call returns at once.
 */
using System.Runtime.InteropServices;
using System.Threading;

namespace elrilia;

internal sealed partial class ICommXEvents_EventProvider
{
    event ICommXEvents_OnActivateEventHandler ICommXEvents_Event.OnActivate
    {
        add => add_OnActivate(value);
        remove => remove_OnActivate(value);
    }

    event ICommXEvents_OnClickEventHandler ICommXEvents_Event.OnClick
    {
        add => add_OnClick(value);
        remove => remove_OnClick(value);
    }

    event ICommXEvents_OnCreateEventHandler ICommXEvents_Event.OnCreate
    {
        add => add_OnCreate(value);
        remove => remove_OnCreate(value);
    }

    event ICommXEvents_OnDblClickEventHandler ICommXEvents_Event.OnDblClick
    {
        add => add_OnDblClick(value);
        remove => remove_OnDblClick(value);
    }

    event ICommXEvents_OnDestroyEventHandler ICommXEvents_Event.OnDestroy
    {
        add => add_OnDestroy(value);
        remove => remove_OnDestroy(value);
    }

    event ICommXEvents_OnDeactivateEventHandler ICommXEvents_Event.OnDeactivate
    {
        add => add_OnDeactivate(value);
        remove => remove_OnDeactivate(value);
    }

    event ICommXEvents_OnKeyPressEventHandler ICommXEvents_Event.OnKeyPress
    {
        add => add_OnKeyPress(value);
        remove => remove_OnKeyPress(value);
    }

    event ICommXEvents_OnPaintEventHandler ICommXEvents_Event.OnPaint
    {
        add => add_OnPaint(value);
        remove => remove_OnPaint(value);
    }

    event ICommXEvents_OnReceiveEventHandler ICommXEvents_Event.OnReceive
    {
        add => add_OnReceive(value);
        remove => remove_OnReceive(value);
    }

    /// <summary>
    /// Unadvises every sink still on the list and releases the connection point. C# can't call a
    /// destructor, so Dispose calls this plain method of the same name.
    /// </summary>
#pragma warning disable CS0465
    public void Finalize()
#pragma warning restore CS0465
    {
        // Locking on the provider instance keeps two calls to Finalize from interleaving, since
        // both would walk and then null the same fields.
        Monitor.Enter(this);
        try
        {
            // The connection point stays null until one is held and is nulled below, so a second
            // call, or a call with nothing to release, returns here.
            if (m_ConnectionPoint == null)
                return;
            // The null-forgiving operator relies on the sink list being set whenever the
            // connection point is, and each helper's cookie identifies its own advise to the
            // connection point.
            foreach (ICommXEvents_SinkHelper aEventSinkHelper in m_aEventSinkHelpers!)
                m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
            // The connection point is released only after every sink has been unadvised through
            // it, because it is needed for those calls.
            Marshal.ReleaseComObject(m_ConnectionPoint);
            m_ConnectionPoint = null;
            m_aEventSinkHelpers = null;
        }
        finally
        {
            Monitor.Exit(this);
        }
    }
}
