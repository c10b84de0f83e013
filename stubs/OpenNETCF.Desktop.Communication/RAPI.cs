// Stand-in for OpenNETCF.Desktop.Communication.RAPI: the link to a handheld device over
// ActiveSync. This machine has no ActiveSync, so no device is ever found: a connect raises no
// RAPIConnected, and every file call fails as it would with no device attached.
using System;

namespace OpenNETCF.Desktop.Communication
{
    public delegate void RAPIConnectedHandler();

    public delegate void RAPIDisconnectedHandler();

    public class RAPI : IDisposable
    {
        // With no device there is never a connection to report, so handlers are not kept.
        public event RAPIConnectedHandler RAPIConnected { add { } remove { } }

        public event RAPIDisconnectedHandler RAPIDisconnected { add { } remove { } }

        /// <summary>Waiting for a device fails at once, as none can be found; without waiting nothing follows.</summary>
        public void Connect(bool waitForConnect)
        {
            Connect(waitForConnect, -1);
        }

        public void Connect(bool waitForConnect, int timeoutSeconds)
        {
            if (waitForConnect) throw NoDevice();
        }

        public void Disconnect()
        {
        }

        public bool DeviceFileExists(string remoteFileName)
        {
            throw NoDevice();
        }

        public void CopyFileToDevice(string localFileName, string remoteFileName, bool overwrite)
        {
            throw NoDevice();
        }

        public void CopyFileFromDevice(string localFileName, string remoteFileName, bool overwrite)
        {
            throw NoDevice();
        }

        public void Dispose()
        {
        }

        private static Exception NoDevice()
        {
            return new InvalidOperationException("No device is connected (no ActiveSync link on this machine).");
        }
    }
}
