/*
 * Bridges a COM connection point to .NET-style add and remove methods for three device events. The
 * constructor stores the connection point container, and the first add call runs Init, which finds
 * the connection point for the GUID of __DevicesEnum and creates the sink list. Each add creates
 * its own __DevicesEnum_SinkHelper holding one handler, advises it to the connection point and
 * keeps the returned cookie in that helper. Each remove finds the first helper whose delegate for
 * that event equals the handler and unadvises it by cookie. When that helper was the only one,
 * remove also releases the connection point so the next add starts over, and all add and remove
 * calls lock on the provider instance.
 */
namespace DevicesEnumeration {
    using System;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// An event provider
    /// </summary>
    [ComVisibleAttribute(false)]
    [CLSCompliantAttribute(false)]
    internal sealed partial class __DevicesEnum_EventProvider : __DevicesEnum_Event, IDisposable {
        
        /// <summary>
        /// Set only by the constructor; Init queries it each time the connection point has to be
        /// found again.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one helper per subscribed handler across all three events, in subscription order;
        /// null before the first add and after the last helper is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add and again after the last helper is removed; the add methods
        /// treat null as the signal to call Init.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Called only from an add method, under the lock, when m_ConnectionPoint is null; it also
        /// replaces the sink list with a new empty one.
        /// </summary>
        private void Init() {
            UCOMIConnectionPoint tmp = null;
            Guid g = typeof(__DevicesEnum).GUID;
            // FindConnectionPoint takes the GUID by reference, hence the local copy g.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            m_ConnectionPoint = tmp;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void add_DeviceIsRemoved(__DevicesEnum_DeviceIsRemovedEventHandler eventHandler) {
            // Locking on this keeps concurrent add and remove calls from interleaving between
            // Init, Advise and the list update.
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __DevicesEnum_SinkHelper eventSinkHelper = new __DevicesEnum_SinkHelper();
                int cookie = 0;
                // Advise registers the helper as a sink and returns a cookie for this one
                // subscription, which the matching remove method later passes to Unadvise.
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Only this event's delegate is set, so the helper's other delegate fields stay
                // null and the other remove methods skip it.
                eventSinkHelper.m_DeviceIsRemovedDelegate = eventHandler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void remove_DeviceIsRemoved(__DevicesEnum_DeviceIsRemovedEventHandler eventHandler) {
            System.Threading.Monitor.Enter(this);
            try {
                // A null list gives zero and skips the loop, so removing a handler that was never
                // added, or removing after everything was removed, does nothing.
                int eventCount = ((m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count);
                int index = 0;
                // The scan runs from the front and stops at the first match, so if the same
                // handler was added twice, one remove call drops only one subscription.
                if ((index < eventCount)) {
                    do {
                        __DevicesEnum_SinkHelper eventSinkHelper = ((__DevicesEnum_SinkHelper)(m_aEventSinkHelpers[index]));
                        System.Delegate multicastEventSinkDelegate = eventSinkHelper.m_DeviceIsRemovedDelegate;
                        if ((multicastEventSinkDelegate != null)) {
                            // Delegate.Equals compares target and method, so a separate delegate
                            // instance wrapping the same method on the same object still matches.
                            if (multicastEventSinkDelegate.Equals(eventHandler)) {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                // eventCount is the count taken before RemoveAt, so 1 means the
                                // list is now empty; with a single DeviceIsRemoved handler,
                                // removing it releases the connection point, nulls both fields,
                                // and the next add calls Init again.
                                if ((eventCount == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                // Leaving right after the removal keeps the loop from reading past
                                // the shortened list, since eventCount is not updated.
                                break;
                            }
                        }
                        index = (index + 1);
                    }
                    while ((index < eventCount));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void add_DeviceIsArrived(__DevicesEnum_DeviceIsArrivedEventHandler eventHandler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __DevicesEnum_SinkHelper eventSinkHelper = new __DevicesEnum_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Same locking, lazy Init, per-handler sink and cookie steps as
                // add_DeviceIsRemoved, with the handler kept in the arrival delegate field.
                eventSinkHelper.m_DeviceIsArrivedDelegate = eventHandler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void remove_DeviceIsArrived(__DevicesEnum_DeviceIsArrivedEventHandler eventHandler) {
            System.Threading.Monitor.Enter(this);
            try {
                int eventCount = ((m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count);
                int index = 0;
                if ((index < eventCount)) {
                    do {
                        __DevicesEnum_SinkHelper eventSinkHelper = ((__DevicesEnum_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Helpers created by the other two add methods have null here and are
                        // passed over.
                        System.Delegate multicastEventSinkDelegate = eventSinkHelper.m_DeviceIsArrivedDelegate;
                        if ((multicastEventSinkDelegate != null)) {
                            if (multicastEventSinkDelegate.Equals(eventHandler)) {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                // As in remove_DeviceIsRemoved, 1 is the count before removal, so
                                // this releases the connection point once no helper of any event
                                // remains.
                                if ((eventCount == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                        index = (index + 1);
                    }
                    while ((index < eventCount));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void add_DevicesHaveChanged(__DevicesEnum_DevicesHaveChangedEventHandler eventHandler) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((m_ConnectionPoint == null)) {
                    this.Init();
                }
                __DevicesEnum_SinkHelper eventSinkHelper = new __DevicesEnum_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(eventSinkHelper, out cookie);
                eventSinkHelper.m_dwCookie = cookie;
                // Helpers for this event share the same list and connection point as the other two
                // events.
                eventSinkHelper.m_DevicesHaveChangedDelegate = eventHandler;
                m_aEventSinkHelpers.Add(eventSinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// An event to the interface __DevicesEnum_EventProvider
        /// </summary>
        public void remove_DevicesHaveChanged(__DevicesEnum_DevicesHaveChangedEventHandler eventHandler) {
            System.Threading.Monitor.Enter(this);
            try {
                int eventCount = ((m_aEventSinkHelpers == null) ? 0 : m_aEventSinkHelpers.Count);
                int index = 0;
                if ((index < eventCount)) {
                    do {
                        __DevicesEnum_SinkHelper eventSinkHelper = ((__DevicesEnum_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Only helpers created by add_DevicesHaveChanged carry a non-null delegate
                        // here.
                        System.Delegate multicastEventSinkDelegate = eventSinkHelper.m_DevicesHaveChangedDelegate;
                        if ((multicastEventSinkDelegate != null)) {
                            if (multicastEventSinkDelegate.Equals(eventHandler)) {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                                if ((eventCount == 1)) {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                        index = (index + 1);
                    }
                    while ((index < eventCount));
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Constructor
        /// </summary>
        public __DevicesEnum_EventProvider(object connectionPointContainer) {
            // The cast throws InvalidCastException if the object does not implement
            // UCOMIConnectionPointContainer; no connection point is looked up until the first add.
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(connectionPointContainer));
        }
        
        /// <summary>
        /// Releases the event connections
        /// </summary>
        public void Dispose() {
            // Teardown is left to Finalize, and SuppressFinalize afterwards keeps the runtime from
            // calling the finalizer again later.
            this.Finalize();
            GC.SuppressFinalize(this);
        }
    }
}
