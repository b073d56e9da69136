/*
 * Receives the control's event calls by implementing the events dispinterface and forwards each
 * one to the delegate in the matching slot. The event provider creates one sink per subscribed
 * handler, fills exactly one slot, advises the sink and keeps its cookie in m_dwCookie for the
 * later Unadvise. Every method checks its slot for null first, so calls for events the sink does
 * not serve do nothing.
 */
using System.Runtime.InteropServices;

namespace elrilia;

[TypeLibType(TypeLibTypeFlags.FHidden)]
[ClassInterface(ClassInterfaceType.None)]
public sealed class ICommXEvents_SinkHelper : ICommXEvents
{
    /// <summary>
    /// Connection cookie written by Advise. It is zero until then.
    /// </summary>
    public int m_dwCookie;

    public ICommXEvents_OnActivateEventHandler? m_OnActivateDelegate;

    public ICommXEvents_OnClickEventHandler? m_OnClickDelegate;

    public ICommXEvents_OnCreateEventHandler? m_OnCreateDelegate;

    public ICommXEvents_OnDblClickEventHandler? m_OnDblClickDelegate;

    public ICommXEvents_OnDestroyEventHandler? m_OnDestroyDelegate;

    public ICommXEvents_OnDeactivateEventHandler? m_OnDeactivateDelegate;

    public ICommXEvents_OnKeyPressEventHandler? m_OnKeyPressDelegate;

    public ICommXEvents_OnPaintEventHandler? m_OnPaintDelegate;

    public ICommXEvents_OnReceiveEventHandler? m_OnReceiveDelegate;

    public void OnActivate()
    {
        if (m_OnActivateDelegate is not null)
            m_OnActivateDelegate();
    }

    public void OnClick()
    {
        if (m_OnClickDelegate is not null)
            m_OnClickDelegate();
    }

    public void OnCreate()
    {
        if (m_OnCreateDelegate is not null)
            m_OnCreateDelegate();
    }

    public void OnDblClick()
    {
        if (m_OnDblClickDelegate is not null)
            m_OnDblClickDelegate();
    }

    public void OnDestroy()
    {
        if (m_OnDestroyDelegate is not null)
            m_OnDestroyDelegate();
    }

    public void OnDeactivate()
    {
        if (m_OnDeactivateDelegate is not null)
            m_OnDeactivateDelegate();
    }

    /// <summary>
    /// Key passes by reference through the delegate, so a handler's change reaches the control.
    /// </summary>
    public void OnKeyPress(ref short Key)
    {
        if (m_OnKeyPressDelegate is not null)
            m_OnKeyPressDelegate(ref Key);
    }

    public void OnPaint()
    {
        if (m_OnPaintDelegate is not null)
            m_OnPaintDelegate();
    }

    public void OnReceive(string DATA)
    {
        if (m_OnReceiveDelegate is not null)
            m_OnReceiveDelegate(DATA);
    }

    /// <summary>
    /// The constructor is internal, so only this assembly creates sinks. Every slot starts empty.
    /// </summary>
    internal ICommXEvents_SinkHelper()
    {
        m_dwCookie = 0;
        m_OnActivateDelegate = null;
        m_OnClickDelegate = null;
        m_OnCreateDelegate = null;
        m_OnDblClickDelegate = null;
        m_OnDestroyDelegate = null;
        m_OnDeactivateDelegate = null;
        m_OnKeyPressDelegate = null;
        m_OnPaintDelegate = null;
        m_OnReceiveDelegate = null;
    }
}
