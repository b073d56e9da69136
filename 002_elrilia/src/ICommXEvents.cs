/*
 * Defines the callbacks the control raises as a dispinterface. A sink implementing it is advised
 * on the control's connection point, and the control then calls each method through IDispatch by
 * its DispId. PreserveSig keeps every member's signature exactly as declared.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace elrilia;

/// <summary>
/// InterfaceIsIDispatch makes this a dispinterface, so events arrive through IDispatch.Invoke and are
/// matched by DispId rather than by member order.
/// </summary>
[ComImport]
[TypeLibType(TypeLibTypeFlags.FDispatchable)]
[Guid("2341B69C-F11A-4C2C-803F-BA67B0D05165")]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
public interface ICommXEvents
{
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [DispId(1)]
    void OnActivate();

    [DispId(2)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnClick();

    [DispId(3)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnCreate();

    /// <summary>
    /// DispIds skip numbers here, with 4 unused, so each member's ID must match the control's own
    /// definition rather than be counted in order.
    /// </summary>
    [DispId(5)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnDblClick();

    [DispId(6)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnDestroy();

    [DispId(7)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnDeactivate();

    /// <summary>
    /// Key is passed in both directions, so a handler can change the value and the control reads
    /// the new value after the call returns.
    /// </summary>
    [DispId(11)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnKeyPress([In] [Out] ref short Key);

    [DispId(16)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnPaint();

    [DispId(17)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void OnReceive([MarshalAs(UnmanagedType.BStr)] [In] string DATA);
}
