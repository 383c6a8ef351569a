#pragma warning disable CS1591

namespace DDT2000BuilderLibXml
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid binds the interface to an existing unmanaged interface with the
    /// same IID, so the value must match the type library. InterfaceIsDual lets callers use either
    /// vtable or IDispatch calls. For imported interfaces the declaration order of members fixes
    /// the vtable slots, so moving, inserting or removing a member shifts every later call onto the
    /// wrong method.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("963E283C-33DF-40A3-9190-C336D11BECD3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _ButtonItems : System.Collections.IEnumerable
    {
        [DispIdAttribute(1610809345)]
        void clear();

        /// <summary>
        /// The argument is passed by value and marked In only, so nothing is copied back to the
        /// caller, unlike the ref parameters of Add and AddData.
        /// </summary>
        [DispIdAttribute(1610809346)]
        void delete(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.Interface)]
            ButtonItem d);

        /// <summary>
        /// The integer is passed in only. sKey is an optional BSTR marked In and Out, so any value
        /// the callee assigns to it is copied back into the caller's string after the call.
        /// </summary>
        [DispIdAttribute(1610809347)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        ButtonItem Add(
                                [In()]
            int caption,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            [OptionalAttribute()]
            ref string sKey);

        /// <summary>
        /// The existing item is passed by reference in both directions, so the caller's variable
        /// may refer to a different object when the call returns; the returned interface is a
        /// separate result.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        ButtonItem AddData(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref ButtonItem d,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            [OptionalAttribute()]
            ref string sKey);

        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, so the callee receives whatever
        /// type the caller boxes into it; being ref, the callee's changes to it flow back.
        /// </summary>
        [DispIdAttribute(1610809349)]
        void Remove(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Struct)]
            ref object vntIndexKey);

        /// <summary>
        /// DispId -4 is the standard COM DISPID_NEWENUM. EnumeratorToEnumVariantMarshaler wraps the
        /// returned IEnumVARIANT as an IEnumerator, so foreach works on the collection. The new
        /// modifier replaces the inherited IEnumerable.GetEnumerator with this marshalled slot, and
        /// FHidden hides it in type-library browsers.
        /// </summary>
        [DispIdAttribute(-4)]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Receives the DOM document and the element to write under. The parent is typed
        /// IXMLDOMElement here, while the data interfaces take IXMLDOMNode, so callers must pass
        /// the matching DOM type.
        /// </summary>
        [DispIdAttribute(1610809352)]
        void createXMLnode(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement parent);

        /// <summary>
        /// Besides the document and the node to read from, this call takes a ScreenItem by
        /// reference as its third argument.
        /// </summary>
        [DispIdAttribute(1610809353)]
        void loadXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement parNode,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref ScreenItem Pscreen);
    }


    /// <summary>
    /// A single category item; unlike the collection interfaces it does not derive from
    /// IEnumerable, so it cannot be enumerated.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("E53BFCF2-2B27-4C00-ADC8-228F8B9965C4")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _CategoryItem
    {
        [DispIdAttribute(1610809347)]
        void clear();

        /// <summary>
        /// get_Screens and set_Screens share one DispId, which makes them the getter and setter of
        /// a single COM property for late-bound callers; the setter receives the collection by
        /// reference.
        /// </summary>
        [DispIdAttribute(1745027074)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        ScreenItems get_Screens();

        [DispIdAttribute(1745027074)]
        void set_Screens(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref ScreenItems p0);

        /// <summary>
        /// Same get/put pairing for the parent property, which is typed TargetItem.
        /// </summary>
        [DispIdAttribute(1745027073)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        TargetItem get_parent();

        [DispIdAttribute(1745027073)]
        void set_parent(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref TargetItem p0);

        /// <summary>
        /// The element argument here is named reqNode, and the call has the same shape as the
        /// collections' createXMLnode.
        /// </summary>
        [DispIdAttribute(1610809350)]
        void createXMLnode(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement reqNode);

        /// <summary>
        /// Unlike the collection loadXml calls, this one takes no owner argument, only the document
        /// and the node.
        /// </summary>
        [DispIdAttribute(1610809351)]
        void loadXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement parNode);
    }

    /// <summary>
    /// Has the same add, delete, remove, clear and enumerate shape as _ButtonItems, but Add takes a
    /// category name string and a lookup by name is added.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("B4A42415-E86E-45A4-9437-C61DC7A8E548")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _CategoryItems : System.Collections.IEnumerable
    {
        [DispIdAttribute(1610809346)]
        void clear();

        [DispIdAttribute(1610809347)]
        void delete(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.Interface)]
            CategoryItem d);

        /// <summary>
        /// Both strings are ref BSTRs marked In and Out, so either may be rewritten by the callee;
        /// only sKey is optional.
        /// </summary>
        [DispIdAttribute(1610809348)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        CategoryItem Add(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string categoryName,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            [OptionalAttribute()]
            ref string sKey);

        [DispIdAttribute(1610809349)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        CategoryItem AddData(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref CategoryItem d,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            [OptionalAttribute()]
            ref string sKey);

        /// <summary>
        /// A property getter that takes an argument: the DispId marks it as the get accessor of a
        /// property indexed by name, and from C# it is called as a method with the name passed by
        /// reference.
        /// </summary>
        [DispIdAttribute(1745027073)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        CategoryItem get_ItemName(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string name);

        /// <summary>
        /// The index or key travels as a VARIANT, as in _ButtonItems.Remove.
        /// </summary>
        [DispIdAttribute(1610809350)]
        void Remove(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Struct)]
            ref object vntIndexKey);

        /// <summary>
        /// The enumerator uses the same DISPID_NEWENUM and marshaler arrangement as the other
        /// collections, so foreach works here too.
        /// </summary>
        [DispIdAttribute(-4)]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Writes the collection under the given parent element of the supplied document.
        /// </summary>
        [DispIdAttribute(1610809353)]
        void createXMLnode(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement parent);

        /// <summary>
        /// The third argument here is a TargetItem rather than the ScreenItem taken by
        /// _ButtonItems.loadXml.
        /// </summary>
        [DispIdAttribute(1610809354)]
        void loadXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMElement parNode,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref TargetItem Ptarget);
    }

    /// <summary>
    /// The top-level library interface; its members take no DOM objects, only file names or a URL
    /// given as strings.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("5E2ECD5F-65E1-4B7A-9368-AA26E4415036")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _DDT2000LibXml
    {
        /// <summary>
        /// Takes no arguments and returns nothing; NewTarget below is the call that hands back a
        /// TargetItem.
        /// </summary>
        [DispIdAttribute(1610809359)]
        void ClearTarget();

        [DispIdAttribute(1610809360)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        TargetItem NewTarget();

        /// <summary>
        /// The URL is passed by value and marked In only, so, unlike the file-name parameters of
        /// the import and export calls, nothing is written back.
        /// </summary>
        [DispIdAttribute(1610809362)]
        void ReadGlobalParameters(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.BStr)]
            string url);

        /// <summary>
        /// xmlEncoding is optional, and DefaultParameterValue supplies "windows-1252" when a caller
        /// omits it; both strings are In and Out, so the callee can change them.
        /// </summary>
        [DispIdAttribute(1610809364)]
        void ExportParametersToXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string fileName,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            [OptionalAttribute()]
            [DefaultParameterValueAttribute("windows-1252")]
            ref string xmlEncoding);

        /// <summary>
        /// fileName is a ref BSTR in both directions, so the callee may change the caller's string.
        /// </summary>
        [DispIdAttribute(1610809365)]
        void ExportUceToXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string fileName);

        /// <summary>
        /// Same in/out file-name marshalling as the export call above.
        /// </summary>
        [DispIdAttribute(1610809366)]
        void ImportUceFromXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string fileName);
    }


    /// <summary>
    /// A single data item: it has a TargetItem parent like _CategoryItem, but its child collection
    /// is DataListeItems and it adds a clone call.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("1BFD1682-8FA4-4024-B1FE-677B1A0C95B1")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _DataItem
    {
        [DispIdAttribute(1610809362)]
        void clear();

        /// <summary>
        /// get_parent and set_parent share a DispId and form one COM property.
        /// </summary>
        [DispIdAttribute(1745027087)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        TargetItem get_parent();

        [DispIdAttribute(1745027087)]
        void set_parent(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref TargetItem p0);

        /// <summary>
        /// The DataListes getter and setter likewise share one DispId; the setter takes the
        /// collection by reference.
        /// </summary>
        [DispIdAttribute(1745027086)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataListeItems get_DataListes();

        [DispIdAttribute(1745027086)]
        void set_DataListes(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref DataListeItems p0);

        /// <summary>
        /// The parent argument is typed IXMLDOMNode, not IXMLDOMElement as in the category and
        /// button interfaces.
        /// </summary>
        [DispIdAttribute(1610809363)]
        void createXMLnode(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMNode reqNode);

        [DispIdAttribute(1610809364)]
        void loadXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMNode parNode);

        /// <summary>
        /// The parent is optional. IDispatchConstant marks its default as a null dispatch constant,
        /// so clone can be called without naming a TargetItem.
        /// </summary>
        [DispIdAttribute(1610809365)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataItem clone(
                                [In()]
            [OptionalAttribute()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            [System.Runtime.CompilerServices.IDispatchConstantAttribute()]
            TargetItem parent);
    }

    /// <summary>
    /// Unlike the button and category collections, AddData and Add take their arguments by value.
    /// Members for renaming an item and a second add call, AddDataSorted, are also declared here.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("32D62BC5-1506-4763-9E8B-4FC0EC6B1CFC")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
    [TypeLibTypeAttribute(((short)(4304)))]
    public interface _DataItems : System.Collections.IEnumerable
    {
        [DispIdAttribute(1610809348)]
        void delete(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.Interface)]
            DataItem d);

        /// <summary>
        /// The item is passed in only, so, unlike _ButtonItems.AddData, the caller's variable is
        /// never replaced; the result comes back only as the return value.
        /// </summary>
        [DispIdAttribute(1610809349)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataItem AddData(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.Interface)]
            DataItem d);

        /// <summary>
        /// Creates an entry from a name passed by value and returns it as a DataItem interface.
        /// </summary>
        [DispIdAttribute(1610809350)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataItem Add(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.BStr)]
            string name);

        /// <summary>
        /// Takes the item and the new name, both in only, and returns nothing.
        /// </summary>
        [DispIdAttribute(1610809351)]
        void rename(
                                [In()]
            [MarshalAsAttribute(UnmanagedType.Interface)]
            DataItem d,

                                [In()]
            [MarshalAsAttribute(UnmanagedType.BStr)]
            string name);

        /// <summary>
        /// An indexed property getter keyed by name, called as a method from C#, like the one on
        /// _CategoryItems.
        /// </summary>
        [DispIdAttribute(1745027073)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataItem get_ItemName(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.BStr)]
            ref string name);

        /// <summary>
        /// The index or key is marshalled as a VARIANT in both directions.
        /// </summary>
        [DispIdAttribute(1610809352)]
        void Remove(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Struct)]
            ref object vntIndexKey);

        /// <summary>
        /// Declared after Remove, so its vtable slot follows Remove's; moving it would shift every
        /// later slot.
        /// </summary>
        [DispIdAttribute(1610809353)]
        void clear();

        /// <summary>
        /// DISPID_NEWENUM enumerator, wrapped as IEnumerator by the custom marshaler.
        /// </summary>
        [DispIdAttribute(-4)]
        [return: MarshalAsAttribute(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FHidden)]
        new System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Writes the collection under a DOM node of the given document; the parent type is
        /// IXMLDOMNode here.
        /// </summary>
        [DispIdAttribute(1610809354)]
        void createXMLnode(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMNode parent);

        /// <summary>
        /// Reads from parNode and takes the TargetItem by reference as its third argument.
        /// </summary>
        [DispIdAttribute(1610809355)]
        void loadXml(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMDocument2 odoc,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref MSXML2.IXMLDOMNode parNode,

                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref TargetItem Ptarget);

        /// <summary>
        /// Takes the item by reference in both directions, unlike AddData in this interface, so the
        /// caller's variable may point elsewhere after the call.
        /// </summary>
        [DispIdAttribute(1610809358)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)]
        DataItem AddDataSorted(
                                [In()]
                                [Out()]
                                [MarshalAsAttribute(UnmanagedType.Interface)]
            ref DataItem d);
    }
}
