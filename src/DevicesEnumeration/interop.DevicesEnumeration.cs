/*
 * Declares the COM-facing types for a device enumerator: a read-only device list property, the
 * source interface with three device events, the .NET event interface, and the delegates behind
 * it. __DevicesEnum_SinkHelper is the object the COM source calls. Each sink holds one delegate
 * and the cookie of its own connection. The partial event provider maps each += and -= on
 * __DevicesEnum_Event onto its add_ and remove_ methods, and Finalize unadvises all sinks under
 * the same lock those methods take.
 */
namespace DevicesEnumeration
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// Read-only; the XML shape in the property's own comment is the only format information given.
    /// </summary>
    public interface _DevicesEnum
    {
        /// <summary>
        /// The boards plugged in, as XML: &lt;dl&gt;&lt;d&gt;&lt;sn&gt;serial&lt;/sn&gt;&lt;/d&gt;...&lt;/dl&gt;.
        /// </summary>
        string DevicesList { get; }
    }

    /// <summary>
    /// The coclass interface: VB's New creates its CoClass, here the managed stand-in (stubs/DevicesEnum.cs).
    /// </summary>
#pragma warning disable 0684 // CoClass without ComImport: the coclass is managed
    [CoClass(typeof(DevicesEnumClass))]
    public interface DevicesEnum : _DevicesEnum, __DevicesEnum_Event
    {
    }
#pragma warning restore 0684

    /// <summary>
    /// Source interface whose Guid the provider's Init passes to FindConnectionPoint; the DispIds 1
    /// to 3 select which sink method a raised event reaches.
    /// </summary>
    [ComImport, Guid("4A9FE45C-8169-4B7A-8197-74057809A42B"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __DevicesEnum
    {
        /// <summary>
        /// Both strings arrive as input-only BStrs, so handlers cannot pass changes back.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeviceIsArrived([In, MarshalAs(UnmanagedType.BStr)] string SN, [In, MarshalAs(UnmanagedType.BStr)] string Path);
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeviceIsRemoved([In, MarshalAs(UnmanagedType.BStr)] string SN, [In, MarshalAs(UnmanagedType.BStr)] string Path);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DevicesHaveChanged();
    }

    /// <summary>
    /// Names the source interface and the provider class that implements these events.
    /// </summary>
    [ComEventInterface(typeof(__DevicesEnum), typeof(__DevicesEnum_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __DevicesEnum_Event
    {
        event __DevicesEnum_DeviceIsArrivedEventHandler DeviceIsArrived;
        event __DevicesEnum_DeviceIsRemovedEventHandler DeviceIsRemoved;
        event __DevicesEnum_DevicesHaveChangedEventHandler DevicesHaveChanged;
    }

    [ComVisible(false)]
    public delegate void __DevicesEnum_DeviceIsArrivedEventHandler(string SN, string Path);

    [ComVisible(false)]
    public delegate void __DevicesEnum_DeviceIsRemovedEventHandler(string SN, string Path);

    [ComVisible(false)]
    public delegate void __DevicesEnum_DevicesHaveChangedEventHandler();

    /// <summary>
    /// Receives the COM source events; one instance is wired per subscription, and m_dwCookie holds
    /// its connection cookie, 0 while not connected.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DevicesEnum_SinkHelper : __DevicesEnum
    {
        /// <summary>
        /// An add_ call sets exactly one of these three fields, so each sink serves a single event;
        /// the remove_ methods find their sinks by which field is non-null.
        /// </summary>
        public __DevicesEnum_DeviceIsArrivedEventHandler m_DeviceIsArrivedDelegate;
        public __DevicesEnum_DeviceIsRemovedEventHandler m_DeviceIsRemovedDelegate;
        public __DevicesEnum_DevicesHaveChangedEventHandler m_DevicesHaveChangedDelegate;
        /// <summary>
        /// Set right after Advise and later passed to Unadvise; stays 0 only until Advise returns.
        /// </summary>
        public int m_dwCookie;
        internal __DevicesEnum_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_DeviceIsArrivedDelegate = null;
            this.m_DeviceIsRemovedDelegate = null;
            this.m_DevicesHaveChangedDelegate = null;
        }

        /// <summary>
        /// A call for an event whose delegate is null on this sink is ignored, which is why all
        /// three methods are safe on every sink.
        /// </summary>
        public void DeviceIsArrived(string SN, string Path)
        {
            if (this.m_DeviceIsArrivedDelegate != null)
            {
                this.m_DeviceIsArrivedDelegate(SN, Path);
            }
        }

        public void DeviceIsRemoved(string SN, string Path)
        {
            if (this.m_DeviceIsRemovedDelegate != null)
            {
                this.m_DeviceIsRemovedDelegate(SN, Path);
            }
        }

        public void DevicesHaveChanged()
        {
            if (this.m_DevicesHaveChangedDelegate != null)
            {
                this.m_DevicesHaveChangedDelegate();
            }
        }
    }

    /// <summary>
    /// The events of __DevicesEnum_Event go to the provider's add_ and remove_ methods.
    /// </summary>
    internal sealed partial class __DevicesEnum_EventProvider
    {
        /// <summary>
        /// Explicit implementation, so each += goes through add_ and creates a new sink and a new
        /// connection.
        /// </summary>
        event __DevicesEnum_DeviceIsArrivedEventHandler __DevicesEnum_Event.DeviceIsArrived { add { add_DeviceIsArrived(value); } remove { remove_DeviceIsArrived(value); } }
        event __DevicesEnum_DeviceIsRemovedEventHandler __DevicesEnum_Event.DeviceIsRemoved { add { add_DeviceIsRemoved(value); } remove { remove_DeviceIsRemoved(value); } }
        event __DevicesEnum_DevicesHaveChangedEventHandler __DevicesEnum_Event.DevicesHaveChanged { add { add_DevicesHaveChanged(value); } remove { remove_DevicesHaveChanged(value); } }

#pragma warning disable 0465 // Finalize as the type library importer writes it; Dispose calls it
        /// <summary>
        /// Detaches every sink still advised and releases the connection point.
        /// </summary>
        public void Finalize()
        {
            // Same lock the add_ and remove_ methods take, so teardown never runs halfway through
            // a subscription change.
            Monitor.Enter(this);
            try
            {
                // Null before the first add, after the last remove, or after an earlier Finalize;
                // in each case there is nothing to release.
                if (m_ConnectionPoint != null)
                {
                    // Covers the sinks of all three events, because they share one list and one
                    // connection point.
                    foreach (__DevicesEnum_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    // Releases the connection point that Init obtained; a later add looks it up
                    // again through Init.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    // Dropping the list as well matches remove_'s empty state, where both fields
                    // are null together.
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
#pragma warning restore 0465
    }
}
