namespace DDT2000BuilderLibXml
{
    using System.Collections;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Coclass interface of DataItemClass, with the properties callers read through it (a
    /// DataPositionItem's data).
    /// </summary>
    [ComImport, Guid("1BFD1682-8FA4-4024-B1FE-677B1A0C95B1"), CoClass(typeof(DataItemClass))]
    public interface DataItem : _DataItem
    {
        [DispId(0x68030000)] string dataName { get; set; }
        [DispId(0x68030001)] int NumberBits { get; set; }
        [DispId(0x68030002)] bool Signe { get; set; }
        [DispId(0x68030003)] bool numerique { get; set; }
        [DispId(0x68030004)] bool Ascii { get; set; }
        [DispId(0x68030005)] bool liste { get; set; }
        [DispId(0x68030006)] string Unite { get; set; }
        [DispId(0x68030007)] double CoeffA { get; set; }
        [DispId(0x68030008)] double CoeffB { get; set; }
        [DispId(0x68030009)] double CoeffC { get; set; }
        [DispId(0x6803000e)] DataListeItems DataListes { get; set; }
    }

    /// <summary>
    /// One value of a list data and its text.
    /// </summary>
    [ComImport, Guid("5508B259-EF3E-40B8-A934-A8ADBD8D1673"), CoClass(typeof(DataListeItemClass))]
    public interface DataListeItem
    {
        [DispId(0x68030000)] int Valeur { get; set; }
        [DispId(0x68030001)] string libelle { get; set; }
    }

    [ComImport, Guid("2109496F-2878-44F6-AFCB-7A805966B3D3"), CoClass(typeof(DataListeItemsClass))]
    public interface DataListeItems : IEnumerable
    {
        [DispId(0x60030001)]
        DataListeItem Add([In] int Valeur, [In, MarshalAs(UnmanagedType.BStr)] string libelle);
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Where a data sits in a request or reply: first byte (from 1), first bit, byte order, and
    /// whether it is a parameter of the request (param) or a data of the reply.
    /// </summary>
    [ComImport, Guid("754F632F-5726-406A-84CA-5CDE9D00AC10"), CoClass(typeof(DataPositionItemClass))]
    public interface DataPositionItem
    {
        [DispId(0x68030000)] string dataName { get; set; }
        [DispId(0x68030001)] DataItem data { get; set; }
        [DispId(0x68030002)] int StartOctet { get; set; }
        [DispId(0x68030003)] int StartBit { get; set; }
        [DispId(0x68030004)] bool LittleEndian { get; set; }
        [DispId(0x68030005)] bool param { get; set; }
    }

    [ComImport, Guid("136EBCD1-883B-4A3E-B1F5-28C6DF33D209"), CoClass(typeof(DataPositionItemsClass))]
    public interface DataPositionItems : IEnumerable
    {
        [DispId(0x60030001)]
        DataPositionItem AddData([In, MarshalAs(UnmanagedType.Interface)] DataPositionItem d);
        /// <summary>
        /// The first position of that data name, or null.
        /// </summary>
        [DispId(0x68030001)]
        DataPositionItem ItemName([In, MarshalAs(UnmanagedType.BStr)] string name);
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }

    [Guid("325DD634-45FD-4BDC-A912-FCD1BAD58EA7"), ClassInterface(ClassInterfaceType.None)]
    public class DataListeItemClass : DataListeItem
    {
        public int Valeur { get; set; }
        public string libelle { get; set; }
    }

    /// <summary>
    /// The values of a list data, in the order they were added.
    /// </summary>
    [Guid("71675D91-051F-4982-A53B-F1A85FA25F84"), ClassInterface(ClassInterfaceType.None)]
    public class DataListeItemsClass : DataListeItems
    {
        private readonly ArrayList items = new ArrayList();

        public virtual DataListeItem Add(int Valeur, string libelle)
        {
            DataListeItem item = new DataListeItemClass { Valeur = Valeur, libelle = libelle };
            items.Add(item);
            return item;
        }

        public virtual IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    [Guid("E3AB899E-609B-4508-9A17-E68787DCE52C"), ClassInterface(ClassInterfaceType.None)]
    public class DataPositionItemClass : DataPositionItem
    {
        public string dataName { get; set; } = "";
        public DataItem data { get; set; }
        public int StartOctet { get; set; } = 1;
        public int StartBit { get; set; }
        public bool LittleEndian { get; set; }
        public bool param { get; set; }
    }

    /// <summary>
    /// The data positions of a request, in the order they were added.
    /// </summary>
    [Guid("F76D765A-0156-4C84-B451-5EAF85D93B5F"), ClassInterface(ClassInterfaceType.None)]
    public class DataPositionItemsClass : DataPositionItems
    {
        private readonly ArrayList items = new ArrayList();

        public virtual DataPositionItem AddData(DataPositionItem d)
        {
            items.Add(d);
            return d;
        }

        public virtual DataPositionItem ItemName(string name)
        {
            foreach (DataPositionItem d in items)
            {
                if (d.dataName == name)
                {
                    return d;
                }
            }
            return null;
        }

        public virtual IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }
}
