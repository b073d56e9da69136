/*
 * Turns .NET event subscriptions into COM connection-point advises on the control's events
 * interface. The constructor keeps the control as a connection point container, and the first add_
 * call looks up the connection point. Every add_ creates a fresh sink, advises it, stores the
 * cookie in it and keeps it in one shared list. Each remove_ finds the first sink holding an equal
 * delegate for that event, drops it and unadvises its cookie. When that sink was the last one, the
 * connection point is released and the next add_ starts over, with all calls serialized on a lock
 * on the provider itself.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace elrilia;

internal sealed partial class ICommXEvents_EventProvider : ICommXEvents_Event, IDisposable
{
    /// <summary>
    /// Set once by the constructor and never cleared, so Init can run again after a full release.
    /// </summary>
    private IConnectionPointContainer? m_ConnectionPointContainer;
    /// <summary>
    /// Holds every advised sink, whichever event it serves. It is null until Init and null again
    /// after the last sink is removed.
    /// </summary>
    private ArrayList? m_aEventSinkHelpers;
    /// <summary>
    /// Null means no sink is advised, and each add_ uses that to decide whether to call Init.
    /// </summary>
    private IConnectionPoint? m_ConnectionPoint;

    /// <summary>
    /// Called lazily under the monitor by the first add_ call, or again after the last remove_ has
    /// released the connection point. The events interface IID is what FindConnectionPoint looks up.
    /// </summary>
    private void Init()
    {
        Guid riid = typeof(ICommXEvents).GUID;
        m_ConnectionPointContainer.FindConnectionPoint(ref riid, out m_ConnectionPoint);
        // The list is created after the lookup, so whenever m_ConnectionPoint has been set by a
        // successful Init, the list exists too.
        m_aEventSinkHelpers = new ArrayList();
    }

    public void add_OnActivate(ICommXEvents_OnActivateEventHandler h)
    {
        // The lock is the provider instance, shared by every add_ and remove_ method, so the lazy
        // Init, the Advise calls and the list updates never interleave.
        Monitor.Enter(this);
        try
        {
            // Connects lazily on the first subscription, or on the first one after a full release.
            if (m_ConnectionPoint == null)
                Init();
            // Each handler gets its own sink with only one delegate slot filled. The control calls
            // every advised sink for every event, and the sink's null checks make the other events
            // do nothing.
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            // Advise hands the sink to the control and writes the connection cookie straight into
            // the sink, where remove_ later reads it. If Advise throws, the sink is never added to
            // the list, and the finally block still releases the lock.
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            // The delegate is stored after Advise, so a callback arriving in between finds the
            // slot null and is ignored.
            pUnkSink.m_OnActivateDelegate = h;
            // Adding the same handler twice advises two sinks. The handler then runs twice per
            // event and needs two remove calls.
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    public void remove_OnActivate(ICommXEvents_OnActivateEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            // Nothing is subscribed, or everything has already been removed, so there is nothing
            // to undo.
            if (m_aEventSinkHelpers == null)
                return;
            // count is read before the removal, so it still includes the sink about to be dropped.
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                // Delegate equality compares target and method, so a new delegate built from the
                // same method matches the one passed to add_. A null h matches nothing, and the
                // call does nothing.
                if (aEventSinkHelper.m_OnActivateDelegate != null && aEventSinkHelper.m_OnActivateDelegate.Equals(h))
                {
                    // The loop breaks right after this removal, so the shifted indexes and the
                    // stale count are never used.
                    m_aEventSinkHelpers.RemoveAt(index);
                    // The cookie that Advise stored in this sink tells the control which sink to
                    // stop calling.
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    // Worked case: with one OnActivate sink and one OnClick sink, removing
                    // OnActivate sees count 2 and keeps the connection. Removing OnClick
                    // afterwards sees count 1 and releases it.
                    if (count <= 1)
                    {
                        // Drops the runtime's reference to the connection point. Nulling both
                        // fields makes the next add_ run Init again and keeps remove_ calls on the
                        // early return.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    // Only the first matching sink is removed per call.
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnClick slot of a new sink.
    /// </summary>
    public void add_OnClick(ICommXEvents_OnClickEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnClickDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnClick slot. Because the list holds sinks
    /// for every event, the connection stays open while a handler of any event remains.
    /// </summary>
    public void remove_OnClick(ICommXEvents_OnClickEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnClickDelegate != null && aEventSinkHelper.m_OnClickDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnCreate slot.
    /// </summary>
    public void add_OnCreate(ICommXEvents_OnCreateEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnCreateDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnCreate slot.
    /// </summary>
    public void remove_OnCreate(ICommXEvents_OnCreateEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnCreateDelegate != null && aEventSinkHelper.m_OnCreateDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnDblClick slot.
    /// </summary>
    public void add_OnDblClick(ICommXEvents_OnDblClickEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnDblClickDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnDblClick slot.
    /// </summary>
    public void remove_OnDblClick(ICommXEvents_OnDblClickEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnDblClickDelegate != null && aEventSinkHelper.m_OnDblClickDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnDestroy slot.
    /// </summary>
    public void add_OnDestroy(ICommXEvents_OnDestroyEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnDestroyDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnDestroy slot.
    /// </summary>
    public void remove_OnDestroy(ICommXEvents_OnDestroyEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnDestroyDelegate != null && aEventSinkHelper.m_OnDestroyDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnDeactivate slot.
    /// </summary>
    public void add_OnDeactivate(ICommXEvents_OnDeactivateEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnDeactivateDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnDeactivate slot.
    /// </summary>
    public void remove_OnDeactivate(ICommXEvents_OnDeactivateEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnDeactivateDelegate != null && aEventSinkHelper.m_OnDeactivateDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnKeyPress slot. The sink hands this handler the
    /// key by reference, so a change the handler makes goes back to the control.
    /// </summary>
    public void add_OnKeyPress(ICommXEvents_OnKeyPressEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnKeyPressDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnKeyPress slot.
    /// </summary>
    public void remove_OnKeyPress(ICommXEvents_OnKeyPressEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnKeyPressDelegate != null && aEventSinkHelper.m_OnKeyPressDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnPaint slot.
    /// </summary>
    public void add_OnPaint(ICommXEvents_OnPaintEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnPaintDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnPaint slot.
    /// </summary>
    public void remove_OnPaint(ICommXEvents_OnPaintEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnPaintDelegate != null && aEventSinkHelper.m_OnPaintDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same steps as add_OnActivate, filling the OnReceive slot. This handler gets the control's
    /// BSTR as a managed string.
    /// </summary>
    public void add_OnReceive(ICommXEvents_OnReceiveEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_ConnectionPoint == null)
                Init();
            ICommXEvents_SinkHelper pUnkSink = new ICommXEvents_SinkHelper();
            m_ConnectionPoint.Advise(pUnkSink, out pUnkSink.m_dwCookie);
            pUnkSink.m_OnReceiveDelegate = h;
            m_aEventSinkHelpers.Add(pUnkSink);
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// Same search as remove_OnActivate, matching on the OnReceive slot.
    /// </summary>
    public void remove_OnReceive(ICommXEvents_OnReceiveEventHandler h)
    {
        Monitor.Enter(this);
        try
        {
            if (m_aEventSinkHelpers == null)
                return;
            int count = m_aEventSinkHelpers.Count;
            for (int index = 0; index < count; ++index)
            {
                ICommXEvents_SinkHelper aEventSinkHelper = (ICommXEvents_SinkHelper)m_aEventSinkHelpers[index];
                if (aEventSinkHelper.m_OnReceiveDelegate != null && aEventSinkHelper.m_OnReceiveDelegate.Equals(h))
                {
                    m_aEventSinkHelpers.RemoveAt(index);
                    m_ConnectionPoint.Unadvise(aEventSinkHelper.m_dwCookie);
                    if (count <= 1)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    break;
                }
            }
        }
        finally
        {
            Monitor.Exit(this);
        }
    }

    /// <summary>
    /// The cast throws InvalidCastException when the object is not a connection point container, so
    /// a wrong argument fails here rather than at the first add_.
    /// </summary>
    public ICommXEvents_EventProvider(object pContainer)
    {
        m_ConnectionPointContainer = (IConnectionPointContainer)pContainer;
    }

    public void Dispose()
    {
        this.Finalize();
        // Tells the garbage collector not to run the finalizer again once Dispose has run.
        GC.SuppressFinalize(this);
    }
}
