/*
 * Border style numbers 0 to 3. The integer values are what cross COM.
 */
using System;
using System.Runtime.InteropServices;

namespace elrilia;

[Guid("641D8F3E-80AB-4CC4-A7BB-3BC760E32057")]
public enum TxActiveFormBorderStyle : int
{
    afbNone = 0,
    afbSingle = 1,
    afbSunken = 2,
    afbRaised = 3,
}
