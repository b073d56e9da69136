using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace elrilia;

/// <summary>
/// The flags mark this as a dual, dispatchable interface. The member order and dispatch
/// IDs must match the type library for the vtable calls to line up.
/// </summary>
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
[Guid("2A292623-1FE3-49F4-B209-F0A0493B1B5A")]
[ComImport]
public interface ICommX
{
    /// <summary>
    /// The font property is exposed as three accessors that share DispId -512: get, put by value,
    /// and put by reference.
    /// </summary>
    [DispId(-512)]
    [SpecialName]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    [return: ComAliasName("stdole.IFontDisp")]
    IFontDisp get_Font();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(-512)]
    void let_Font([MarshalAs(UnmanagedType.Interface)] [In] [ComAliasName("stdole.IFontDisp")] IFontDisp Value);

    [DispId(-512)]
    [SpecialName]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void set_Font([MarshalAs(UnmanagedType.Interface)] [In] [ComAliasName("stdole.IFontDisp")] ref IFontDisp Value);

    [DispId(-552)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void AboutBox();

    [DispId(18)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void OPEN();

    [DispId(19)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void CLOSE();

    /// <summary>
    /// The BStr marshalling must match the type library declaration, or the control receives
    /// garbage.
    /// </summary>
    [DispId(20)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void SEND([MarshalAs(UnmanagedType.BStr)] [In] string DATA);

    [DispId(26)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void SETDTR([In] bool Value);
}
