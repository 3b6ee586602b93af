/*
 * Wraps a native Cdecl export in a static managed method; the DLL is loaded on first call.
 */
using System.Runtime.InteropServices;

namespace AirplaneMode
{
    public class Manager
    {
        [DllImport("AirplaneModeOffCpp.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int AirplaneModeOff();

        public static void TurnOff()
        {

            // The native int result is discarded, so callers receive no status.
            AirplaneModeOff();
        }
    }
}
