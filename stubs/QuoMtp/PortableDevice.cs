// Stand-in for the QuoMtp library (a phone reached over MTP / Windows Portable Devices).
// There is no MTP here: this device is never connected, so it has no folders, and every
// transfer fails with an IOException that the callers' handlers log.
using System.Collections.Generic;
using System.IO;

namespace QuoMtp
{
    public class PortableDeviceObject
    {
        public PortableDeviceObject(string id, string name) { Id = id; Name = name; }
        public string Id { get; }
        public string Name { get; }
    }

    public class PortableDeviceFile : PortableDeviceObject
    {
        public PortableDeviceFile(string id, string name) : base(id, name) { }
    }

    public class PortableDeviceFolder : PortableDeviceObject
    {
        public PortableDeviceFolder(string id, string name) : base(id, name) { }
        public List<PortableDeviceObject> Files { get; } = new List<PortableDeviceObject>();
    }

    public class PortableDevice
    {
        public PortableDevice(string deviceId = "") { DeviceId = deviceId ?? ""; }

        public string DeviceId { get; }

        /// <summary>The map folder on the phone; Nothing, as no phone is connected.</summary>
        public PortableDeviceFolder GetMXMapFolder() => null;

        /// <summary>The sub-folder of parent with that name, or Nothing when it is not there.</summary>
        public PortableDeviceFolder GetFolder(PortableDeviceFolder parent, string name)
        {
            if (parent == null) return null;
            foreach (var o in parent.Files)
                if (o is PortableDeviceFolder f && string.Equals(f.Name, name, System.StringComparison.OrdinalIgnoreCase)) return f;
            return null;
        }

        public void UploadFile(string fileName, string parentId) =>
            throw new IOException("No portable device is connected: " + Path.GetFileName(fileName) + " was not sent.");

        public void DeleteFile(PortableDeviceFile file, string parentId) =>
            throw new IOException("No portable device is connected: " + (file == null ? "" : file.Name) + " was not deleted.");
    }
}
