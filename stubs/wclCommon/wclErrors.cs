// Stand-in for part of the wcl Common library (wclCommon): the result codes that wclCommon's
// wclMessageBroadcaster.cs and wclPowerEventsMonitor.cs return. Written from those callers; the
// values are this stand-in's own (0 is success; the callers only compare with the names).

namespace wclCommon
{
    public static class wclErrors
    {
        public const int WCL_E_INVALID_ARGUMENT = 0x00010001;
        public const int WCL_E_OPERATION_FAILED = 0x00010002;
        public const int WCL_E_NOT_IMPLEMENTED = 0x00010003;
        public const int WCL_E_TIMEOUT = 0x00010004;
        public const int WCL_E_NOT_INITIALIZED = 0x00010005;
        public const int WCL_E_INCORRECT_USE = 0x00010006;
        public const int WCL_E_ITEM_ALREADY_REGISTERED = 0x00010007;
        public const int WCL_E_ITEM_NOT_FOUND = 0x00010008;
        public const int WCL_E_CREATE_MUTEX_FAILED = 0x00010009;
        public const int WCL_E_CREATE_EVENT_FAILED = 0x0001000A;
        public const int WCL_E_BROADCASTER_THREAD_CREATE_FAILED = 0x00010010;
        public const int WCL_E_BROADCASTER_WINDOW_CREATE_FAILED = 0x00010011;
        public const int WCL_E_BROADCASTER_DEVNOTIFY_FAILED = 0x00010012;
        public const int WCL_E_RECEIVER_NOT_LISTENING = 0x00010020;
        public const int WCL_E_RECEIVER_ALREADY_LISTENING = 0x00010021;
        public const int WCL_E_POWERMONITOR_ACTIVE = 0x00010030;
        public const int WCL_E_POWERMONITOR_NOT_ACTIVE = 0x00010031;
        public const int WCL_E_POWERMONITOR_OS_NOTSUPPORT = 0x00010032;
    }
}
