/*
 * Declares managed COM interop views of two objects from a type library: TargetItem, an interface,
 * and TargetParamItemClass, a creatable class whose members all run inside the COM object. Neither
 * type holds managed state. Every getter, setter and method is an InternalCall, so data crosses
 * the boundary with the marshalling given on each parameter: strings as BSTRs, object references
 * as COM interface pointers, and XML as MSXML documents and nodes. The two types point at each
 * other: TargetItem exposes a TargetParamItem through Parametres, and
 * TargetParamItemClass.get_parent returns a TargetItem.
 */
namespace DDT2000BuilderLibXml
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using MSXML2;
    using VBA;

    /// <summary>
    /// TypeLibType flag 0x10 marks the interface hidden in the type library. ComImport with this
    /// GUID makes a cast of a COM object to TargetItem perform a QueryInterface for that IID. With
    /// no InterfaceType attribute the runtime treats it as dual and binds calls through the vtable
    /// in declaration order. Inserting, removing or reordering members shifts every later slot and
    /// calls the wrong native method.
    /// </summary>
    [Guid("9D5C6C08-AB24-42C9-B015-1293349DA759")]
    [ComImport]
    [TypeLibType((short) 0x10)]
    public interface TargetItem
    {
        [DispId(0x6003000f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void clear();
        /// <summary>
        /// get_parent and set_parent share one DispId, so late-bound callers see them as the read
        /// and write sides of a single property. They are plain methods because a C# property
        /// setter cannot take its value by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6803000c)]
        DDT2000LibXml get_parent();
        /// <summary>
        /// [In, Out] ref means the caller must pass a variable, and the COM side may replace the
        /// reference held in it before returning.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6803000c)]
        void set_parent([In, Out, MarshalAs(UnmanagedType.Interface)] ref DDT2000LibXml p0);
        [DispId(0x6803000b)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        AutoIdentItems get_AutoIdents();
        [DispId(0x6803000b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_AutoIdents([In, Out, MarshalAs(UnmanagedType.Interface)] ref AutoIdentItems p0);
        /// <summary>
        /// The same get_/set_ pattern repeats for Categories, datas, datasRef, Requests and
        /// Organes. Each pair shares a DispId, and each setter takes its argument by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6803000a)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CategoryItems get_Categories();
        [DispId(0x6803000a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_Categories([In, Out, MarshalAs(UnmanagedType.Interface)] ref CategoryItems p0);
        [DispId(0x68030009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        DataItems get_datas();
        [DispId(0x68030009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_datas([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataItems p0);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection get_datasRef();
        [DispId(0x68030008)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_datasRef([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataItems p0);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RequestItems get_Requests();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030007)]
        void set_Requests([In, Out, MarshalAs(UnmanagedType.Interface)] ref RequestItems p0);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030006)]
        OrganeItems get_Organes();
        [DispId(0x68030006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_Organes([In, Out, MarshalAs(UnmanagedType.Interface)] ref OrganeItems p0);

        /// <summary>
        /// Unlike the get_/set_ pairs above, this is a real C# property. Its setter takes the value
        /// as [In] only, so assigning it never changes the caller's variable.
        /// </summary>
        [DispId(0x68030005)]
        TargetParamItem Parametres
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030005)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030005)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// With no MarshalAs, the bool crosses as a VARIANT_BOOL, the default for COM interop.
        /// </summary>
        [DispId(0x68030004)]
        bool ValueChanged
        {
            [DispId(0x68030004)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(0x68030004)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(0x68030003)]
        int Address
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030003)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030003)]
            [param: In]
            set;
        }

        /// <summary>
        /// Getter and setter both marshal as BSTR, so a managed string is copied into a COM string
        /// on the way in and back into a managed string on the way out.
        /// </summary>
        [DispId(0x68030002)]
        string name
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x68030002)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(0x68030002)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030001)]
        string Langue
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x68030001)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x68030001)]
            set;
        }

        [DispId(0x68030000)]
        bool reference
        {
            [DispId(0x68030000)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030000)]
            [param: In]
            set;
        }

        /// <summary>
        /// Both the document and the node are [In, Out] ref, so the caller must hold them in
        /// variables, and the COM side may replace either before returning. The result comes back
        /// as an IXMLDOMNode interface pointer.
        /// </summary>
        [DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IXMLDOMNode createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMNode parent);
        /// <summary>
        /// Takes the same document and node arguments as createXMLnode but returns nothing. Any
        /// outcome shows up only in the COM object's own state or in the two ref arguments.
        /// </summary>
        [DispId(0x60030011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface), In, Out] ref IXMLDOMNode parent);
        /// <summary>
        /// The name crosses as an [In] BSTR, so unlike the ref parameters above it is never written
        /// back. The result is a VBA Collection, whose items are late-bound and must be cast by the
        /// caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030012)]
        Collection GetRequestsUsingData([In, MarshalAs(UnmanagedType.BStr)] string dataName);
        [DispId(0x60030013)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        DeviceDataItem GetDeviceDataUsingData([MarshalAs(UnmanagedType.BStr), In] string dataName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030014)]
        Collection GetScreensUsingData([MarshalAs(UnmanagedType.BStr), In] string dataName);
        [DispId(0x60030015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetScreensDataUsingRequest([In, MarshalAs(UnmanagedType.BStr)] string requestName);
        [DispId(0x60030016)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        Collection GetScreensExtraDataUsingRequest([MarshalAs(UnmanagedType.BStr), In] string requestName);
        [DispId(0x60030017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DataPositionItem GetDataPositionFromRefData([MarshalAs(UnmanagedType.BStr), In] string dataName);
        /// <summary>
        /// Deletes by name as a BSTR, while DeleteData below takes the DataItem interface itself.
        /// Both pass their argument in only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030018)]
        void DeleteDataByName([In, MarshalAs(UnmanagedType.BStr)] string dataName);
        [DispId(0x60030019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DeleteData([MarshalAs(UnmanagedType.Interface), In] DataItem data);
        [DispId(0x6003001a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DeleteRequest([In, MarshalAs(UnmanagedType.Interface)] RequestItem request);
        [DispId(0x6003001b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DeleteDevice([MarshalAs(UnmanagedType.Interface), In] OrganeItem device);
        /// <summary>
        /// The item goes in as an interface pointer and the new name as a BSTR. Neither is [Out],
        /// so the caller's references stay the same after the call.
        /// </summary>
        [DispId(0x6003001c)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RenameData([MarshalAs(UnmanagedType.Interface), In] DataItem data, [In, MarshalAs(UnmanagedType.BStr)] string newName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001d)]
        void RenameRequest([MarshalAs(UnmanagedType.Interface), In] RequestItem request, [In, MarshalAs(UnmanagedType.BStr)] string newName);
        [DispId(0x6003001e)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RenameDevice([In, MarshalAs(UnmanagedType.Interface)] OrganeItem device, [In, MarshalAs(UnmanagedType.BStr)] string newName);

        /// <summary>
        /// Only a getter is declared, so this view has no way to assign datasRefRead, and an
        /// assignment is a compile error.
        /// </summary>
        [DispId(0x68030025)]
        Collection datasRefRead
        {
            [DispId(0x68030025)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(0x68030024)]
        Collection datasRefWrite
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispId(0x68030024)]
            get;
        }

        [DispId(0x68030023)]
        string Email
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x68030023)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(0x68030023)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(0x68030022)]
        string Href
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030022)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(0x68030022)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030021)]
        string Upload
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030021)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [DispId(0x68030021)]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030020)]
        string Group
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x68030020)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(0x68030020)]
            [param: MarshalAs(UnmanagedType.BStr)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Read-only, like datasRefRead and datasRefWrite. The Collection is returned as a COM
        /// interface pointer.
        /// </summary>
        [DispId(0x6803001f)]
        Collection Projects
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispId(0x6803001f)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// These members come after the properties in the vtable. Adding a member anywhere but the
        /// end shifts the slots of every member that follows it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030028)]
        Collection GetScreensScenarioUsingRequest([In, MarshalAs(UnmanagedType.BStr)] string requestName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030029)]
        OrganeItem GetDeviceUsingData([MarshalAs(UnmanagedType.BStr), In] string dataName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003002a)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetDeviceUsingRequest([In, MarshalAs(UnmanagedType.BStr)] string requestName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003002b)]
        void DeleteDataPosition([MarshalAs(UnmanagedType.Interface), In] DataPositionItem dp);
        /// <summary>
        /// Both arguments are [In] only: the DataPositionItem and the DataItem pass as interface
        /// pointers and are not written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003002c)]
        void ReplaceDataPosition([MarshalAs(UnmanagedType.Interface), In] DataPositionItem dp, [In, MarshalAs(UnmanagedType.Interface)] DataItem data);
    }

    /// <summary>
    /// TypeLibType(2) is FCanCreate, and ClassInterfaceType None (0) means no class interface is
    /// generated. new TargetParamItemClass() creates the COM object using this GUID as its CLSID,
    /// and its members are reached through _TargetParamItem and TargetParamItem.
    /// </summary>
    [TypeLibType(2)]
    [Guid("A86A7AEB-8489-4049-AFF8-A1BB03C12CF2")]
    [ClassInterface((short) 0)]
    [ComImport]
    public class TargetParamItemClass : _TargetParamItem, TargetParamItem
    {
        /// <summary>
        /// virtual extern with InternalCall gives this member no managed body. The call is
        /// dispatched to the COM object created for this instance, and the same holds for every
        /// member of the class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030019)]
        public virtual extern void clear();
        /// <summary>
        /// default crosses by reference as a VARIANT (UnmanagedType.Struct on object), so it can
        /// carry any automation type, and the COM side may overwrite it. param is passed in only.
        /// </summary>
        [DispId(0x6003001a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool isDefaultValue([In] targetParameter param, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object @default);
        /// <summary>
        /// param is [In, Out] ref, so the caller's targetParameter variable receives whatever the
        /// COM side writes into it.
        /// </summary>
        [DispId(0x6003001b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetDefaultValue([In, Out] ref targetParameter param);
        /// <summary>
        /// Shares its DispId with set_parent below, so the pair forms one COM property whose value
        /// is a TargetItem interface pointer.
        /// </summary>
        [DispId(0x68030016)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern TargetItem get_parent();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030016)]
        public virtual extern void set_parent([In, Out, MarshalAs(UnmanagedType.Interface)] ref TargetItem p0);
        /// <summary>
        /// odoc and parNode are both [In, Out] ref, so the caller passes variables, and either may
        /// be replaced when the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001c)]
        public virtual extern void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMNode parNode);
        /// <summary>
        /// Besides the bool result, the five ref arguments are [In, Out], so the COM side may write
        /// into LmultiPoint, LinitMode, LbaudRate, LcanXid and LcanRid. Callers pass variables and
        /// read them after the call. oElt goes in only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001d)]
        public virtual extern bool isCan([In, MarshalAs(UnmanagedType.Interface)] IXMLDOMElement oElt, [In, Out] ref bool LmultiPoint, [In, Out] ref int LinitMode, [In, Out] ref int LbaudRate, [In, Out] ref int LcanXid, [In, Out] ref int LcanRid);
        /// <summary>
        /// Unlike TargetItem.createXMLnode, this version returns nothing. Callers see its effect
        /// only through odoc and parNode, which are both [In, Out] ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001e)]
        public virtual extern void createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMNode parNode);
    }
}
