// Stand-in for the XMLScriptDiag type library (the script interface of the diagnostic board's driver):
// the interfaces the DiagDevDiagXML interop names, as plain managed interfaces; stubs/DiagBoard.cs implements them.
namespace XMLScriptDiag
{
    public interface _DiagInterface
    {
        string BoardName { set; }
        void ExecXml(MSXML2.IXMLDOMDocument2 Script);
    }

    public interface DiagInterface : _DiagInterface
    {
    }

    public interface SpyCallBack
    {
    }
}
