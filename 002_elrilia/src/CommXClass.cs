/*
 * Declares the managed face of a COM control. The runtime creates the object from the class GUID,
 * and the object implements every member here, so no managed code runs. Work is done through OPEN,
 * CLOSE, SEND and SETDTR. Results come back as events from the ICommXEvents source interface, with
 * OnReceive delivering a string.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace elrilia;

[Guid("04BC31EB-05CF-4E6C-B1DE-CA42964D51B8")]
[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
[ComImport]
[ClassInterface(ClassInterfaceType.None)]
[ComSourceInterfaces("elrilia.ICommXEvents\0\0")]
public class CommXClass : ICommX, CommX, ICommXEvents_Event
{
    /// <summary>
    /// Dispatch ID -512 is the standard font property and is shared by this getter and both
    /// setters. The get_, let_ and set_ name prefixes decide which kind of property call is made.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(-512)]
    [return: MarshalAs(UnmanagedType.Interface)]
    [return: ComAliasName("stdole.IFontDisp")]
    public virtual extern IFontDisp get_Font();

    /// <summary>
    /// let_Font passes the font by value as a property put. set_Font below passes it by reference
    /// as a put-by-reference.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(-512)]
    public virtual extern void let_Font([MarshalAs(UnmanagedType.Interface)] [In] [ComAliasName("stdole.IFontDisp")] IFontDisp Value);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    [DispId(-512)]
    public virtual extern void set_Font([MarshalAs(UnmanagedType.Interface)] [In] [ComAliasName("stdole.IFontDisp")] ref IFontDisp Value);

    /// <summary>
    /// -552 is the standard about-box dispatch ID.
    /// </summary>
    [DispId(-552)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void AboutBox();

    [DispId(18)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void OPEN();

    [DispId(19)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void CLOSE();

    /// <summary>
    /// The string is marshaled as a BSTR, so a null reference arrives at the control as a null
    /// BSTR.
    /// </summary>
    [DispId(20)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void SEND([MarshalAs(UnmanagedType.BStr)] [In] string DATA);

    [DispId(26)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    public virtual extern void SETDTR([In] bool Value);

    public virtual extern event ICommXEvents_OnActivateEventHandler OnActivate;

    public virtual extern event ICommXEvents_OnClickEventHandler OnClick;

    public virtual extern event ICommXEvents_OnCreateEventHandler OnCreate;

    public virtual extern event ICommXEvents_OnDblClickEventHandler OnDblClick;

    public virtual extern event ICommXEvents_OnDestroyEventHandler OnDestroy;

    public virtual extern event ICommXEvents_OnDeactivateEventHandler OnDeactivate;

    public virtual extern event ICommXEvents_OnKeyPressEventHandler OnKeyPress;

    public virtual extern event ICommXEvents_OnPaintEventHandler OnPaint;

    public virtual extern event ICommXEvents_OnReceiveEventHandler OnReceive;
}
