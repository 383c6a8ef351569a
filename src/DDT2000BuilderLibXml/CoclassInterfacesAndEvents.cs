/*
 * Declares the interop surface for a COM type library: dual class interfaces with no members
 * listed, coclass interfaces that pair each class interface Guid with a managed class through
 * CoClass, further library interfaces, and the WarningInfo event plumbing. A COM source raises
 * WarningInfo by calling a __DDT2000LibXml_SinkHelper through IDispatch. The sink forwards the
 * message by reference to its one delegate, so a handler can rewrite the text and the source sees
 * the new text. Each sink keeps the cookie it was advised with. The event provider's Finalize uses
 * those cookies under a lock on the provider to unadvise every sink and release the connection
 * point.
 */
namespace DDT2000BuilderLibXml
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Threading;

    // Class interfaces of the type library (dual, hidden). Their members are reached through the
    // coclasses, so only the names are declared here.
    [ComImport, Guid("356316F0-55D3-4A21-963B-207D251D3970"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _DisplayItems : IEnumerable { }
    [ComImport, Guid("6AE934C4-7D7C-4EC3-9BC4-9E8905B233DC"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _FunctionItem { }
    [ComImport, Guid("40DA6FED-AC8E-428A-8838-9CFE48C45999"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _FunctionItems : IEnumerable { }
    [ComImport, Guid("CE43D408-2B4C-48A2-92FC-77C81F05C421"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _LabelItem { }
    [ComImport, Guid("33DB06BD-0884-4767-83D3-D4095E5F4A5E"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _LabelItems : IEnumerable { }
    [ComImport, Guid("49CA0792-A95F-4897-9A18-977ECDBC905F"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _OrganeItem { }
    [ComImport, Guid("00E35150-79A2-4400-97B7-896558C4321A"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _OrganeItems : IEnumerable { }
    [ComImport, Guid("BC6F87AD-AF04-4371-A1E1-F520C3AF9A58"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _PanneItem { }
    [ComImport, Guid("8F92091E-6FE2-4ECF-8F77-75BFD6F13683"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _PanneItems : IEnumerable { }
    [ComImport, Guid("524CB9AF-5AC3-4912-B2DA-3059DD58C9E1"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _ProtocolItem { }
    [ComImport, Guid("CD6E88A8-E1F5-4006-AC0C-F51174991DAF"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _ProtocolItems : IEnumerable { }
    [ComImport, Guid("1B7AE338-8E19-4AAC-AD30-4652C0B01098"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _RangeItem { }
    [ComImport, Guid("B8FB39D7-5823-4F84-A5C7-CBF36E943A57"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _RangeItems : IEnumerable { }
    [ComImport, Guid("B6EA17E7-A0FB-4BAE-B707-4E391E15D1A7"), InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType((short)4304)]
    public interface _TargetParamItem { }

    // Coclass interfaces: each carries the Guid of its class interface; VB's New on one creates
    // the class named by CoClass.
    [ComImport, Guid("E53BFCF2-2B27-4C00-ADC8-228F8B9965C4"), CoClass(typeof(CategoryItemClass))]
    public interface CategoryItem : _CategoryItem { }
    [ComImport, Guid("B4A42415-E86E-45A4-9437-C61DC7A8E548"), CoClass(typeof(CategoryItemsClass))]
    public interface CategoryItems : _CategoryItems { }
    /// <summary>
    /// Combines the class interface with the .NET event interface, so one reference both reaches
    /// the library's members and takes add_WarningInfo and remove_WarningInfo calls.
    /// </summary>
    [ComImport, Guid("5E2ECD5F-65E1-4B7A-9368-AA26E4415036"), CoClass(typeof(DDT2000LibXmlClass))]
    public interface DDT2000LibXml : _DDT2000LibXml, __DDT2000LibXml_Event { }
    [ComImport, Guid("32D62BC5-1506-4763-9E8B-4FC0EC6B1CFC"), CoClass(typeof(DataItemsClass))]
    public interface DataItems : _DataItems { }
    /// <summary>
    /// Shares its Guid with _DisplayItems, as every coclass interface here shares the Guid of the
    /// class interface it extends.
    /// </summary>
    [ComImport, Guid("356316F0-55D3-4A21-963B-207D251D3970"), CoClass(typeof(DisplayItemsClass))]
    public interface DisplayItems : _DisplayItems { }
    [ComImport, Guid("6AE934C4-7D7C-4EC3-9BC4-9E8905B233DC"), CoClass(typeof(FunctionItemClass))]
    public interface FunctionItem : _FunctionItem { }
    [ComImport, Guid("40DA6FED-AC8E-428A-8838-9CFE48C45999"), CoClass(typeof(FunctionItemsClass))]
    public interface FunctionItems : _FunctionItems { }
    [ComImport, Guid("CE43D408-2B4C-48A2-92FC-77C81F05C421"), CoClass(typeof(LabelItemClass))]
    public interface LabelItem : _LabelItem { }
    [ComImport, Guid("33DB06BD-0884-4767-83D3-D4095E5F4A5E"), CoClass(typeof(LabelItemsClass))]
    public interface LabelItems : _LabelItems { }
    [ComImport, Guid("49CA0792-A95F-4897-9A18-977ECDBC905F"), CoClass(typeof(OrganeItemClass))]
    public interface OrganeItem : _OrganeItem { }
    [ComImport, Guid("00E35150-79A2-4400-97B7-896558C4321A"), CoClass(typeof(OrganeItemsClass))]
    public interface OrganeItems : _OrganeItems { }
    [ComImport, Guid("BC6F87AD-AF04-4371-A1E1-F520C3AF9A58"), CoClass(typeof(PanneItemClass))]
    public interface PanneItem : _PanneItem { }
    [ComImport, Guid("8F92091E-6FE2-4ECF-8F77-75BFD6F13683"), CoClass(typeof(PanneItemsClass))]
    public interface PanneItems : _PanneItems { }
    [ComImport, Guid("524CB9AF-5AC3-4912-B2DA-3059DD58C9E1"), CoClass(typeof(ProtocolItemClass))]
    public interface ProtocolItem : _ProtocolItem { }
    [ComImport, Guid("CD6E88A8-E1F5-4006-AC0C-F51174991DAF"), CoClass(typeof(ProtocolItemsClass))]
    public interface ProtocolItems : _ProtocolItems { }
    [ComImport, Guid("1B7AE338-8E19-4AAC-AD30-4652C0B01098"), CoClass(typeof(RangeItemClass))]
    public interface RangeItem : _RangeItem { }
    [ComImport, Guid("B8FB39D7-5823-4F84-A5C7-CBF36E943A57"), CoClass(typeof(RangeItemsClass))]
    public interface RangeItems : _RangeItems { }
    [ComImport, Guid("B6EA17E7-A0FB-4BAE-B707-4E391E15D1A7"), CoClass(typeof(TargetParamItemClass))]
    public interface TargetParamItem : _TargetParamItem { }

    // Other interfaces of the library that the declarations name and nothing calls.
    [ComImport, Guid("A87CBB0B-EA34-4170-A7B1-9683962C7F1D"), TypeLibType((short)0x10)]
    public interface RequestItem { }
    [ComImport, Guid("2015D25D-656A-4EC5-AAD9-52610AC63387"), TypeLibType((short)0x10)]
    public interface RequestItems : IEnumerable { }
    [ComImport, Guid("6D13D2F0-95F2-401A-B4EA-A15C8CC74DC3"), TypeLibType((short)0x10)]
    public interface ScreenItem { }
    [ComImport, Guid("17648DCA-25F8-43AA-8B98-2004717BB471"), TypeLibType((short)0x10)]
    public interface ScreenItems : IEnumerable { }
    [ComImport, Guid("FCE18A1D-CC52-4B69-A215-5A5C41B2EAFE"), TypeLibType((short)0x10)]
    public interface ButtonItem { }
    [ComImport, Guid("96A4CEA1-6C7A-44F9-96C8-681D292EE0C4"), TypeLibType((short)0x10)]
    public interface DisplayItem { }
    [ComImport, Guid("D03B6CA1-A671-4945-B5F5-C5D65DC90942"), TypeLibType((short)0x10)]
    public interface DeviceDataItem { }
    [ComImport, Guid("7637E74E-0864-4572-9464-A76F2E678BEE"), TypeLibType((short)0x10)]
    public interface DeviceDataItems : IEnumerable { }
    [ComImport, Guid("A4EE8C06-B6DA-441D-BB51-B0327421C684"), TypeLibType((short)0x10)]
    public interface TestItem { }
    [ComImport, Guid("220DB7D8-7C1C-479F-B9BB-2E85BD8ADC04"), TypeLibType((short)0x10)]
    public interface TestItems : IEnumerable { }
    [ComImport, Guid("2C8F1AD5-11A4-4655-9700-E36C1DDF6C5C"), TypeLibType((short)0x10)]
    public interface AutoIdentItems : IEnumerable { }

    /// <summary>
    /// The target parameter passed to TargetParamItemClass.isDefaultValue and SetDefaultValue.
    /// </summary>
    public enum targetParameter { }

    /// <summary>
    /// Source interface of DDT2000LibXmlClass (named in its ComSourceInterfaces); its Guid is the
    /// one the event provider asks the connection point container for.
    /// </summary>
    [ComImport, Guid("9EB54096-EEE9-4E6A-8E60-75BE6C5B2E39"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DDT2000LibXml
    {
        /// <summary>
        /// Dispatched by DispId 1 over IDispatch. The [In, Out] BStr means a string the handler
        /// assigns to message is marshalled back to the caller.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void WarningInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string message);
    }

    /// <summary>
    /// The ref parameter carries a handler's changes back through the sink to the COM caller.
    /// ComVisible(false) keeps the delegate out of the exported type library.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DDT2000LibXml_WarningInfoEventHandler(ref string message);

    /// <summary>
    /// The .NET face of __DDT2000LibXml: add_ and remove_ wire a handler through the event provider.
    /// </summary>
    [ComEventInterface(typeof(__DDT2000LibXml), typeof(__DDT2000LibXml_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface __DDT2000LibXml_Event
    {
        /// <summary>
        /// Attaching goes through the provider named in ComEventInterface, not through the COM
        /// object itself.
        /// </summary>
        void add_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler);
        void remove_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler);
    }

    /// <summary>
    /// Receives the COM source events; one instance is wired per subscription, and m_dwCookie holds
    /// its connection cookie, 0 while not connected.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DDT2000LibXml_SinkHelper : __DDT2000LibXml
    {
        /// <summary>
        /// The single handler this sink forwards to; while it is null, incoming WarningInfo calls
        /// are dropped.
        /// </summary>
        public __DDT2000LibXml_WarningInfoEventHandler m_WarningInfoDelegate;
        /// <summary>
        /// Cookie returned when this sink was advised; Finalize passes it to Unadvise to drop
        /// exactly this sink's connection.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Internal, so only this assembly creates sinks; a new sink starts unconnected and without
        /// a handler.
        /// </summary>
        internal __DDT2000LibXml_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_WarningInfoDelegate = null;
        }

        /// <summary>
        /// Entry point the COM source calls; the message reference passes straight through, so the
        /// handler's edits reach the source.
        /// </summary>
        public void WarningInfo(ref string message)
        {
            // A sink advised without a delegate still receives calls but ignores them.
            if (this.m_WarningInfoDelegate != null)
            {
                this.m_WarningInfoDelegate(ref message);
            }
        }
    }

    internal sealed partial class __DDT2000LibXml_EventProvider
    {
#pragma warning disable 0465 // Finalize as the type library importer writes it; Dispose calls it
        /// <summary>
        /// Detaches every sink still advised and releases the connection point.
        /// </summary>
        public void Finalize()
        {
            // Locks the provider instance itself, so teardown cannot interleave with other code
            // that locks the same object.
            Monitor.Enter(this);
            try
            {
                // A null connection point means nothing is connected or Finalize already ran, so a
                // repeated call (Dispose followed by finalization, for example) does nothing.
                if (m_ConnectionPoint != null)
                {
                    // Each sink in the list holds its own connection, so each needs its own
                    // Unadvise.
                    foreach (__DDT2000LibXml_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    {
                        // An exception here or later goes to the empty catch, so Finalize never
                        // throws to its caller.
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    // Drops the runtime wrapper's reference to the connection point now, instead
                    // of waiting for garbage collection.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    // With both fields cleared, the guard above turns later Finalize calls into
                    // no-ops.
                    m_aEventSinkHelpers = null;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                // Sits in finally, so the lock is released even after an exception is swallowed.
                Monitor.Exit(this);
            }
        }
#pragma warning restore 0465
    }
}
