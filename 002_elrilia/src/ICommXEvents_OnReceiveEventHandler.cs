/*
 * Handler for OnReceive, getting the control's BSTR as a string.
 */
using System.Runtime.InteropServices;

namespace elrilia;

[ComVisible(false)]
public delegate void ICommXEvents_OnReceiveEventHandler([MarshalAs(UnmanagedType.BStr)] [In] string DATA);
