using System.Runtime.InteropServices;

namespace Elnerex.UsageLog.Common
{
    /// <summary>
    /// SystemStatus analyses network connectivity and system power status
    /// </summary>
    public static class SystemStatus
    {
        // Import wininet.dll
        [System.Runtime.InteropServices.DllImport("wininet.dll", ExactSpelling = true, SetLastError = true)]
        private extern static bool InternetGetConnectedState(ref int lpSFlags, int dwReserved);

        public enum InetConnState
        {
            modem = 1,
            lan = 2,
            proxy = 4,
            ras = 16,
            offline = 32,
            configured = 64
        }

        public static bool IsConnected()
        {
            int Desc = 0;

            //Checks if the internet is available or is on LAN.
            return SystemStatus.InternetGetConnectedState(ref Desc, 0);
        }

        public static bool IsPowered()
        {
            // Always return true, because the extension can run on a battery.
            return true;
        }

    }
}
