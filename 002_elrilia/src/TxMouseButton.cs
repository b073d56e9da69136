/*
 * Mouse button numbers 0 to 2, passed through COM as integers.
 */
using System;
using System.Runtime.InteropServices;

namespace elrilia;

[Guid("FB8F8A4D-8769-4010-A5DD-028DEAA75D8F")]
public enum TxMouseButton : int
{
    mbLeft = 0,
    mbRight = 1,
    mbMiddle = 2,
}
