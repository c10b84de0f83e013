// Stand-in for SerialNET: License (a plain property) and Port.List, the numbers of the serial
// ports that this machine has (see ComPorts.cs for how a number names a port).
namespace SerialNET
{
    /// <summary>Holds the key the program sets; this stand-in checks no keys.</summary>
    public class License
    {
        public string LicenseKey { get; set; }
    }

    public static class Port
    {
        /// <summary>The numbers n of the ports COMn that can be opened here, in ascending order.</summary>
        public static byte[] List
        {
            get { return ComPorts.List(); }
        }
    }
}
