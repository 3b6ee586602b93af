// Stand-in for part of the wcl Common library (wclCommon): the Windows API wrappers wclWinAPI,
// wclUser32, wclSetupApi, wclCfgMgr and wclHelpers that wclCommon's wclMessageBroadcaster.cs calls.
// Written from that caller. Plain: there are no kernel objects, windows, device notifications or
// power notifications here, so every call reports failure (zero handle, false, WAIT_FAILED, a
// nonzero CONFIGRET) and wclMessageBroadcaster returns its own error codes without throwing.
// Only wclHelpers.AllocHGlobal and wclWinAPI.GetTickCount do real work.

using System;
using System.Runtime.InteropServices;
using System.Text;

namespace wclCommon
{
    public static class wclWinAPI
    {
        public const UInt32 INFINITE = 0xFFFFFFFF;
        public const UInt32 WAIT_TIMEOUT = 0x00000102;
        public const UInt32 WAIT_IO_COMPLETION = 0x000000C0;
        public const UInt32 WAIT_FAILED = 0xFFFFFFFF;
        public const int MAXIMUM_WAIT_OBJECTS = 64;
        public static readonly IntPtr INVALID_HANDLE_VALUE = new IntPtr(-1);

        public static IntPtr CreateEvent(IntPtr Attributes, bool ManualReset, bool InitialState, string Name)
        {
            return IntPtr.Zero;
        }

        public static bool SetEvent(IntPtr Event) { return false; }

        public static bool ReleaseMutex(IntPtr Mutex) { return false; }

        public static bool CloseHandle(IntPtr Handle) { return false; }

        public static UInt32 WaitForSingleObject(IntPtr Handle, UInt32 Milliseconds) { return WAIT_FAILED; }

        public static UInt32 WaitForMultipleObjects(UInt32 Count, IntPtr[] Handles, bool WaitAll, UInt32 Milliseconds)
        {
            return WAIT_FAILED;
        }

        public static UInt32 WaitForMultipleObjectsEx(UInt32 Count, IntPtr[] Handles, bool WaitAll,
            UInt32 Milliseconds, bool Alertable)
        {
            return WAIT_FAILED;
        }

        /// <summary>No APCs exist here: returns 0 at once.</summary>
        public static UInt32 SleepEx(UInt32 Milliseconds, bool Alertable) { return 0; }

        public static UInt32 GetTickCount()
        {
            return unchecked((UInt32)Environment.TickCount);
        }

        public static IntPtr LoadLibrary(string FileName) { return IntPtr.Zero; }

        public static bool FreeLibrary(IntPtr Module) { return false; }

        public static Delegate GetProcAddress(IntPtr Module, string ProcName, Type DelegateType) { return null; }
    }

    public static class wclHelpers
    {
        /// <summary>Named kernel mutexes do not exist here: returns IntPtr.Zero.</summary>
        public static IntPtr CreateMutex(string Name, bool InitialOwner, bool Inherit)
        {
            return IntPtr.Zero;
        }

        /// <summary>Unmanaged memory (Marshal.AllocHGlobal); IntPtr.Zero when out of memory.</summary>
        public static IntPtr AllocHGlobal(int Size)
        {
            try
            {
                return Marshal.AllocHGlobal(Size);
            }
            catch (OutOfMemoryException)
            {
                return IntPtr.Zero;
            }
        }
    }

    public static class wclUser32
    {
        public const UInt32 WM_DESTROY = 0x0002;
        public const UInt32 WM_CLOSE = 0x0010;
        public const UInt32 WM_DEVICECHANGE = 0x0219;
        public const int DBT_DEVICEARRIVAL = 0x8000;
        public const int DBT_DEVICEREMOVECOMPLETE = 0x8004;
        public const UInt32 DBT_DEVTYP_DEVICEINTERFACE = 0x00000005;
        public const UInt32 DEVICE_NOTIFY_ALL_INTERFACE_CLASSES = 0x00000004;
        public const int GWL_WNDPROC = -4;
        public const UInt32 PM_REMOVE = 0x0001;

        public delegate IntPtr WindowProc(IntPtr hWnd, UInt32 uMsg, IntPtr wParam, IntPtr lParam);

        [StructLayout(LayoutKind.Sequential)]
        public struct MSG
        {
            public IntPtr hwnd;
            public UInt32 message;
            public IntPtr wParam;
            public IntPtr lParam;
            public UInt32 time;
            public int ptX;
            public int ptY;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct DEV_BROADCAST_HDR
        {
            public UInt32 dbch_size;
            public UInt32 dbch_devicetype;
            public UInt32 dbch_reserved;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct DEV_BROADCAST_DEVICEINTERFACE
        {
            public UInt32 dbcc_size;
            public UInt32 dbcc_devicetype;
            public UInt32 dbcc_reserved;
            public Guid dbcc_classguid;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 255)]
            public string dbcc_name;
        }

        /// <summary>No windows here: returns IntPtr.Zero.</summary>
        public static IntPtr wclCreateWindow(string ClassName) { return IntPtr.Zero; }

        public static bool wclDestroyWindow(IntPtr Wnd) { return false; }

        public static IntPtr SetWindowLong(IntPtr Wnd, int Index, IntPtr NewLong) { return IntPtr.Zero; }

        public static IntPtr DefWindowProc(IntPtr Wnd, UInt32 Msg, IntPtr wParam, IntPtr lParam) { return IntPtr.Zero; }

        public static IntPtr SendMessage(IntPtr Wnd, UInt32 Msg, IntPtr wParam, IntPtr lParam) { return IntPtr.Zero; }

        public static bool PostMessage(IntPtr Wnd, UInt32 Msg, IntPtr wParam, IntPtr lParam) { return false; }

        public static void PostQuitMessage(int ExitCode) { }

        public static bool GetMessage(out MSG Msg, IntPtr Wnd, UInt32 MsgFilterMin, UInt32 MsgFilterMax)
        {
            Msg = new MSG();
            return false;
        }

        public static bool PeekMessage(out MSG Msg, IntPtr Wnd, UInt32 MsgFilterMin, UInt32 MsgFilterMax,
            UInt32 RemoveMsg)
        {
            Msg = new MSG();
            return false;
        }

        public static bool TranslateMessage(ref MSG Msg) { return false; }

        public static IntPtr DispatchMessage(ref MSG Msg) { return IntPtr.Zero; }

        public static IntPtr RegisterDeviceNotification(IntPtr Recipient, IntPtr NotificationFilter, UInt32 Flags)
        {
            return IntPtr.Zero;
        }

        public static bool UnregisterDeviceNotification(IntPtr Handle) { return false; }
    }

    public static class wclSetupApi
    {
        public const UInt32 DIGCF_ALLCLASSES = 0x00000004;
        public const UInt32 DIGCF_DEVICEINTERFACE = 0x00000010;

        [StructLayout(LayoutKind.Sequential)]
        public struct SP_DEVINFO_DATA
        {
            public UInt32 cbSize;
            public Guid ClassGuid;
            public UInt32 DevInst;
            public IntPtr Reserved;
        }

        public static IntPtr SetupDiGetClassDevs(Guid ClassGuid, string Enumerator, IntPtr Parent, UInt32 Flags)
        {
            return wclWinAPI.INVALID_HANDLE_VALUE;
        }

        public static bool SetupDiEnumDeviceInfo(IntPtr DeviceInfoSet, UInt32 MemberIndex, ref SP_DEVINFO_DATA DeviceInfoData)
        {
            return false;
        }

        public static bool SetupDiGetDeviceInstanceId(IntPtr DeviceInfoSet, ref SP_DEVINFO_DATA DeviceInfoData,
            StringBuilder DeviceInstanceId, UInt32 DeviceInstanceIdSize, ref UInt32 RequiredSize)
        {
            return false;
        }

        public static bool SetupDiDestroyDeviceInfoList(IntPtr DeviceInfoSet) { return false; }
    }

    public static class wclCfgMgr
    {
        private const UInt32 CR_FAILURE = 0x00000013;

        public const UInt32 CM_LOCATE_DEVNODE_PHANTOM = 0x00000001;
        public const UInt32 CM_NOTIFY_FILTER_FLAG_ALL_INTERFACE_CLASSES = 0x00000001;

        public enum CM_NOTIFY_ACTION
        {
            CM_NOTIFY_ACTION_DEVICEINTERFACEARRIVAL = 0,
            CM_NOTIFY_ACTION_DEVICEINTERFACEREMOVAL = 1
        }

        public delegate UInt32 PCM_NOTIFY_CALLBACK(IntPtr hNotify, IntPtr Context, CM_NOTIFY_ACTION Action,
            IntPtr EventData, UInt32 EventDataSize);

        [StructLayout(LayoutKind.Sequential)]
        public struct CM_NOTIFY_FILTER
        {
            public UInt32 cbSize;
            public UInt32 Flags;
        }

        public struct DEVPROPKEY
        {
            public Guid fmtid;
            public UInt32 pid;
        }

        /// <summary>Not filled: no configuration manager here, so the key is never looked up.</summary>
        public static DEVPROPKEY DEVPKEY_Device_ClassGuid;

        /// <summary>Event data of a notification; none arrives here, so it stays empty.</summary>
        public class CM_NOTIFY_EVENT_DATA
        {
            public CM_NOTIFY_EVENT_DATA(IntPtr Data, UInt32 Size)
            {
                ClassGuid = Guid.Empty;
                SymbolicLink = "";
            }

            public Guid ClassGuid { get; private set; }
            public string SymbolicLink { get; private set; }
        }

        public static bool Load() { return false; }

        public static void Unload() { }

        public static UInt32 CM_Register_Notification(ref CM_NOTIFY_FILTER Filter, IntPtr Context,
            PCM_NOTIFY_CALLBACK Callback, out IntPtr NotifyContext)
        {
            NotifyContext = IntPtr.Zero;
            return CR_FAILURE;
        }

        public static UInt32 CM_Unregister_Notification(IntPtr NotifyContext) { return CR_FAILURE; }

        public static UInt32 CM_Locate_DevNode(out UInt32 DevInst, string DeviceId, UInt32 Flags)
        {
            DevInst = 0;
            return CR_FAILURE;
        }

        public static UInt32 CM_Get_DevNode_Property(UInt32 DevInst, ref DEVPROPKEY PropertyKey, ref UInt32 PropertyType,
            IntPtr PropertyBuffer, ref UInt32 PropertyBufferSize, UInt32 Flags)
        {
            return CR_FAILURE;
        }
    }
}
