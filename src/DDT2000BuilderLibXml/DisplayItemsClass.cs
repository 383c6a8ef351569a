/*
 * Exposes a COM collection of DisplayItem objects to .NET. Every member is an extern stub with no
 * managed body, so the CLR forwards each call across COM interop to the registered server, and the
 * server decides all behaviour. Callers create the collection and fill it through Add or AddData.
 * They drop entries with delete, Remove or clear, walk them with foreach through GetEnumerator,
 * and move the whole set to and from an MSXML2 DOM with createXMLnode and loadXml.
 */
namespace DDT2000BuilderLibXml {
    /// <summary>
    /// Because of ComImport, writing new DisplayItemsClass() makes the runtime create the COM
    /// object registered under the Guid below, and construction throws a COMException when that
    /// class is not registered. ClassInterfaceType.None means no class interface is generated, so
    /// COM clients reach the object only through _DisplayItems and DisplayItems.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("E30969C8-6E25-4C26-A930-1F155372866E")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class DisplayItemsClass : _DisplayItems, DisplayItems, System.Collections.IEnumerable {

        /// <summary>
        /// InternalCall together with extern means the call runs inside the COM object, so what
        /// state clear leaves is decided there and not in .NET.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        public virtual extern void clear();

        /// <summary>
        /// delete takes the item as an [In] interface pointer passed by value, so the caller's
        /// reference cannot be changed by it. Remove below takes a by-reference VARIANT and has its
        /// own DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern void delete([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] DisplayItem di);

        /// <summary>
        /// sKey is a BSTR passed by reference with In and Out, so any string the server writes back
        /// replaces the caller's variable once the call returns; it is also marked Optional.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809347)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern DisplayItem Add([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey);

        /// <summary>
        /// Both arguments are by reference, so the server may replace the DisplayItem reference the
        /// caller holds as well as the key string. Pass a local copy rather than a field that must
        /// keep its value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809348)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern DisplayItem AddData([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DisplayItem d, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey);

        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, so the argument can carry any
        /// type the server accepts, and whatever value the server writes back replaces the caller's
        /// variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        public virtual extern void Remove([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vntIndexKey);

        /// <summary>
        /// DispId -4 is the standard COM id for an enumerator. The custom marshaler wraps the
        /// IEnumVARIANT the server hands back as an IEnumerator, which is what lets foreach walk
        /// the collection; each element arrives as object and must be cast. FHidden keeps the
        /// member out of type-library browsers. The MarshalType string names the marshaler by its
        /// full assembly name and must stay exact for the marshaler to load.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Cust" +
            "omMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a" +
            "3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Writes into the MSXML2 document odoc under the parent element. Both are passed by
        /// reference, so the server may replace either reference the caller holds.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        public virtual extern void createXMLnode([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement parent);

        /// <summary>
        /// The third argument is a ScreenItem, the same type that LabelItemClass returns from
        /// get_parent, and it is handed over together with the document and node when reading back
        /// from XML.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        public virtual extern void loadXml([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement parNode, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref ScreenItem Pscreen);
    }
}
