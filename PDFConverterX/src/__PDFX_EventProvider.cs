/*
 * Connects OnError handlers to a COM connection point, giving each handler its own advised sink.
 * The point is found on the first add and released when the last sink is removed, so a later add
 * finds it again; add and remove both lock on the instance.
 */
#pragma warning disable CS8981, IDE1006

namespace PDFConverterX
{

internal sealed partial class __PDFX_EventProvider : __PDFX_Event, System.IDisposable
{
private System.Runtime.InteropServices.UCOMIConnectionPointContainer? m_ConnectionPointContainer;
private System.Collections.ArrayList? m_aEventSinkHelpers;
private System.Runtime.InteropServices.UCOMIConnectionPoint? m_ConnectionPoint;
private void Init()
{
// The GUID of __PDFX chooses which connection point the container returns.
System.Guid eventInterfaceId = typeof(__PDFX).GUID;
m_ConnectionPointContainer!.FindConnectionPoint(ref eventInterfaceId, out m_ConnectionPoint);
m_aEventSinkHelpers = new System.Collections.ArrayList();

}

public void add_OnError(__PDFX_OnErrorEventHandler handler)
{
System.Threading.Monitor.Enter(this);
try
{
if (m_ConnectionPoint == null)
{
Init();
}

__PDFX_SinkHelper sinkHelper = new __PDFX_SinkHelper();
// Advise stores the cookie in the sink, and remove_OnError passes it to Unadvise.
m_ConnectionPoint!.Advise(sinkHelper, out sinkHelper.m_dwCookie);

sinkHelper.m_OnErrorDelegate = handler;
m_aEventSinkHelpers!.Add(sinkHelper);

}

finally
{
System.Threading.Monitor.Exit(this);
}

}

public void remove_OnError(__PDFX_OnErrorEventHandler handler)
{
System.Threading.Monitor.Enter(this);
try
{
int count = m_aEventSinkHelpers?.Count ?? 0;
int index = 0;
if (0 < count)
{
do
{

__PDFX_SinkHelper sinkHelper = (__PDFX_SinkHelper)m_aEventSinkHelpers![index]!;
if (sinkHelper.m_OnErrorDelegate != null && sinkHelper.m_OnErrorDelegate.Equals(handler))
{
m_aEventSinkHelpers.RemoveAt(index);
m_ConnectionPoint!.Unadvise(sinkHelper.m_dwCookie);
// count was read before RemoveAt, so a count of 1 means the last sink is gone.
if (count > 1)
break;
else
{
System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
m_ConnectionPoint = null;
m_aEventSinkHelpers = null;
break;

}

}
index++;
}
while (index < count);
}

}

finally
{
System.Threading.Monitor.Exit(this);
}

}

public __PDFX_EventProvider(object connectionPointContainer)
{
// This cast throws InvalidCastException for an object without the container interface.
m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer)connectionPointContainer;
}

public void Dispose()
{
Finalize();
// This stops the garbage collector from running the finalizer again after the explicit call.
System.GC.SuppressFinalize(this);
}

}
}
