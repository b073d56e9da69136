/*
 * Print scaling numbers 0 to 2, passed through COM as integers.
 */
using System;
using System.Runtime.InteropServices;

namespace elrilia;

[Guid("A36887FC-3A16-4DB8-B127-AF2EA0A885E6")]
public enum TxPrintScale : int
{
    poNone = 0,
    poProportional = 1,
    poPrintToFit = 2,
}
