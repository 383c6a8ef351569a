// Stand-in for the USB board enumerator (DevicesEnumClass of the DevicesEnumeration interop, a device service): it lists the
// stand-in diagnostic boards that DIAGBOARD_IN names (see stubs/DiagBoard.cs) and raises no events.
namespace DevicesEnumeration
{
    using System;
    using System.IO;
    using System.Security;

    public class DevicesEnumClass : DevicesEnum
    {
        public event __DevicesEnum_DeviceIsArrivedEventHandler DeviceIsArrived { add { } remove { } }
        public event __DevicesEnum_DeviceIsRemovedEventHandler DeviceIsRemoved { add { } remove { } }
        public event __DevicesEnum_DevicesHaveChangedEventHandler DevicesHaveChanged { add { } remove { } }

        public string DevicesList
        {
            get
            {
                string s = Environment.GetEnvironmentVariable("DIAGBOARD_IN");
                if (string.IsNullOrEmpty(s)) s = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DiagBoard"), "SIMBOARD.in");
                string list = "<dl>";
                foreach (string f in s.Split(Path.PathSeparator))
                    list += "<d><sn>" + SecurityElement.Escape(Path.GetFileNameWithoutExtension(f)) + "</sn></d>";
                return list + "</dl>";
            }
        }
    }
}
