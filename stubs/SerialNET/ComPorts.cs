// Part of the stand-ins for SerialNET and GpsToolsNET (also compiled into GpsToolsNET): serial
// port numbering, as the callers name ports by number only. On Windows port n is COMn. Elsewhere port n is the device named by the
// environment variable SERIAL_COM<n> (for example SERIAL_COM5=/dev/pts/3), else /dev/ttyS<n-1>.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Ports;

internal static class ComPorts
{
    private static bool IsWindows
    {
        get { return Environment.OSVersion.Platform == PlatformID.Win32NT; }
    }

    public static string Name(int number)
    {
        if (IsWindows) return "COM" + number;
        string mapped = Environment.GetEnvironmentVariable("SERIAL_COM" + number);
        return string.IsNullOrEmpty(mapped) ? "/dev/ttyS" + (number - 1) : mapped;
    }

    public static byte[] List()
    {
        var numbers = new SortedSet<byte>();
        if (IsWindows)
        {
            foreach (string name in SerialPort.GetPortNames())
            {
                byte n;
                if (name.StartsWith("COM", StringComparison.OrdinalIgnoreCase) && byte.TryParse(name.Substring(3), out n)) numbers.Add(n);
            }
        }
        else
        {
            for (int n = 1; n <= 255; n++)
            {
                if (File.Exists(Name(n))) numbers.Add((byte)n);
            }
        }
        return new List<byte>(numbers).ToArray();
    }
}
