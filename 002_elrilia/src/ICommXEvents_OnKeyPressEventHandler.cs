/*
 * Handler for OnKeyPress; it may change the key it is given.
 */
using System.Runtime.InteropServices;

namespace elrilia;

[ComVisible(false)]
public delegate void ICommXEvents_OnKeyPressEventHandler([In] [Out] ref short Key);
