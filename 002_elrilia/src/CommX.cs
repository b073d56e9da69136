using System.Runtime.InteropServices;

namespace elrilia;

/// <summary>
/// The coclass interface: a client writes new CommX(), and COM creates CommXClass behind it.
/// </summary>
[ComImport]
[Guid("2A292623-1FE3-49F4-B209-F0A0493B1B5A")]
[CoClass(typeof(CommXClass))]
public interface CommX : ICommX, ICommXEvents_Event
{
}
