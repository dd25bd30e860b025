// Stand-in for the device's identity library (sysdata): the handheld's own device GUID and ID
// are not to be had here, so this machine's identity stands in for them.
using System;
using System.IO;

namespace sysdata
{
    public class deviceD
    {
        // The GUID is this machine's /etc/machine-id (32 hex digits).
        public static Guid GetDeviceGuid()
        {
            return new Guid(File.ReadAllText("/etc/machine-id").Trim());
        }

        // The ID is this machine's name.
        public static string GetDeviceID()
        {
            return Environment.MachineName;
        }
    }
}
