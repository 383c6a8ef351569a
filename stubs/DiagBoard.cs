// Stand-in for the diagnostic interface board and its driver (the DiagDevDiagInterface coclass of DiagDevDiagXML, a USB
// CAN device): it runs the driver's XML scripts against files instead of a CAN bus.
// DIAGBOARD_IN names the frame file of each board (several separated by Path.PathSeparator); default
// <ApplicationData>/DiagBoard/SIMBOARD.in. A board's serial number (its BoardName) is the file name without
// extension. The file holds the frames the tester sends, one hex frame a line, read in order; the frames the
// board sends are appended one a line to the file beside it with extension .out.
namespace DiagDevDiagXML
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Threading;
    using MSXML2;

    public class DiagBoard : DiagDevDiagInterface, XMLScriptDiag.DiagInterface
    {
        const int Poll = 50, Timeout = 1000, E_FAIL = unchecked((int)0x80004005);
        // Offset reached in each frame file, kept while the program runs.
        static readonly Dictionary<string, long> read = new Dictionary<string, long>();
        string inFile;
        int baud;

        internal static string[] Files()
        {
            string s = Environment.GetEnvironmentVariable("DIAGBOARD_IN");
            if (string.IsNullOrEmpty(s)) s = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DiagBoard"), "SIMBOARD.in");
            return s.Split(Path.PathSeparator);
        }

        void DiagDevDiagInterface._VtblGap7_3() { }

        public XMLScriptDiag.DiagInterface Interface { get { return this; } }

        /// <summary>Opens the board of that serial number; "" closes it.</summary>
        public string BoardName
        {
            set
            {
                inFile = null;
                if (string.IsNullOrEmpty(value)) return;
                inFile = Array.Find(Files(), f => Path.GetFileNameWithoutExtension(f) == value);
                if (inFile == null) throw new COMException("No diagnostic board with serial number '" + value + "'", E_FAIL);
                inFile = Path.GetFullPath(inFile);
            }
        }

        /// <summary>
        /// b sets the bus speed; each x is an exchange: s/d sends a frame, r receives the next one into a d,
        /// or with a c checks that it starts with c, adding e ErrorRcvCmp and the d received when not.
        /// A receive that gets nothing in time or does not match ends the script.
        /// </summary>
        public void ExecXml(IXMLDOMDocument2 Script)
        {
            if (inFile == null) throw new COMException("Diagnostic board not open", E_FAIL);
            for (IXMLDOMNode n = Script.documentElement.firstChild; n != null; n = n.nextSibling)
            {
                if (n.nodeName == "b") baud = int.Parse(n.text);
                else if (n.nodeName == "x" && !Exchange(Script, n)) return;
            }
        }

        bool Exchange(IXMLDOMDocument2 doc, IXMLDOMNode x)
        {
            for (IXMLDOMNode n = x.firstChild; n != null; n = n.nextSibling)
            {
                if (n.nodeName == "s")
                {
                    for (IXMLDOMNode d = n.firstChild; d != null; d = d.nextSibling)
                        if (d.nodeName == "d") File.AppendAllText(Path.ChangeExtension(inFile, ".out"), Frame(d.text) + Environment.NewLine);
                }
                else if (n.nodeName == "r")
                {
                    string f = Receive();
                    if (f == null) return false;
                    IXMLDOMNode c = n.selectSingleNode("c");
                    if (c == null) Add(doc, n, "d", f);
                    else if (!f.StartsWith(Frame(c.text)))
                    {
                        Add(doc, n, "e", "ErrorRcvCmp");
                        Add(doc, n, "d", f);
                        return false;
                    }
                }
            }
            return true;
        }

        static string Frame(string hex) { return hex.Replace(" ", "").Trim().ToUpperInvariant(); }

        static void Add(IXMLDOMDocument2 doc, IXMLDOMNode parent, string name, string text)
        {
            parent.appendChild(doc.createElement(name)).appendChild(doc.createTextNode(text));
        }

        /// <summary>The next frame of the file, waiting for it up to Timeout; null when none comes.</summary>
        string Receive()
        {
            for (int waited = 0; ; waited += Poll)
            {
                string f = NextLine();
                if (f != null || waited >= Timeout) return f;
                Thread.Sleep(Poll);
            }
        }

        /// <summary>Reads the next complete, non-empty line after the offset reached and moves past it.</summary>
        string NextLine()
        {
            if (!File.Exists(inFile)) return null;
            lock (read)
            {
                using (FileStream s = new FileStream(inFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
                {
                    long p;
                    read.TryGetValue(inFile, out p);
                    s.Position = p;
                    StringBuilder line = new StringBuilder();
                    for (int b = s.ReadByte(); b >= 0; b = s.ReadByte())
                    {
                        if (b != '\n') { line.Append((char)b); continue; }
                        read[inFile] = s.Position;
                        string f = Frame(line.ToString());
                        if (f.Length > 0) return f;
                        line.Length = 0;
                    }
                    return null;
                }
            }
        }
    }
}
