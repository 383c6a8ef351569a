/*
 * Declares .NET wrappers for COM item and collection objects whose members all run inside the COM
 * server. Every member is extern with InternalCall, so the runtime forwards each call to the COM
 * object behind the wrapper. The collection classes share one pattern: Add builds an entry from
 * plain values, AddData inserts an existing item object, Remove takes a VARIANT argument, and
 * GetEnumerator feeds foreach. Each type also has createXMLnode and loadXml, which take an MSXML
 * document together with a node. No state is held on the .NET side.
 */
namespace DDT2000BuilderLibXml
{
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;
    
    
    /// <summary>
    /// Creatable COM class: its GUID is the CLSID used when code writes new PanneItemsClass().
    /// ClassInterfaceType.None means no class interface is generated, so members are reached
    /// through _PanneItems and PanneItems.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("72ABAD0A-36B5-4313-88DC-3C77DE290904")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(((short)(2)))]
    public class PanneItemsClass : _PanneItems, PanneItems, System.Collections.IEnumerable
    {
        
        /// <summary>
        /// Creates an entry from id and libelle and returns it as a PanneItem. All three arguments
        /// are in/out refs, so the COM side may write back into the caller's variables. C# callers
        /// must pass assignable variables, including one for the optional sKey.
        /// </summary>
        [DispIdAttribute(1610809347)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern PanneItem Add([InAttribute()] [OutAttribute()] ref int id, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] ref string libelle, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// Inserts an already built PanneItem rather than building one from fields. The item goes
        /// by ref as an interface pointer, so the callee could replace the caller's reference.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern PanneItem AddData([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref PanneItem d, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// SpecialName marks this as the getter of a parameterized COM property, which C# cannot
        /// declare, so it is called as an ordinary method that looks up an entry by nom.
        /// </summary>
        [DispIdAttribute(1745027074)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern PanneItem get_ItemName([MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] ref string nom);
        
        /// <summary>
        /// Getter of the companion parameterized property, keyed by an int id. Its DispId differs
        /// from get_ItemName, so late-bound callers reach the two lookups separately.
        /// </summary>
        [DispIdAttribute(1745027073)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern PanneItem get_ItemId([InAttribute()] [OutAttribute()] ref int id);
        
        /// <summary>
        /// UnmanagedType.Struct sends the object as a VARIANT, so the caller may box whatever type
        /// the COM collection accepts. Conversion and the handling of unknown or out-of-range
        /// values happen in the COM object.
        /// </summary>
        [DispIdAttribute(1610809349)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([MarshalAsAttribute(UnmanagedType.Struct)] [InAttribute()] [OutAttribute()] ref object vntIndexKey);
        
        /// <summary>
        /// DispId -4 is the standard COM new-enum member. EnumeratorToEnumVariantMarshaler turns
        /// the returned IEnumVARIANT into an IEnumerator, which lets foreach walk the collection.
        /// Current yields object, so callers cast each element.
        /// </summary>
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(((short)(64)))]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
        
        /// <summary>
        /// Writes the collection into odoc under parent. The document travels with the element
        /// because MSXML creates new nodes from the owning document.
        /// </summary>
        [DispIdAttribute(1610809352)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parent);
        
        /// <summary>
        /// Reads from parNode of odoc, using the same document-plus-element argument shape as
        /// createXMLnode.
        /// </summary>
        [DispIdAttribute(1610809353)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parNode);
    }
    
    /// <summary>
    /// Wrapper for a single protocol entry. Unlike the collection classes, it implements no
    /// IEnumerable and declares only the XML write and read members.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("7A875CA4-3485-4B6E-9CEB-B306F1A8C1C5")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(((short)(2)))]
    public class ProtocolItemClass : _ProtocolItem, ProtocolItem
    {
        
        /// <summary>
        /// Both the document and reqNode are in/out refs, so they must be variables, not
        /// expressions such as a method call result.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement reqNode);
        
        /// <summary>
        /// Reads this entry from parNode and mirrors createXMLnode's argument shape.
        /// </summary>
        [DispIdAttribute(1610809349)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parNode);
    }
    
    /// <summary>
    /// Creatable collection of ProtocolItem objects, following the same Add, AddData, Remove and
    /// enumerator pattern as PanneItemsClass.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("562A7378-BCD1-4EFE-9085-1DFC57A08DD5")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(((short)(2)))]
    public class ProtocolItemsClass : _ProtocolItems, ProtocolItems, System.Collections.IEnumerable
    {
        
        /// <summary>
        /// Unlike the other Add methods, code, initMode, multiPoint and protocolName are input-only
        /// and passed by value, with protocolName sent as a BSTR. Only sKey can be written back, so
        /// literals are allowed for the first four arguments.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern ProtocolItem Add([InAttribute()] int code, [InAttribute()] int initMode, [InAttribute()] bool multiPoint, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] string protocolName, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        [DispIdAttribute(1610809349)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern ProtocolItem AddData([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref ProtocolItem d, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// Parameterized property getter that looks up an entry by protocolName, passed as an
        /// in/out BSTR ref.
        /// </summary>
        [DispIdAttribute(1745027074)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern ProtocolItem get_ItemName([MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] ref string protocolName);
        
        /// <summary>
        /// This lookup is keyed by the pair initMode and multiPoint, not by code. Both are in/out
        /// refs the COM side may change.
        /// </summary>
        [DispIdAttribute(1745027073)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern ProtocolItem get_ItemId([InAttribute()] [OutAttribute()] ref int initMode, [InAttribute()] [OutAttribute()] ref bool multiPoint);
        
        /// <summary>
        /// Same VARIANT convention as PanneItemsClass.Remove: the COM object interprets the boxed
        /// value.
        /// </summary>
        [DispIdAttribute(1610809350)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([MarshalAsAttribute(UnmanagedType.Struct)] [InAttribute()] [OutAttribute()] ref object vntIndexKey);
        
        /// <summary>
        /// Exposes the COM enumerator through the same marshaler, so foreach works over the
        /// protocol entries.
        /// </summary>
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(((short)(64)))]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
        
        /// <summary>
        /// Writes the collection under parent; the document is needed alongside it for node
        /// creation.
        /// </summary>
        [DispIdAttribute(1610809353)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parent);
        
        /// <summary>
        /// Reads the collection back from parNode of odoc.
        /// </summary>
        [DispIdAttribute(1610809354)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parNode);
    }
    
    /// <summary>
    /// Wrapper for a single range entry that also carries a link to a DisplayItem through its
    /// parent property.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("1584FC32-082E-4D1B-9070-1FDF2E1A0206")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(((short)(2)))]
    public class RangeItemClass : _RangeItem, RangeItem
    {
        
        /// <summary>
        /// Resets this range item inside the COM object. What is reset is decided there.
        /// </summary>
        [DispIdAttribute(1610809350)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void clear();
        
        /// <summary>
        /// This getter and the setter below share DispId 1745027076, which makes them one
        /// read/write COM property.
        /// </summary>
        [DispIdAttribute(1745027076)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern DisplayItem get_parent();
        
        /// <summary>
        /// The setter takes the DisplayItem by in/out ref, so assigning requires a local variable
        /// holding the display item.
        /// </summary>
        [DispIdAttribute(1745027076)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        public virtual extern void set_parent([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref DisplayItem p0);
        
        /// <summary>
        /// Writes this range under reqNode, with the document and element passed by in/out ref like
        /// the other XML writers.
        /// </summary>
        [DispIdAttribute(1610809351)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement reqNode);
        
        /// <summary>
        /// Reads this range from parNode of odoc.
        /// </summary>
        [DispIdAttribute(1610809352)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMElement parNode);
    }
    
    /// <summary>
    /// Creatable collection of RangeItem objects. Unlike the other collections, it has clear and
    /// delete members, and its XML methods work on IXMLDOMNode.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("54587E90-3F61-47DA-8F1E-73AA157250D0")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(((short)(2)))]
    public class RangeItemsClass : _RangeItems, RangeItems, System.Collections.IEnumerable
    {
        
        /// <summary>
        /// Empties or resets the collection inside the COM object.
        /// </summary>
        [DispIdAttribute(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void clear();
        
        /// <summary>
        /// Builds a range from a double Seuil. Both arguments are in/out refs, so pass a local
        /// double holding 12.5 rather than the literal 12.5; the COM side may write a value back
        /// into it.
        /// </summary>
        [DispIdAttribute(1610809346)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern RangeItem Add([InAttribute()] [OutAttribute()] ref double Seuil, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// Inserts an existing RangeItem, passed by ref as an interface pointer, under an optional
        /// sKey.
        /// </summary>
        [DispIdAttribute(1610809347)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern RangeItem AddData([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref RangeItem d, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// Takes a VARIANT index or key, in contrast to delete, which takes the item object itself.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([MarshalAsAttribute(UnmanagedType.Struct)] [InAttribute()] [OutAttribute()] ref object vntIndexKey);
        
        /// <summary>
        /// Enumerator for foreach over the ranges, marshaled from IEnumVARIANT like the other
        /// collections.
        /// </summary>
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(((short)(64)))]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
        
        /// <summary>
        /// Here the parent is an IXMLDOMNode rather than an IXMLDOMElement. Because ref parameters
        /// need an exact type match, the caller must hold it in an IXMLDOMNode variable.
        /// </summary>
        [DispIdAttribute(1610809351)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMNode parent);
        
        /// <summary>
        /// The extra Pdisplay argument hands a DisplayItem to the load. It is the same type
        /// RangeItem uses for its parent property.
        /// </summary>
        [DispIdAttribute(1610809352)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMNode parNode, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref DisplayItem Pdisplay);
        
        /// <summary>
        /// Takes the RangeItem object itself as an input-only interface pointer, so no ref variable
        /// is required.
        /// </summary>
        [DispIdAttribute(1610809353)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void delete([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] RangeItem Item);
    }
    
    /// <summary>
    /// Dual COM interface with the same DispIds as RangeItemsClass. Dual interfaces are also called
    /// through the vtable, so declaration order fixes the slot positions: members must not be
    /// reordered, inserted or removed.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("BD332C2F-DD80-4AD4-9010-060C7DED5DB1")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(16)))]
    public interface RangeItems___v0 : IEnumerable
    {
        
        /// <summary>
        /// Same DispId as RangeItemsClass.clear, so late-bound and early-bound calls land on one
        /// COM method.
        /// </summary>
        [DispIdAttribute(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void clear();
        
        [DispIdAttribute(1610809346)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        RangeItem Add([InAttribute()] [OutAttribute()] ref double Seuil, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        [DispIdAttribute(1610809347)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        RangeItem AddData([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref RangeItem d, [MarshalAsAttribute(UnmanagedType.BStr)] [InAttribute()] [OutAttribute()] [OptionalAttribute()] ref string sKey);
        
        /// <summary>
        /// DispId 0 makes this the default member, so late-bound code can write items(key). The key
        /// is sent as a VARIANT, as in Remove.
        /// </summary>
        [DispIdAttribute(0)]
        RangeItem this[[MarshalAsAttribute(UnmanagedType.Struct)] [InAttribute()] [OutAttribute()] object vntIndexKey] {
            [DispIdAttribute(0)]
            [return: MarshalAsAttribute(UnmanagedType.Interface)]
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Read-only entry count, exposed as a COM property getter.
        /// </summary>
        [DispIdAttribute(1745027072)]
        int Count {
            [DispIdAttribute(1745027072)]
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            get;
        }
        
        [DispIdAttribute(1610809348)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Remove([MarshalAsAttribute(UnmanagedType.Struct)] [InAttribute()] [OutAttribute()] ref object vntIndexKey);
        
        /// <summary>
        /// new hides IEnumerable.GetEnumerator, so this declaration, with its DispId -4 and
        /// marshaler, is the one bound to the COM enumerator.
        /// </summary>
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(((short)(64)))]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        new System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// Interface form of the node-based XML writer. The parent must be an IXMLDOMNode variable.
        /// </summary>
        [DispIdAttribute(1610809351)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void createXMLnode([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMNode parent);
        
        /// <summary>
        /// Interface form of loadXml, taking the same DisplayItem argument as the class.
        /// </summary>
        [DispIdAttribute(1610809352)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void loadXml([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref MSXML2.IXMLDOMNode parNode, [MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] [OutAttribute()] ref DisplayItem Pdisplay);
        
        /// <summary>
        /// Input-only RangeItem argument, matching RangeItemsClass.delete.
        /// </summary>
        [DispIdAttribute(1610809353)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void delete([MarshalAsAttribute(UnmanagedType.Interface)] [InAttribute()] RangeItem Item);
    }
}
