/*
 * Declares a COM object model for targets, categories, screens and data items, each of which can
 * be written to and read from an MSXML DOM document. Every class marked ComImport is a wrapper:
 * creating one in .NET creates the registered COM class with that GUID, and each extern
 * InternalCall member forwards to that COM object. DataItemClass is the exception: it implements
 * the same interfaces in managed code and keeps its settings in its own properties. Collections
 * hold items through Add, AddData, delete, Remove and get_ItemName, and return an enumerator
 * marshalled as IEnumerator. The loadXml methods on collections also take the owning target.
 */
namespace DDT2000BuilderLibXml
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;

    /// <summary>
    /// ClassInterface None means COM clients see this class only through _CategoryItem and
    /// CategoryItem, with no generated class interface.
    /// </summary>
    [Guid("9E967430-65C2-4CF2-AC72-E10309CF5B05"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport, ClassInterface(ClassInterfaceType.None)]
    public class CategoryItemClass : _CategoryItem, CategoryItem
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void clear();
        /// <summary>
        /// Both parameters are [In, Out] ref, so the COM side may replace the document or element
        /// the caller's variables refer to, and callers must pass variables rather than
        /// expressions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement reqNode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement parNode);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
        public virtual extern TargetItem get_parent();
        /// <summary>
        /// get_Screens and set_Screens share DispId 0x68030002, and get_parent and set_parent share
        /// 0x68030001, because in COM the get and put of one property use the same dispatch id.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ScreenItems get_Screens();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
        public virtual extern void set_parent([In, Out, MarshalAs(UnmanagedType.Interface)] ref TargetItem p0);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)]
        public virtual extern void set_Screens([In, Out, MarshalAs(UnmanagedType.Interface)] ref ScreenItems p0);
    }

    /// <summary>
    /// COM collection of CategoryItem objects. It implements IEnumerable, so managed code can walk
    /// it with foreach.
    /// </summary>
    [ComImport, Guid("23DEFE80-90BA-48B2-8FE0-3D03AEFDCB10"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CategoryItemsClass : _CategoryItems, CategoryItems, IEnumerable
    {
        /// <summary>
        /// sKey is Optional and may be left out. Both strings travel as BSTR by reference, so the
        /// callee can change the caller's variables.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern CategoryItem Add([In, Out, MarshalAs(UnmanagedType.BStr)] ref string categoryName, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sKey);
        /// <summary>
        /// Takes an existing CategoryItem by reference rather than building one from a name. The
        /// returned item is the one the collection holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CategoryItem AddData([In, Out, MarshalAs(UnmanagedType.Interface)] ref CategoryItem d, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void clear();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void delete([In, MarshalAs(UnmanagedType.Interface)] CategoryItem d);
        /// <summary>
        /// DispId -4 is the standard COM id for a new enumerator. The custom marshaler turns the
        /// returned IEnumVARIANT into an IEnumerator, and TypeLibFunc 0x40 hides the member from
        /// type-library browsers.
        /// </summary>
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern CategoryItem get_ItemName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string name);
        /// <summary>
        /// vntIndexKey is marshalled as a VARIANT, so the COM side decides how to read it. delete
        /// instead takes the item itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vntIndexKey);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement parent);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        public virtual extern void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement parNode, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TargetItem Ptarget);
    }

    /// <summary>
    /// ComSourceInterfaces names __DDT2000LibXml as the event source. WarningInfo events arrive
    /// through COM connection points once a handler is attached.
    /// </summary>
    [ComSourceInterfaces("DDT2000BuilderLibXml.__DDT2000LibXml\0\0"), ClassInterface(ClassInterfaceType.None), Guid("9736AC57-0A46-4165-9F91-E0B8673B7F3B"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class DDT2000LibXmlClass : _DDT2000LibXml, DDT2000LibXml, __DDT2000LibXml_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern void ClearTarget();
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TargetItem NewTarget();
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ReadGlobalParameters([In, MarshalAs(UnmanagedType.BStr)] string url);
        /// <summary>
        /// When xmlEncoding is omitted, DefaultParameterValue supplies "windows-1252".
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExportParametersToXml([In, Out, MarshalAs(UnmanagedType.BStr)] ref string fileName, [In, Out, Optional, DefaultParameterValue("windows-1252"), MarshalAs(UnmanagedType.BStr)] ref string xmlEncoding);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        public virtual extern void ExportUceToXml([In, Out, MarshalAs(UnmanagedType.BStr)] ref string fileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        public virtual extern void ImportUceFromXml([In, Out, MarshalAs(UnmanagedType.BStr)] ref string fileName);
        /// <summary>
        /// These are the add and remove accessors of the WarningInfo event. Adding a handler
        /// subscribes to the COM source and removing it unsubscribes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_WarningInfo(__DDT2000LibXml_WarningInfoEventHandler handler);
    }

    /// <summary>
    /// One data of a target (Data of the description), held by managed code: SimulateurLibrary's data inherits it.
    /// </summary>
    [Guid("F7EDE64D-CFD7-4EDA-813B-387AC5110716"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class DataItemClass : _DataItem, DataItem
    {
        /// <summary>
        /// Set only by set_parent and clone. clear leaves it unchanged, so a cleared data keeps its
        /// parent.
        /// </summary>
        private TargetItem m_parent;
        /// <summary>
        /// These are plain auto-properties with no checks, so any value, including a negative
        /// NumberBits, is stored as given.
        /// </summary>
        public string dataName { get; set; }
        /// <summary>
        /// Size in bits, also for byte data (8 per byte).
        /// </summary>
        public int NumberBits { get; set; }
        public bool Signe { get; set; }
        public bool numerique { get; set; }
        public bool Ascii { get; set; }
        public bool liste { get; set; }
        public string Unite { get; set; }
        /// <summary>
        /// Scaled value = (CoeffA * raw + CoeffB) / CoeffC.
        /// </summary>
        public double CoeffA { get; set; }
        public double CoeffB { get; set; }
        public double CoeffC { get; set; }
        /// <summary>
        /// Managed code uses this public property, while COM clients reach the same object through
        /// the explicit _DataItem accessors below. It can be set to null, and clone allows for
        /// that.
        /// </summary>
        public DataListeItems DataListes { get; set; }

        /// <summary>
        /// Calling the virtual clear here runs a derived override before the derived constructor
        /// body has run.
        /// </summary>
        public DataItemClass()
        {
            clear();
        }

        /// <summary>
        /// Back to the defaults of a new data: 8 bits, numeric, unsigned, (1 * raw + 0) / 1, no list.
        /// </summary>
        [DispId(0x60030012)]
        public virtual void clear()
        {
            // clear replaces DataListes with a new empty list instead of emptying the old one. A
            // reference taken earlier still holds the old entries.
            dataName = "";
            NumberBits = 8;
            Signe = false;
            numerique = true;
            Ascii = false;
            liste = false;
            Unite = "";
            CoeffA = 1;
            CoeffB = 0;
            CoeffC = 1;
            DataListes = new DataListeItemsClass();
        }
        /// <summary>
        /// Throws NotSupportedException on every call, whether made through COM or managed code.
        /// Its node parameters are IXMLDOMNode, where CategoryItemClass uses IXMLDOMElement.
        /// </summary>
        [DispId(0x60030013)]
        public virtual void createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMNode reqNode) { throw new NotSupportedException("DataItem XML is read and written by the description readers"); }
        [DispId(0x60030014)]
        public virtual void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMNode parNode) { throw new NotSupportedException("DataItem XML is read and written by the description readers"); }
        /// <summary>
        /// Returns null until set_parent or clone supplies a target.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6803000f)]
        public virtual TargetItem get_parent() { return m_parent; }
        /// <summary>
        /// Visible only through _DataItem, and returns the same list object as DataListes rather
        /// than a copy.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6803000e)]
        DataListeItems _DataItem.get_DataListes() { return DataListes; }
        /// <summary>
        /// A copy of the same class with its own list; it belongs to parent (none when omitted).
        /// </summary>
        [DispId(0x60030015)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual DataItem clone([In, MarshalAs(UnmanagedType.Interface), IDispatchConstant] TargetItem parent = null)
        {
            // MemberwiseClone keeps the runtime type and copies every field shallowly, so a
            // derived instance clones to the derived type and the strings are shared. The parent
            // and the list are replaced next.
            DataItemClass copy = (DataItemClass) MemberwiseClone();
            copy.m_parent = parent;
            // The copy gets a fresh list so that edits to it never reach the original's list.
            copy.DataListes = new DataListeItemsClass();
            // When the original's list was set to null, the copy still ends up with an empty list
            // instead of null.
            if (DataListes != null)
            {
                foreach (DataListeItem item in DataListes)
                {
                    // Entries are rebuilt in enumeration order from Valeur and libelle. For
                    // example, if the original has two entries, the copy gets two new ones with
                    // the same values, and removing one from the copy still leaves two in the
                    // original.
                    copy.DataListes.Add(item.Valeur, item.libelle);
                }
            }
            return copy;
        }
        /// <summary>
        /// Stores the reference only. It does not add this data to any collection of the target.
        /// </summary>
        [DispId(0x6803000f)]
        public virtual void set_parent([In, Out, MarshalAs(UnmanagedType.Interface)] ref TargetItem p0) { m_parent = p0; }
        /// <summary>
        /// Stores whatever list is passed, including null.
        /// </summary>
        [DispId(0x6803000e)]
        void _DataItem.set_DataListes([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataListeItems p0) { DataListes = p0; }
    }

    /// <summary>
    /// COM collection of DataItem objects. It can hold managed DataItemClass instances as well as
    /// COM ones.
    /// </summary>
    [ComImport, Guid("C8283213-3865-4825-9BD5-5794FBC889D0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class DataItemsClass : _DataItems, DataItems, IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void delete([In, MarshalAs(UnmanagedType.Interface)] DataItem d);
        /// <summary>
        /// Unlike CategoryItemsClass.AddData, this passes the item In only, so the caller's
        /// variable cannot be replaced.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DataItem AddData([In, MarshalAs(UnmanagedType.Interface)] DataItem d);
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// Creates an item from the name alone and returns it, so the caller can set the rest of
        /// its fields.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DataItem Add([In, MarshalAs(UnmanagedType.BStr)] string name);
        /// <summary>
        /// Takes the item and its new name together, so the collection can update its own record of
        /// that item's name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void rename([In, MarshalAs(UnmanagedType.Interface)] DataItem d, [In, MarshalAs(UnmanagedType.BStr)] string name);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void clear();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DataItem get_ItemName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string name);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vntIndexKey);
        /// <summary>
        /// Writes the collection under parent. Any DataItemClass it holds throws from its own
        /// createXMLnode if that method is called.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        public virtual extern void createXMLnode([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMNode parent);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        public virtual extern void loadXml([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMDocument2 odoc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMNode parNode, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TargetItem Ptarget);
        /// <summary>
        /// Takes the item by reference, unlike AddData, so the COM side may replace the caller's
        /// variable.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern DataItem AddDataSorted([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataItem d);
    }
}
