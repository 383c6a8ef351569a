// Stand-in for VBA.Collection, the collection of the VBA library in the Visual Basic 6 runtime
// type library (outside code; DDT2000BuilderLibXml's TargetItem names it). Only the name is declared: nothing calls it.
namespace VBA
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("A4C46780-499F-101B-BB78-00AA00383CBB")]
    public interface Collection { }
}
