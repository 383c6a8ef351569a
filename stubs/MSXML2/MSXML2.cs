// Stand-in for the MSXML2 type library (Microsoft XML, a Windows component): the DOM interfaces and
// document coclasses the suite names, as plain managed types over System.Xml. A node is a view of the
// XmlNode of its document, so reading or changing it reads or changes that document.
#pragma warning disable 0684 // CoClass on plain managed interfaces: VB New creates the coclass
namespace MSXML2
{
    using System.Globalization;
    using System.Runtime.InteropServices;
    using System.Xml;

    public interface IXMLDOMNode
    {
        string nodeName { get; }
        string text { get; set; }
        string xml { get; }
        IXMLDOMNode firstChild { get; }
        IXMLDOMNode nextSibling { get; }
        bool hasChildNodes();
        IXMLDOMNode appendChild(IXMLDOMNode newChild);
        IXMLDOMNode cloneNode(bool deep);
        IXMLDOMNode selectSingleNode(string queryString);
    }

    public interface IXMLDOMElement : IXMLDOMNode
    {
        object getAttribute(string name);
        void setAttribute(string name, object value);
    }

    public interface IXMLDOMText : IXMLDOMNode { }

    public interface IXMLDOMDocument : IXMLDOMNode
    {
        IXMLDOMElement documentElement { get; }
        IXMLDOMElement createElement(string tagName);
        IXMLDOMText createTextNode(string data);
        bool loadXML(string bstrXML);
    }

    public interface IXMLDOMDocument2 : IXMLDOMDocument { }

    [CoClass(typeof(DOMDocumentClass))]
    public interface DOMDocument : IXMLDOMDocument2 { }

    [CoClass(typeof(FreeThreadedDOMDocumentClass))]
    public interface FreeThreadedDOMDocument : IXMLDOMDocument2 { }

    public class DOMDocumentClass : XMLDOMDocument, DOMDocument { }

    /// <summary>
    /// This behaves exactly like DOMDocumentClass, because the XmlDocument underneath takes no
    /// locks, whereas the MSXML free-threaded document is built to be shared by several threads at
    /// once.
    /// </summary>
    public class FreeThreadedDOMDocumentClass : XMLDOMDocument, FreeThreadedDOMDocument { }

    /// <summary>Any node: wraps the System.Xml node it shows.</summary>
    public class XMLDOMNode : IXMLDOMNode
    {
        internal readonly XmlNode n;
        internal XMLDOMNode(XmlNode node) { n = node; }

        internal static IXMLDOMNode Wrap(XmlNode node)
        {
            if (node == null) return null;
            if (node is XmlElement) return new XMLDOMElement(node);
            if (node is XmlText) return new XMLDOMText(node);
            return new XMLDOMNode(node);
        }

        XmlDocument Doc { get { return n as XmlDocument ?? n.OwnerDocument; } }
        public string nodeName { get { return n.Name; } }
        public string text { get { return n.InnerText; } set { n.InnerText = value; } }
        public string xml { get { return n.OuterXml; } }
        public IXMLDOMNode firstChild { get { return Wrap(n.FirstChild); } }
        public IXMLDOMNode nextSibling { get { return Wrap(n.NextSibling); } }
        public bool hasChildNodes() { return n.HasChildNodes; }
        public IXMLDOMNode cloneNode(bool deep) { return Wrap(n.CloneNode(deep)); }
        public IXMLDOMNode selectSingleNode(string queryString) { return Wrap(n.SelectSingleNode(queryString)); }

        /// <summary>A node of another document is copied into this one, as MSXML accepts it.</summary>
        public IXMLDOMNode appendChild(IXMLDOMNode newChild)
        {
            XmlNode c = ((XMLDOMNode)newChild).n;
            if (c.OwnerDocument != Doc) c = Doc.ImportNode(c, true);
            return Wrap(n.AppendChild(c));
        }
    }

    public class XMLDOMElement : XMLDOMNode, IXMLDOMElement
    {
        internal XMLDOMElement(XmlNode node) : base(node) { }
        public object getAttribute(string name) { XmlAttribute a = ((XmlElement)n).GetAttributeNode(name); return a == null ? null : a.Value; }
        public void setAttribute(string name, object value) { ((XmlElement)n).SetAttribute(name, System.Convert.ToString(value, CultureInfo.InvariantCulture)); }
    }

    public class XMLDOMText : XMLDOMNode, IXMLDOMText
    {
        internal XMLDOMText(XmlNode node) : base(node) { }
    }

    /// <summary>A document; loadXML answers false and leaves it empty when the text does not parse.</summary>
    public class XMLDOMDocument : XMLDOMNode, IXMLDOMDocument2
    {
        internal XMLDOMDocument() : base(new XmlDocument()) { }
        XmlDocument D { get { return (XmlDocument)n; } }
        public IXMLDOMElement documentElement { get { return (IXMLDOMElement)Wrap(D.DocumentElement); } }
        public IXMLDOMElement createElement(string tagName) { return (IXMLDOMElement)Wrap(D.CreateElement(tagName)); }
        public IXMLDOMText createTextNode(string data) { return (IXMLDOMText)Wrap(D.CreateTextNode(data)); }

        public bool loadXML(string bstrXML)
        {
            try { D.LoadXml(bstrXML); return true; }
            catch (XmlException) { D.RemoveAll(); return false; }
        }
    }
}
