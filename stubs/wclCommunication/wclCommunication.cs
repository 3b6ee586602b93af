// Stand-in for the wcl Communication library (wclCommunication): the client states and the
// control characters shared by the wcl clients. Written from the callers in NORMENIA
// (SerialTransfer.vb, SacrificatorSensor.vb).

namespace wclCommunication
{
    /// <summary>State of a wcl client (wclSerial.wclSerialClient.State).</summary>
    public enum wclClientState
    {
        csDisconnected = 0,
        csConnecting = 1,
        csConnected = 2
    }

    /// <summary>
    /// The same states under the other name the code uses (SerialTransfer.vb compares
    /// wclSerialClient.State with wclConnectionState.csDisconnected); the values match wclClientState.
    /// </summary>
    public enum wclConnectionState
    {
        csDisconnected = 0
    }

    /// <summary>Control characters put around the frames sent over a wcl client.</summary>
    public static class wclCommConst
    {
        public const string STX = "\u0002";
        public const string CR = "\r";
    }
}
