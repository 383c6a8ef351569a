/*
 * Creatable COM class whose two members write to and read from an MSXML2 DOM element, both
 * dispatched to the COM object at run time.
 */
namespace DDT2000BuilderLibXml {
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.ComTypes;
  
  
  [Guid("4E0C99F7-97EF-4859-AC7D-C0EC4E3B681F")]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ComImport()]
  public class PanneItemClass : _PanneItem, PanneItem {
    
    /// <summary>
    /// Takes an element rather than a generic node and returns nothing; the element ref may be
    /// replaced on return.
    /// </summary>
    [DispId(0x60030002)]
    public virtual extern void createXMLnode([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMElement reqNode);
    
    [DispId(0x60030003)]
    public virtual extern void loadXml([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMDocument2 odoc, [MarshalAs(UnmanagedType.Interface)] [In] [Out] ref MSXML2.IXMLDOMElement parNode);
  }
}
