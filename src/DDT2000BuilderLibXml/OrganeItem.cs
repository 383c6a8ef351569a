/*
 * Declares the managed side of COM types for one item (names, type, DTC and OBD numbers, and links
 * to a parent target, a request, device data and tests) and for a collection of such items. No
 * member has a managed body. Every call is bound by DispId and forwarded to the COM object at run
 * time. XML goes in and out through MSXML2 DOM objects. The item's loadXml and createXMLnode take
 * a document and a node. The collection's pair takes a document and a parent node, and its loadXml
 * also takes a TargetItem.
 */
namespace DDT2000BuilderLibXml {
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.ComTypes;
  
  
  /// <summary>
  /// Hidden interface with no InterfaceType attribute, so it is treated as dual and early-bound
  /// calls go through vtable slots in declaration order; reordering members here would send calls
  /// to the wrong COM method.
  /// </summary>
  [ComImport()]
  [Guid("602FD257-2874-44BB-9F1E-0A5B9DE844A1")]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public interface OrganeItem___v0 {
    
    [DispId(0x6003000C)]
    void clear();
    
    /// <summary>
    /// This getter and the setter below share DispId 0x68030009, so together they form one COM
    /// property. The setter takes its value by reference, so callers must pass a variable, which
    /// may refer to a different object after the call.
    /// </summary>
    [DispId(0x68030009)]
    [return: MarshalAs(UnmanagedType.Interface)]
    TargetItem get_parent();
    
    [DispId(0x68030009)]
    void set_parent([MarshalAs(UnmanagedType.Interface)] [In, Out] ref TargetItem p0);
    
    [DispId(0x68030008)]
    [return: MarshalAs(UnmanagedType.Interface)]
    RequestItem get_request();
    
    [DispId(0x68030008)]
    void set_request([MarshalAs(UnmanagedType.Interface)] [In, Out] ref RequestItem p0);
    
    /// <summary>
    /// BStr marshalling converts between .NET strings and COM BSTRs in both directions; a null
    /// string crosses as a null BSTR.
    /// </summary>
    [DispId(0x68030007)]
    string requestName {
        [DispId(0x68030007)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;

        [DispId(0x68030007)]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }
    
    [DispId(0x68030006)]
    [return: MarshalAs(UnmanagedType.Interface)]
    DeviceDataItems get_DeviceDatas();
    
    [DispId(0x68030006)]
    void set_DeviceDatas([MarshalAs(UnmanagedType.Interface)] [In, Out] ref DeviceDataItems p0);
    
    /// <summary>
    /// Plain 32-bit integer property; nothing on the managed side checks its range, so any int
    /// reaches the COM object unchanged.
    /// </summary>
    [DispId(0x68030005)]
    int OrganeOBD {
        [DispId(0x68030005)]
        get;

        [DispId(0x68030005)]
        set;
    }
    
    [DispId(0x68030004)]
    int OrganeDTC {
        [DispId(0x68030004)]
        get;

        [DispId(0x68030004)]
        set;
    }
    
    [DispId(0x68030003)]
    int OrganeTypeId {
        [DispId(0x68030003)]
        get;

        [DispId(0x68030003)]
        set;
    }
    
    [DispId(0x68030002)]
    string OrganeTypeName {
        [DispId(0x68030002)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;

        [DispId(0x68030002)]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }
    
    [DispId(0x68030001)]
    string Mnemonique {
        [DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;

        [DispId(0x68030001)]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }
    
    [DispId(0x68030000)]
    string organeName {
        [DispId(0x68030000)]
        [return: MarshalAs(UnmanagedType.BStr)]
        get;

        [DispId(0x68030000)]
        [param: MarshalAs(UnmanagedType.BStr)]
        set;
    }
    
    /// <summary>
    /// Both arguments are [In, Out] refs, so the caller must pass variables holding the MSXML2
    /// document and node, and the callee may replace either on return.
    /// </summary>
    [DispId(0x6003000D)]
    void loadXml([MarshalAs(UnmanagedType.Interface)] [In, Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In, Out] ref MSXML2.IXMLDOMNode parNode);
    
    /// <summary>
    /// Returns the node the COM object builds; the document and reqNode are passed by reference,
    /// the same way as in loadXml.
    /// </summary>
    [DispId(0x6003000E)]
    [return: MarshalAs(UnmanagedType.Interface)]
    MSXML2.IXMLDOMNode createXMLnode([MarshalAs(UnmanagedType.Interface)] [In, Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In, Out] ref MSXML2.IXMLDOMNode reqNode);
    
    /// <summary>
    /// Same get/set pairing as parent: one shared DispId, with the setter taking a ref so the
    /// caller's variable may change.
    /// </summary>
    [DispId(0x6803000F)]
    [return: MarshalAs(UnmanagedType.Interface)]
    TestItems get_Tests();
    
    [DispId(0x6803000F)]
    void set_Tests([MarshalAs(UnmanagedType.Interface)] [In, Out] ref TestItems p0);
    
    /// <summary>
    /// Both names go in only, as BSTRs, so unlike the property setters nothing is written back to
    /// the caller.
    /// </summary>
    [DispId(0x60030012)]
    void RenameData([MarshalAs(UnmanagedType.BStr)] [In] string oldName, [MarshalAs(UnmanagedType.BStr)] [In] string newName);
    
    /// <summary>
    /// The returned interface comes straight from the COM object; what a name with no match yields
    /// is decided on the COM side.
    /// </summary>
    [DispId(0x60030013)]
    [return: MarshalAs(UnmanagedType.Interface)]
    DeviceDataItem GetDeviceDataUsingData([MarshalAs(UnmanagedType.BStr)] [In] string dataName);
    
    [DispId(0x60030014)]
    [return: MarshalAs(UnmanagedType.Interface)]
    TestItem GetTestUsingData([MarshalAs(UnmanagedType.BStr)] [In] string dataName);
    
    /// <summary>
    /// The item is passed [In] only and not by ref, so the caller's reference is never replaced.
    /// </summary>
    [DispId(0x60030015)]
    void DeleteDataPosition([MarshalAs(UnmanagedType.Interface)] [In] DataPositionItem dp);
  }
  
  /// <summary>
  /// Creatable coclass: new OrganeItemsClass() asks COM to create the object registered under this
  /// GUID, and each extern virtual member is dispatched to that object rather than run in managed
  /// code.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("E481E7F8-BFFD-4D66-8690-EE67CA227F18")]
  [ComImport()]
  public class OrganeItemsClass : _OrganeItems, OrganeItems, System.Collections.IEnumerable {
    
    [DispId(0x60030004)]
    public virtual extern void clear();
    
    [DispId(0x60030005)]
    public virtual extern void delete([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d);
    
    [DispId(0x60030006)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern OrganeItem AddData([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d);
    
    /// <summary>
    /// Add builds an item from four values, while AddData above takes an existing item; both return
    /// an OrganeItem interface from the COM object.
    /// </summary>
    [DispId(0x60030007)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern OrganeItem Add([MarshalAs(UnmanagedType.BStr)] [In] string organeName, [MarshalAs(UnmanagedType.BStr)] [In] string Mnemonique, [In] int OrganeDTC, [In] int OrganeOBD);
    
    [DispId(0x60030008)]
    public virtual extern void rename([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d, [MarshalAs(UnmanagedType.BStr)] [In] string name);
    
    [DispId(0x68030001)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern OrganeItem get_ItemName([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string name);
    
    /// <summary>
    /// UnmanagedType.Struct on an object marshals the key as a VARIANT, so a boxed number or a
    /// string can be passed; the COM object decides which kinds it accepts, and as a ref the
    /// caller's variable may change.
    /// </summary>
    [DispId(0x60030009)]
    public virtual extern void Remove([MarshalAs(UnmanagedType.Struct)] [In] [Out] ref object vntIndexKey);
    
    /// <summary>
    /// DispId -4 is the standard new-enum member; the custom marshaler wraps the COM IEnumVARIANT
    /// as an IEnumerator, which lets foreach walk the collection.
    /// </summary>
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [DispId(-4)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
    public virtual extern System.Collections.IEnumerator GetEnumerator();
    
    [DispId(0x6003000A)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern MSXML2.IXMLDOMNode createXMLnode([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMNode parent);
    
    /// <summary>
    /// Unlike the item's loadXml, this one takes a third ref argument, the target, alongside the
    /// document and parent node.
    /// </summary>
    [DispId(0x6003000B)]
    public virtual extern void loadXml([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMNode parNode, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref TargetItem Ptarget);
    
    [DispId(0x6003000E)]
    public virtual extern void DeleteDataPosition([MarshalAs(UnmanagedType.Interface)] [In] DataPositionItem dp);
    
    /// <summary>
    /// The OBD code goes in as a plain int and a TestItem interface comes back.
    /// </summary>
    [DispId(0x6003000F)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern TestItem GetDevicesTestWithObd([In] int OBDcode);
  }
  
  /// <summary>
  /// Hidden dual interface for the collection. It keeps the class's DispIds for shared members and
  /// adds a DispId 0 indexer and a read-only Count beyond what the class above declares.
  /// </summary>
  [ComImport()]
  [Guid("3DD10D3F-CC2B-45A6-B87B-F60346896FFE")]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public interface OrganeItems___v0 : System.Collections.IEnumerable {
    
    [DispId(0x60030004)]
    void clear();
    
    [DispId(0x60030005)]
    void delete([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d);
    
    [DispId(0x60030006)]
    [return: MarshalAs(UnmanagedType.Interface)]
    OrganeItem AddData([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d);
    
    [DispId(0x60030007)]
    [return: MarshalAs(UnmanagedType.Interface)]
    OrganeItem Add([MarshalAs(UnmanagedType.BStr)] [In] string organeName, [MarshalAs(UnmanagedType.BStr)] [In] string Mnemonique, [In] int OrganeDTC, [In] int OrganeOBD);
    
    [DispId(0x60030008)]
    void rename([MarshalAs(UnmanagedType.Interface)] [In] OrganeItem d, [MarshalAs(UnmanagedType.BStr)] [In] string name);
    
    /// <summary>
    /// DispId 0 makes this the default member, so items[key] maps to the COM default value; the key
    /// is a VARIANT as in Remove but is not passed by ref here.
    /// </summary>
    [DispId(0)]
    OrganeItem this[[MarshalAs(UnmanagedType.Struct)] [In] [Out] object vntIndexKey] {
      [DispId(0)]
      [return: MarshalAs(UnmanagedType.Interface)]
      get;
    }
    
    /// <summary>
    /// A parameterized property getter, since it uses the 0x68 DispId prefix that the other
    /// property accessors here carry. It takes a name by reference, so the argument must be an
    /// assignable variable.
    /// </summary>
    [DispId(0x68030001)]
    [return: MarshalAs(UnmanagedType.Interface)]
    OrganeItem get_ItemName([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string name);
    
    /// <summary>
    /// Only a getter is declared, so Count cannot be set through this interface.
    /// </summary>
    [DispId(0x68030000)]
    int Count {
      [DispId(0x68030000)]
      get;
    }
    
    [DispId(0x60030009)]
    void Remove([MarshalAs(UnmanagedType.Struct)] [In] [Out] ref object vntIndexKey);
    
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [DispId(-4)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
    System.Collections.IEnumerator GetEnumerator();
    
    [DispId(0x6003000A)]
    [return: MarshalAs(UnmanagedType.Interface)]
    MSXML2.IXMLDOMNode createXMLnode([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMNode parent);
    
    [DispId(0x6003000B)]
    void loadXml([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMNode parNode, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref TargetItem Ptarget);
    
    [DispId(0x6003000E)]
    void DeleteDataPosition([MarshalAs(UnmanagedType.Interface)] [In] DataPositionItem dp);
    
    [DispId(0x6003000F)]
    [return: MarshalAs(UnmanagedType.Interface)]
    TestItem GetDevicesTestWithObd([In] int OBDcode);
  }
}
