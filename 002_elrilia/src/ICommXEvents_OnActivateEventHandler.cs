/*
 * Handler shape for the control's parameterless OnActivate callback.
 */
using System.Runtime.InteropServices;

namespace elrilia;

[ComVisible(false)]
public delegate void ICommXEvents_OnActivateEventHandler();
