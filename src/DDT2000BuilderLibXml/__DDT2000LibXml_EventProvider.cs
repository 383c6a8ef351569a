/*
 * Maps a COM connection point's events onto .NET delegates for the WarningInfo event. Each added
 * handler gets its own sink helper, which is registered with the connection point; the returned
 * cookie is kept so that removing the handler can unregister that helper. Adds and removes lock on
 * the instance. The connection point and helper list are set up on the first add and dropped again
 * when the last helper is removed.
 */
using System.Collections;
using System.Runtime.InteropServices;
using System.Threading;

namespace DDT2000BuilderLibXml
{
    internal sealed partial class __DDT2000LibXml_EventProvider : __DDT2000LibXml_Event, System.IDisposable
    {
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;

        private UCOMIConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            UCOMIConnectionPoint pICP = null;
            // The event interface's id, passed to FindConnectionPoint to select the event
            // connection point.
            System.Guid sourceInterfaceId = typeof(__DDT2000LibXml).GUID;
            // The event interface's GUID selects the connection point; Init runs only while
            // m_ConnectionPoint is null.
            m_ConnectionPointContainer.FindConnectionPoint(ref sourceInterfaceId, out pICP);
            m_ConnectionPoint = pICP;
            m_aEventSinkHelpers = new ArrayList();
        }

        public void add_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                __DDT2000LibXml_SinkHelper sinkHelper = new __DDT2000LibXml_SinkHelper();
                int pdwCookie = 0;
                // The cookie returned here identifies this one subscription and is the only key
                // later passed to Unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                sinkHelper.m_WarningInfoDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void remove_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // A null list means nothing is subscribed, so the loop is skipped and the call
                // does nothing.
                int Count = (m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count;
                int i = 0;
                if (0 < Count)
                {
                    do
                    {
                        __DDT2000LibXml_SinkHelper sinkHelper = (__DDT2000LibXml_SinkHelper) m_aEventSinkHelpers[i];
                        // Only the first matching helper is removed per call, because of the
                        // break, so a handler added twice needs two removes.
                        if ((sinkHelper.m_WarningInfoDelegate != null) && (sinkHelper.m_WarningInfoDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Count was read before RemoveAt, so 1 means the list is now empty;
                            // releasing and nulling the connection point makes the next add call
                            // Init again.
                            if (Count <= 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        i++;
                    } while (i < Count);
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public __DDT2000LibXml_EventProvider(object connectionPointContainer)
        {
            // The cast throws if the object lacks the container interface; the connection point
            // lookup waits until the first add.
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer) connectionPointContainer;
        }

        public void Dispose()
        {
            // Calls Finalize directly, then suppresses the finalizer so the GC does not run it
            // again.
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
}
