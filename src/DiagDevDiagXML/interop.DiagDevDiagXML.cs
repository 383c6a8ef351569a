/*
 * Declares the COM interop types for a diagnostic device component. One is a spy object that is
 * started and stopped with an XML element and raises Done and UpdateSpy events. The other is an
 * interface object that runs XML scripts and starts and stops a spy. The native object signals
 * events through the __DiagDevDiagSpy dispatch interface, and the sink class forwards each call to
 * a delegate when one is set. Calls on the class types go straight to the native objects. The
 * declarations only fix dispatch IDs, vtable layout and argument marshalling.
 */
namespace DiagDevDiagXML
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The source-interface string is a null-separated list that ends in a double null. It names
    /// __DiagDevDiagSpy as the interface whose calls become the Done and UpdateSpy events below.
    /// </summary>
    [ComImport, Guid("8E116806-3316-11D5-8242-00A0246F415C"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("DiagDevDiagXML.__DiagDevDiagSpy\0\0")]
    public class DiagDevDiagSpyClass : _DiagDevDiagSpy, DiagDevDiagSpy, __DiagDevDiagSpy_Event
    {
        /// <summary>
        /// StartCanSpy and StopCanSpy carry the same dispatch IDs as on _DiagDevDiagSpy, so a
        /// late-bound call by ID reaches the same native member through either type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        public virtual extern void StartCanSpy([In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement Elt);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        public virtual extern void StopCanSpy();
        public virtual extern event __DiagDevDiagSpy_DoneEventHandler Done;
        public virtual extern event __DiagDevDiagSpy_UpdateSpyEventHandler UpdateSpy;
    }

    [ComImport, Guid("618CB43C-7115-4C93-8A3E-72CB0EC5F756"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _DiagDevDiagInterface
    {
        /// <summary>
        /// This placeholder reserves vtable slots so that members after it sit at the slot offsets
        /// the native interface uses. It is not meant to be called.
        /// </summary>
        [SpecialName]
        void _VtblGap7_3();
    }

    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("0F5A1A88-5685-11D5-8242-00A0246F415C")]
    public interface _DiagDevDiagSpy
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        void StartCanSpy([In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement Elt);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void StopCanSpy();
    }

    /// <summary>
    /// Receives the dispatch calls of __DiagDevDiagSpy and turns each into a call on whichever
    /// delegate is stored for it.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DiagDevDiagSpy_SinkHelper : __DiagDevDiagSpy
    {
        public __DiagDevDiagSpy_UpdateSpyEventHandler m_UpdateSpyDelegate;
        public __DiagDevDiagSpy_DoneEventHandler m_DoneDelegate;
        /// <summary>
        /// Starts at zero, and nothing in this class reads it.
        /// </summary>
        public int m_dwCookie;
        internal __DiagDevDiagSpy_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_UpdateSpyDelegate = null;
            this.m_DoneDelegate = null;
        }

        public void Done()
        {
            // The null check makes an event with no subscriber a no-op instead of an exception
            // thrown back into the native caller.
            if (this.m_DoneDelegate != null)
            {
                this.m_DoneDelegate();
            }
        }

        public void UpdateSpy()
        {
            if (this.m_UpdateSpyDelegate != null)
            {
                this.m_UpdateSpyDelegate();
            }
        }
    }

    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("0F5A1A89-5685-11D5-8242-00A0246F415C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __DiagDevDiagSpy
    {
        /// <summary>
        /// Dispatch IDs 1 and 2 are how the native source identifies Done and UpdateSpy. Both take
        /// no arguments, so the events carry no data.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Done();
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateSpy();
    }

    /// <summary>
    /// Kept out of COM visibility because only managed subscribers use these handler types.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DiagDevDiagSpy_DoneEventHandler();

    [ComVisible(false)]
    public delegate void __DiagDevDiagSpy_UpdateSpyEventHandler();

    [ComImport, Guid("3AF990BA-2E90-11D5-8242-00A0246F415C"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class DiagDevDiagInterfaceClass : _DiagDevDiagInterface, DiagDevDiagInterface, XMLScriptDiag._DiagInterface
    {
        [SpecialName]
        public virtual extern void _VtblGap7_3();
        /// <summary>
        /// Shares its dispatch ID with the Interface property of DiagDevDiagInterface, so
        /// late-bound reads by ID match on both types.
        /// </summary>
        public virtual extern XMLScriptDiag.DiagInterface Interface { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)] [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Write-only, and the value crosses to native code as a BSTR.
        /// </summary>
        public virtual extern string BoardName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ExecXml([In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 Script);
        /// <summary>
        /// Both XML arguments are passed as DOM element interfaces rather than strings, and StopSpy
        /// hands its result back the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void StartSpy([In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement SpyXMl, [In] int MaxRecvFrame, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement IdListXml);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern MSXML2.IXMLDOMElement StopSpy();
        /// <summary>
        /// A bare set_ accessor with no getter, so the callback can be assigned but not read back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_CallBack([In, MarshalAs(UnmanagedType.Interface)] XMLScriptDiag.SpyCallBack p0);
    }

    /// <summary>
    /// The coclass interface: VB's New creates its CoClass, here the managed stand-in of the board
    /// (stubs/DiagBoard.cs), since the ComImport class cannot be created without COM.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden), Guid("0F5A1A87-5685-11D5-8242-00A0246F415C"), CoClass(typeof(DiagBoard))]
    public interface DiagDevDiagInterface
    {
        [SpecialName]
        void _VtblGap7_3();
        [DispId(0x68030000)]
        XMLScriptDiag.DiagInterface Interface { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)] [return: MarshalAs(UnmanagedType.Interface)] get; }
    }
}
