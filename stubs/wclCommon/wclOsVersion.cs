// Stand-in for part of the wcl Common library (wclCommon): the Windows version check used by wclCommon's
// wclPowerEventsMonitor.cs and wclMessageBroadcaster.cs. Written from those callers.
// OsVersion is (major << 8) | minor of Windows, and 0 on any other system: there are no Windows
// power events there, so wclPowerEventsMonitor.Open reports WCL_E_POWERMONITOR_OS_NOTSUPPORT.

using System;

namespace wclCommon
{
    public static class wclOsVersion
    {
        public const int OS_VERSION_2K = 0x0500;

        public static int OsVersion
        {
            get
            {
                OperatingSystem os = Environment.OSVersion;
                if (os.Platform != PlatformID.Win32NT)
                    return 0;
                return (os.Version.Major << 8) | os.Version.Minor;
            }
        }

        /// <summary>Windows IoT is not detected: always false.</summary>
        public static bool IsWinIot
        {
            get { return false; }
        }
    }
}
