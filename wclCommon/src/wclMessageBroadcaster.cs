/*
 * Keeps one shared broadcaster that passes messages to registered receivers; the first successful
 * Subscribe creates it, and it is disposed when its reference count drops to zero. Its constructor
 * starts a worker thread that creates a hidden window, registers it for device interface
 * notifications (CfgMgr32 on Windows IoT, user32 otherwise), signals an event and then runs a
 * message loop. After that the constructor registers Powrprof suspend/resume callbacks. Device
 * arrivals and removals become hardware change messages once the device class is resolved, and
 * power events become power state messages, both sent through the static Broadcast. Each static
 * entry point works under a named mutex and holds a reference while it runs outside that mutex,
 * and the caller that drops the last reference disposes the instance.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using System.Threading;

using wclCommon;

namespace wclCommon
{
  using HWND = IntPtr;

  // wclMessageBroadcaster class
  public class wclMessageBroadcaster : IDisposable
  {
    // DEVICE_NOTIFY_CALLBACK
    private const UInt32 DEVICE_NOTIFY_CALLBACK = 2;

    // global broadcaster instance and its references count
    private static wclMessageBroadcaster Broadcaster;
    /// <summary>
    /// Counts successful subscriptions plus the Broadcast, ProcessMessages and Wait calls in
    /// progress; it is changed only while the named mutex is held.
    /// </summary>
    private static int RefCnt;

    private bool FDisposed;
    /// <summary>
    /// Guarded by FReceiversCS; items are kept in subscription order, which is also the order
    /// Broadcast posts to them.
    /// </summary>
    private List<wclMessageReceiver> FReceivers;
    private Object FReceiversCS;

    private IntPtr FPowerDll;
    private IntPtr FPowerReg;
    /// <summary>
    /// Kept in a field so the delegate handed to native code stays reachable while FPowerReg is
    /// registered; a collected delegate would leave native code calling a dead thunk.
    /// </summary>
    private PDEVICE_NOTIFY_CALLBACK_ROUTINE FPowerCallback;

    private bool FCfgMgrLoaded;
    /// <summary>
    /// Held for the same reason as FPowerCallback, for as long as FDevNotify is registered through
    /// CfgMgr32.
    /// </summary>
    private wclCfgMgr.PCM_NOTIFY_CALLBACK FCb;
    private IntPtr FDevNotify;

    private Thread FThread;
    /// <summary>
    /// Handshake event: ThreadProc sets it once FError holds its final startup result, and the
    /// constructor waits on it before reading FError.
    /// </summary>
    private IntPtr FThreadEvent;
    private IntPtr FWnd;
    private IntPtr FOldWndProc;
    /// <summary>
    /// Keeps the delegate alive while its function pointer is installed as the window procedure;
    /// WM_DESTROY restores FOldWndProc before clearing it.
    /// </summary>
    private wclUser32.WindowProc FWndProc;
    private int FError;

    /// <summary>
    /// Read by every wait and pump path; SetSyncMethod changes it only while no broadcaster exists,
    /// so a running instance sees one value.
    /// </summary>
    internal static wclMessageSynchronizationKind SyncMethod;

    #region Code for device change notification monitoring

    // DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS
    private struct DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS
    {
      /// <summary>
      /// The native subscribe structure holds a callback pointer and a pointer-sized context; these
      /// attributes marshal the delegate and IntPtr to that layout.
      /// </summary>
      [MarshalAs(UnmanagedType.FunctionPtr)]
      public PDEVICE_NOTIFY_CALLBACK_ROUTINE Callback;
      [MarshalAs(UnmanagedType.SysInt)]
      public IntPtr Context;
    }

    #endregion

    #region Code for power change notification monitoring

    // _PDEVICE_NOTIFY_CALLBACK_ROUTINE
    [UnmanagedFunctionPointer(CallingConvention.StdCall)]
    [return: MarshalAs(UnmanagedType.U4)]
    private delegate UInt32 PDEVICE_NOTIFY_CALLBACK_ROUTINE(
      [In][MarshalAs(UnmanagedType.SysInt)] IntPtr Context,
      [In][MarshalAs(UnmanagedType.U4)] UInt32 Type,
      [In][MarshalAs(UnmanagedType.SysInt)] IntPtr Setting);

    // PowerRegisterSuspendResumeNotification
    [UnmanagedFunctionPointer(CallingConvention.StdCall)]
    [return: MarshalAs(UnmanagedType.U4)]
    private delegate UInt32 PPowerRegisterSuspendResumeNotification(
      [In][MarshalAs(UnmanagedType.U4)] UInt32 Flags,
      [In] ref DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS Recipient,
      [In][Out][MarshalAs(UnmanagedType.SysInt)] ref IntPtr RegistrationHandle);

    // PowerUnregisterSuspendResumeNotification
    [UnmanagedFunctionPointer(CallingConvention.StdCall)]
    [return: MarshalAs(UnmanagedType.U4)]
    private delegate UInt32 PPowerUnregisterSuspendResumeNotification(
      [In][MarshalAs(UnmanagedType.SysInt)] IntPtr RegistrationHandle);

    // stored PowerRegisterSuspendResumeNotification
    private PPowerRegisterSuspendResumeNotification _PowerRegisterSuspendResumeNotification = null;
    // stored PowerUnregisterSuspendResumeNotification
    private PPowerUnregisterSuspendResumeNotification _PowerUnregisterSuspendResumeNotification = null;

    /// <summary>
    /// Lets callers skip checking whether the export was resolved; RegisterPowerChanges treats any
    /// non-zero result as failure.
    /// </summary>
    private UInt32 PowerRegisterSuspendResumeNotification(UInt32 Flags,
      ref DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS Recipient, ref IntPtr RegistrationHandle)
    {
      if (_PowerRegisterSuspendResumeNotification != null)
        return _PowerRegisterSuspendResumeNotification(Flags, ref Recipient, ref RegistrationHandle);
      
      return 50; // ERROR_NOT_SUPPORTED
    }

    private UInt32 PowerUnregisterSuspendResumeNotification(IntPtr RegistrationHandle)
    {
      if (_PowerUnregisterSuspendResumeNotification != null)
        return _PowerUnregisterSuspendResumeNotification(RegistrationHandle);

      return 50; // ERROR_NOT_SUPPORTED
    }

    /// <summary>
    /// Called by power management with the power event code in Type; Context is unused because it
    /// was registered as zero. It goes through the static Broadcast, so it does nothing unless the
    /// shared instance is still registered. It returns 0 to the caller.
    /// </summary>
    private UInt32 wclPowerStateChangedCallback(IntPtr Context, UInt32 Type, IntPtr Setting)
    {
      wclPowerStateChangeMessage msg = new wclPowerStateChangeMessage(Type);

      Broadcast(msg);
      msg.Release();

      return 0;
    }

    #endregion

    #region Code for broadcast message monitoring (now for device changes only)

    /// <summary>
    /// Runs on Windows IoT. It turns interface arrival or removal into a WM_DEVICECHANGE with a
    /// DEV_BROADCAST_DEVICEINTERFACE and sends it to the window passed as Context, which is FWnd.
    /// Both registration paths therefore end up in the same WndProc branch. Other actions are
    /// ignored.
    /// </summary>
    private UInt32 DeviceChangeNotification(IntPtr hNotify, IntPtr Context,
      wclCfgMgr.CM_NOTIFY_ACTION Action, IntPtr pEventData, UInt32 EventDataSize)
    {
      if ((Action == wclCfgMgr.CM_NOTIFY_ACTION.CM_NOTIFY_ACTION_DEVICEINTERFACEARRIVAL) ||
        (Action == wclCfgMgr.CM_NOTIFY_ACTION.CM_NOTIFY_ACTION_DEVICEINTERFACEREMOVAL))
      {
        IntPtr WParam;
        IntPtr LParam;
        if (Action == wclCfgMgr.CM_NOTIFY_ACTION.CM_NOTIFY_ACTION_DEVICEINTERFACEARRIVAL)
          WParam = (IntPtr)wclUser32.DBT_DEVICEARRIVAL;
        else
          WParam = (IntPtr)wclUser32.DBT_DEVICEREMOVECOMPLETE;

        // prepare event data
        wclCfgMgr.CM_NOTIFY_EVENT_DATA EventData = new wclCfgMgr.CM_NOTIFY_EVENT_DATA(pEventData, EventDataSize);

        // The managed structure size is used both for the allocation and for dbcc_size, so WndProc
        // reads back a consistent header. If allocation fails, the event is dropped.
        UInt32 Size = (UInt32)Marshal.SizeOf(typeof(wclUser32.DEV_BROADCAST_DEVICEINTERFACE));
        LParam = wclHelpers.AllocHGlobal((int)Size);
        if (LParam != IntPtr.Zero)
        {
          wclUser32.DEV_BROADCAST_DEVICEINTERFACE devBroadcastInterface = new wclUser32.DEV_BROADCAST_DEVICEINTERFACE();
          devBroadcastInterface.dbcc_size = Size;
          devBroadcastInterface.dbcc_devicetype = wclUser32.DBT_DEVTYP_DEVICEINTERFACE;
          devBroadcastInterface.dbcc_classguid = EventData.ClassGuid;
          devBroadcastInterface.dbcc_name = EventData.SymbolicLink;

          Marshal.StructureToPtr(devBroadcastInterface, LParam, false);

          // SendMessage returns only after the window procedure has handled the message, so the
          // buffer can be freed right after it.
          wclUser32.SendMessage(Context, wclUser32.WM_DEVICECHANGE, WParam, LParam);

          Marshal.FreeHGlobal(LParam);
        }
      }

      return 0;
    }

    /// <summary>
    /// Loads Powrprof.dll at runtime and subscribes wclPowerStateChangedCallback. If either export
    /// is missing or registration fails, UnregisterPowerChanges unloads the library and the
    /// broadcaster keeps working without power events. A second call while the library is loaded
    /// does nothing.
    /// </summary>
    private void RegisterPowerChanges()
    {
      if (FPowerDll == IntPtr.Zero)
      {
        FPowerDll = wclWinAPI.LoadLibrary("Powrprof.dll");
        if (FPowerDll != IntPtr.Zero)
        {
          _PowerRegisterSuspendResumeNotification =
            (PPowerRegisterSuspendResumeNotification)wclWinAPI.GetProcAddress(FPowerDll,
              "PowerRegisterSuspendResumeNotification",
              typeof(PPowerRegisterSuspendResumeNotification));
          _PowerUnregisterSuspendResumeNotification =
            (PPowerUnregisterSuspendResumeNotification)wclWinAPI.GetProcAddress(FPowerDll,
              "PowerUnregisterSuspendResumeNotification",
              typeof(PPowerUnregisterSuspendResumeNotification));

          if ((_PowerUnregisterSuspendResumeNotification == null) ||
            (_PowerRegisterSuspendResumeNotification == null))
          {
            // FPowerReg is still zero here, so this only clears the pointers and frees the
            // library.
            UnregisterPowerChanges();
            return;
          }

          FPowerCallback = new PDEVICE_NOTIFY_CALLBACK_ROUTINE(wclPowerStateChangedCallback);

          /* prepare parameters */
          DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS Recipient;
          Recipient = new DEVICE_NOTIFY_SUBSCRIBE_PARAMETERS();
          Recipient.Callback = FPowerCallback;
          Recipient.Context = IntPtr.Zero;

          // DEVICE_NOTIFY_CALLBACK tells the API that Recipient holds a callback and context
          // rather than a window handle.
          if (PowerRegisterSuspendResumeNotification(DEVICE_NOTIFY_CALLBACK, ref Recipient,
            ref FPowerReg) != 0)
            UnregisterPowerChanges();
        }
      }
    } // RegisterPowerChanges

    /// <summary>
    /// Called from Dispose and on registration failure. It unsubscribes first, then drops the
    /// callback, then unloads the library; once FPowerDll is zero, later calls return at once.
    /// </summary>
    private void UnregisterPowerChanges()
    {
      if (FPowerDll != IntPtr.Zero)
      {
        if (FPowerReg != IntPtr.Zero)
        {
          PowerUnregisterSuspendResumeNotification(FPowerReg);

          FPowerReg = IntPtr.Zero;
          // The delegate is released only after unregistration, so native code can no longer reach
          // it.
          FPowerCallback = null;
        }

        _PowerRegisterSuspendResumeNotification = null;
        _PowerUnregisterSuspendResumeNotification = null;

        wclWinAPI.FreeLibrary(FPowerDll);
        FPowerDll = IntPtr.Zero;
      }
    } // UnregisterPowerChanges

    // Win 8+
    private bool GetDevClassSetupApi(Guid IntfClass, string DevName, out Guid DevClass)
    {
      DevClass = Guid.Empty;
      IntPtr hInfo = wclSetupApi.SetupDiGetClassDevs(IntfClass, DevName, IntPtr.Zero, wclSetupApi.DIGCF_DEVICEINTERFACE | wclSetupApi.DIGCF_ALLCLASSES);
      if (hInfo == wclWinAPI.INVALID_HANDLE_VALUE)
        return false;

      bool Found = false;
      wclSetupApi.SP_DEVINFO_DATA DevInfo = new wclSetupApi.SP_DEVINFO_DATA();
      DevInfo.cbSize = (UInt32)Marshal.SizeOf(typeof(wclSetupApi.SP_DEVINFO_DATA));
      for (UInt32 i = 0; wclSetupApi.SetupDiEnumDeviceInfo(hInfo, i, ref DevInfo); i++)
      {
        UInt32 Reqd = 0;
        StringBuilder Buffer = new StringBuilder(256 - 1);

        // The match needs exact equality with the upper-cased instance ID. WndProc upper-cases
        // Name only when the symbolic link contained a '#'.
        if (wclSetupApi.SetupDiGetDeviceInstanceId(hInfo, ref DevInfo, Buffer, (UInt32)(Buffer.Capacity * 2), ref Reqd) &&
            (Buffer.ToString().ToUpper() == DevName))
        {
          DevClass = DevInfo.ClassGuid;
          Found = true;
          break;
        }
      }

      wclSetupApi.SetupDiDestroyDeviceInfoList(hInfo);

      return Found;
    }

    // Win 10 or Win IoT
    private bool GetDevClassCfgMgrApi(string DevName, out Guid DevClass)
    {
      DevClass = Guid.Empty;

      UInt32 BufSize = (UInt32)Marshal.SizeOf(typeof(Guid));
      IntPtr Buffer = wclHelpers.AllocHGlobal((int)BufSize);

      if (Buffer == IntPtr.Zero)
        return false;

      UInt32 Result;
      UInt32 DevInst;
      Result = wclCfgMgr.CM_Locate_DevNode(out DevInst, DevName, wclCfgMgr.CM_LOCATE_DEVNODE_PHANTOM);

      UInt32 Query;
      if (Result == 0)
      {
        Query = 0;
        Result = wclCfgMgr.CM_Get_DevNode_Property(DevInst, ref wclCfgMgr.DEVPKEY_Device_ClassGuid, ref Query, Buffer,
          ref BufSize, 0);
      }

      if (Result == 0)
        DevClass = (Guid)Marshal.PtrToStructure(Buffer, typeof(Guid));

      Marshal.FreeHGlobal(Buffer);
      return Result == 0;
    }

    /// <summary>
    /// Installed by subclassing the hidden window in ThreadProc, so it runs on the worker thread.
    /// It handles the WM_CLOSE posted by Dispose, teardown on WM_DESTROY, and device notifications.
    /// </summary>
    private IntPtr WndProc(IntPtr hwnd, UInt32 uMsg, IntPtr wParam, IntPtr lParam)
    {
      switch (uMsg)
      {
        case wclUser32.WM_CLOSE:
          // Destroying the window sends WM_DESTROY back into this procedure, which does the
          // cleanup.
          wclUser32.wclDestroyWindow(FWnd);
          break;
        // Unregisters with the same API used to register, restores the original window procedure
        // before dropping FWndProc, and posts WM_QUIT. That ends the GetMessage loop, so the
        // thread that Dispose is joining can exit.
        case wclUser32.WM_DESTROY:
          // notification
          if (FDevNotify != IntPtr.Zero)
          {
            if (FCfgMgrLoaded)
            {
              // Unregistering comes before unloading CfgMgr32 and releasing FCb, so no callback
              // can arrive into unloaded code.
              wclCfgMgr.CM_Unregister_Notification(FDevNotify);

              wclCfgMgr.Unload();
              FCfgMgrLoaded = false;
              FCb = null;
            }
            else
              wclUser32.UnregisterDeviceNotification(FDevNotify);

            FDevNotify = IntPtr.Zero;
          }

          // window procedure
          wclUser32.SetWindowLong(FWnd, wclUser32.GWL_WNDPROC, FOldWndProc);

          FOldWndProc = IntPtr.Zero;
          FWndProc = null;

          FWnd = IntPtr.Zero;

          wclUser32.PostQuitMessage(0);
          break;
        case wclUser32.WM_DEVICECHANGE:
          if ((wParam.ToInt32() == wclUser32.DBT_DEVICEARRIVAL) ||
            (wParam.ToInt32() == wclUser32.DBT_DEVICEREMOVECOMPLETE))
          {
            // Only the common header is read first, because other broadcast types have different
            // layouts. The full interface structure is read only after the type check.
            wclUser32.DEV_BROADCAST_HDR HDR =
              (wclUser32.DEV_BROADCAST_HDR)Marshal.PtrToStructure(lParam, typeof(wclUser32.DEV_BROADCAST_HDR));
            if (HDR.dbch_devicetype == wclUser32.DBT_DEVTYP_DEVICEINTERFACE)
            {
              wclUser32.DEV_BROADCAST_DEVICEINTERFACE DevInterface =
                (wclUser32.DEV_BROADCAST_DEVICEINTERFACE)Marshal.PtrToStructure(lParam, typeof(wclUser32.DEV_BROADCAST_DEVICEINTERFACE));

              bool Arrived = (wParam.ToInt32() == wclUser32.DBT_DEVICEARRIVAL);

              Guid InterfaceClass = DevInterface.dbcc_classguid;
              string Name = DevInterface.dbcc_name;
              // Turns the symbolic link into an instance ID. Example:
              // \\?\USB#VID_1234&PID_5678#6&ab&0&1#{guid} loses its four-character prefix, is cut
              // at the last '#', has '#' replaced with '\' and is upper-cased, giving
              // USB\VID_1234&PID_5678\6&AB&0&1.
              if (Name.Length > 4)
              {
                Name = Name.Substring(4, Name.Length - 4);
                if (Name.Length > 1)
                {
                  int LastSep = Name.LastIndexOf('#');
                  if (LastSep > -1)
                  {
                    Name = Name.Substring(0, LastSep);
                    Name = Name.Replace('#', '\\');
                    Name = Name.ToUpper();
                  }
                }
              }

              Guid DevClass;
              bool Ret = false;
              // The lookup follows the same OS test that ThreadProc used to choose the
              // registration API.
              if (wclOsVersion.IsWinIot)
                Ret = GetDevClassCfgMgrApi(Name, out DevClass);
              else
                Ret = GetDevClassSetupApi(InterfaceClass, Name, out DevClass);

              // If the device class cannot be resolved, no message is broadcast for this event.
              if (Ret)
              {
                wclHardwareChangeMessage msg = new wclHardwareChangeMessage(InterfaceClass, DevClass, Name, Arrived);

                Broadcast(msg);
                msg.Release();
              }
            }
          }
          break;
        default:
          return wclUser32.DefWindowProc(hwnd, uMsg, wParam, lParam);
      }

      return IntPtr.Zero;
    }

    /// <summary>
    /// Body of the worker thread. Every outcome sets FError before the handshake event, so the
    /// waiting constructor never reads a stale value. The message loop runs only after a successful
    /// setup and ends when WndProc posts WM_QUIT.
    /// </summary>
    private void ThreadProc()
    {
      FWnd = wclUser32.wclCreateWindow("WindowForMessage");
      if (FWnd == IntPtr.Zero)
      {
        FError = wclErrors.WCL_E_BROADCASTER_WINDOW_CREATE_FAILED;
      }
      else
      {
        if (wclOsVersion.IsWinIot)
        {
          // CfgMgr32 registration
          FCfgMgrLoaded = wclCfgMgr.Load();
          if (FCfgMgrLoaded)
          {
            /* prepare parameters */
            wclCfgMgr.CM_NOTIFY_FILTER NotifyFilter = new wclCfgMgr.CM_NOTIFY_FILTER();
            NotifyFilter.cbSize = (UInt32)Marshal.SizeOf(typeof(wclCfgMgr.CM_NOTIFY_FILTER));
            NotifyFilter.Flags = wclCfgMgr.CM_NOTIFY_FILTER_FLAG_ALL_INTERFACE_CLASSES;
            FCb = new wclCfgMgr.PCM_NOTIFY_CALLBACK(DeviceChangeNotification);

            // FWnd is passed as the context, and DeviceChangeNotification sends its synthesized
            // messages to it.
            if (wclCfgMgr.CM_Register_Notification(ref NotifyFilter, FWnd, FCb, out FDevNotify) != 0)
              FDevNotify = IntPtr.Zero;

            if (FDevNotify == IntPtr.Zero)
            {
              wclCfgMgr.Unload();
              FCfgMgrLoaded = false;
              FCb = null;
            }
          }
        }
        else
        {
          // user32 registration
          wclUser32.DEV_BROADCAST_DEVICEINTERFACE Params = new wclUser32.DEV_BROADCAST_DEVICEINTERFACE();
          Params.dbcc_size = (UInt32)Marshal.SizeOf(Params);
          Params.dbcc_devicetype = wclUser32.DBT_DEVTYP_DEVICEINTERFACE;

          // RegisterDeviceNotification takes a pointer to the filter, so the structure is copied
          // into unmanaged memory for the call. With the all-interface-classes flag the class GUID
          // field is not used as a filter.
          IntPtr Dummy = wclHelpers.AllocHGlobal(Marshal.SizeOf(Params));
          // On allocation failure FDevNotify stays zero, so the branch below replaces this code
          // with WCL_E_BROADCASTER_DEVNOTIFY_FAILED.
          if (Dummy == IntPtr.Zero)
            FError = wclErrors.WCL_E_OPERATION_FAILED;
          else
          {
            Marshal.StructureToPtr(Params, Dummy, false);
            FDevNotify =
              wclUser32.RegisterDeviceNotification(FWnd, Dummy, wclUser32.DEVICE_NOTIFY_ALL_INTERFACE_CLASSES);
            Marshal.FreeHGlobal(Dummy);
          }
        }

        // both registrations
        if (FDevNotify == IntPtr.Zero)
        {
          wclUser32.wclDestroyWindow(FWnd);
          FWnd = IntPtr.Zero;
          FError = wclErrors.WCL_E_BROADCASTER_DEVNOTIFY_FAILED;
        }
        else
        {
          // The window is subclassed only after registration succeeds. SetWindowLong returns the
          // previous procedure, and WM_DESTROY puts it back.
          FWndProc = new wclUser32.WindowProc(WndProc);
          FOldWndProc = wclUser32.SetWindowLong(FWnd, wclUser32.GWL_WNDPROC,
            Marshal.GetFunctionPointerForDelegate(FWndProc));

          FError = 0;
        }
      }

      // Releases the constructor. The FError test below decides whether this thread pumps messages
      // or just returns.
      wclWinAPI.SetEvent(FThreadEvent);

      if (FError == 0)
      {
        /* message loop */
        wclUser32.MSG Msg;
        while (wclUser32.GetMessage(out Msg, IntPtr.Zero, 0, 0))
        {
          wclUser32.TranslateMessage(ref Msg);
          wclUser32.DispatchMessage(ref Msg);
        }
      }
    } // ThreadProc

    #endregion

    /// <summary>
    /// Runs once, guarded by FDisposed. Power callbacks are removed first so none arrive while the
    /// thread stops. WM_CLOSE is then handled on the worker thread, whose teardown ends its loop,
    /// and Join waits for that. The receiver list is released only on the Dispose path, not from
    /// the finalizer.
    /// </summary>
    private void Dispose(bool Disposing)
    {
      if (FDisposed)
        return;

      if (FThread != null)
      {
        UnregisterPowerChanges();
        wclUser32.PostMessage(FWnd, wclUser32.WM_CLOSE, IntPtr.Zero, IntPtr.Zero);

        FThread.Join();

        FThread = null;
      }

      if (Disposing)
      {
        FReceiversCS = null;
        FReceivers.Clear();
        FReceivers = null;
      }

      FDisposed = true;
    } // Dispose

    /// <summary>
    /// Called under the named mutex from Subscribe. The lock also serializes against broadcasting
    /// and pumping. Adding the same receiver twice returns WCL_E_ITEM_ALREADY_REGISTERED and leaves
    /// the list unchanged.
    /// </summary>
    private int InternalSubscribe(wclMessageReceiver Receiver)
    {
      lock(FReceiversCS)
      {
        if (FReceivers.IndexOf(Receiver) > -1)
          return wclErrors.WCL_E_ITEM_ALREADY_REGISTERED;

        FReceivers.Add(Receiver);

        return 0;
      }
    } // InternalSubscribe

    /// <summary>
    /// Returns WCL_E_ITEM_NOT_FOUND when the receiver was never added, and Unsubscribe then leaves
    /// RefCnt unchanged.
    /// </summary>
    private int InternalUnsubscribe(wclMessageReceiver Receiver)
    {
      lock (FReceiversCS)
      {
        int Index = FReceivers.IndexOf(Receiver);
        if (Index == -1)
          return wclErrors.WCL_E_ITEM_NOT_FOUND;

        FReceivers.RemoveAt(Index);

        return 0;
      }
    } // InternalUnsubscribe

    // wclMessageBroadcaster constructor
    public wclMessageBroadcaster()
    {
      // Setup failures are reported through FError instead of exceptions, and CreateBroadcaster
      // returns that code.
      FDisposed = false;
      FReceivers = new List<wclMessageReceiver>();
      FReceiversCS = new Object();

      FCfgMgrLoaded = false;
      FCb = null;
      FDevNotify = IntPtr.Zero;

      FPowerDll = IntPtr.Zero;
      FPowerReg = IntPtr.Zero;
      FPowerCallback = null;

      FWndProc = null;
      FOldWndProc = IntPtr.Zero;

      // Manual-reset and initially unsignaled; it is used once for the startup handshake with
      // ThreadProc.
      FThreadEvent = wclWinAPI.CreateEvent(IntPtr.Zero, true, false, null);
      if (FThreadEvent == IntPtr.Zero)
      {
        FError = wclErrors.WCL_E_CREATE_EVENT_FAILED;
        return;
      }

      FError = 0;

      try
      {
        // Exceptions from thread creation are caught and reported as
        // WCL_E_BROADCASTER_THREAD_CREATE_FAILED.
        FThread = new Thread(ThreadProc);
      }
      catch
      {
        FThread = null;
      }

      if (FThread == null)
        FError = wclErrors.WCL_E_BROADCASTER_THREAD_CREATE_FAILED;
      else
      {
        FThread.Start();

        // Blocks until ThreadProc has created the window and registered for notifications, or has
        // failed.
        wclWinAPI.WaitForSingleObject(FThreadEvent, wclWinAPI.INFINITE);

        if (FError != 0)
        {
          // On failure ThreadProc skips its message loop and returns, so this Join finishes
          // without posting anything.
          FThread.Join();
          FThread = null;
        }
        else
          RegisterPowerChanges();
      }

      // The event is only needed for the handshake, so it is closed once startup has finished,
      // whatever the result.
      wclWinAPI.CloseHandle(FThreadEvent);
      FThreadEvent = IntPtr.Zero;
    } // wclMessageBroadcaster

    // wclMessageBroadcaster destructor
    ~wclMessageBroadcaster()
    {
      // The finalizer path still stops the worker thread but leaves the receiver list alone.
      Dispose(false);
    } // ~wclMessageBroadcaster

    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    } // Dispose

    public static wclMessageSynchronizationKind GetSyncMethod()
    {
      return SyncMethod;
    }

    #region Global routines

    // global mutex name, because application can include multiple instance
    private const string WCL_MESSAGE_BROADCASTER_MUTEX = "WCL_MESSAGE_BROADCASTER_MUTEX";

    // create global message broadcaster
    static int CreateBroadcaster()
    {
      // Called only while the named mutex is held; the instance is stored even on failure so that
      // DeleteBroadcaster can dispose it.
      Broadcaster = new wclMessageBroadcaster();
      return Broadcaster.FError;
    }

    // destroy global message broadcaster
    static void DeleteBroadcaster()
    {
      // With FThread null after a failed start, Dispose only clears the receiver list.
      Broadcaster.Dispose();
      Broadcaster = null;
    }

    // subscribe routine
    internal static int Subscribe(wclMessageReceiver Receiver)
    {
      // check parameters
      if (Receiver == null)
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      // getting mutex to avoid multiple instances of message broadcaster
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      int ResCode = 0;

      // waiting for a free loader
      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      // The first caller creates the instance; if creation fails it is disposed again and
      // Broadcaster goes back to null.
      if (Broadcaster == null)
      {
        ResCode = CreateBroadcaster();
        if (ResCode != 0)
          DeleteBroadcaster();
      }

      if (ResCode == 0)
      {
        // Example: the first Subscribe creates the instance and RefCnt goes from 0 to 1. If adding
        // the receiver fails while RefCnt is still 0, the new instance is torn down so no empty
        // broadcaster remains.
        ResCode = Broadcaster.InternalSubscribe(Receiver);

        if (ResCode == 0)
          RefCnt++;
        else
          if (RefCnt == 0)
            DeleteBroadcaster();
      }

      // unlock mutex
      wclWinAPI.ReleaseMutex(Mutex);

      wclWinAPI.CloseHandle(Mutex);

      return ResCode;
    } // Subscribe

    // unsubscribe routine
    internal static int Unsubscribe(wclMessageReceiver Receiver)
    {
      // check parameters
      if (Receiver == null)
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      // getting mutex to avoid multiple instances of broadcaster
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      // waiting for a free loader
      int ResCode = 0;
      // Holds the instance to dispose once the mutex is released. Dispose joins the worker thread,
      // and that thread's WndProc calls Broadcast, which waits on this mutex.
      wclMessageBroadcaster Broadcast = null;

      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      if (Broadcaster == null)
        ResCode = wclErrors.WCL_E_NOT_INITIALIZED;
      else
        if (RefCnt <= 0)
        {
          RefCnt = 1;
          ResCode = wclErrors.WCL_E_INCORRECT_USE;
        }
        else
        {
          ResCode = Broadcaster.InternalUnsubscribe(Receiver);
          if (ResCode == 0)
          {
            // Example: with two receivers RefCnt is 2; the first Unsubscribe leaves 1, and the
            // second reaches 0, detaches the instance and disposes it after the mutex is released.
            RefCnt--;
            if (RefCnt == 0)
            {
              Broadcast = Broadcaster;
              Broadcaster = null;
            }
          }
        }

      // unlock mutex
      wclWinAPI.ReleaseMutex(Mutex);

      wclWinAPI.CloseHandle(Mutex);

      if (Broadcast != null)
        Broadcast.Dispose();

      return ResCode;
    } // Unsubscribe

    /// <summary>
    /// Holds the lock while iterating, so a concurrent subscribe or unsubscribe cannot change the
    /// list during the loop.
    /// </summary>
    private void InternalBroadcast(wclMessage Message)
    {
      lock (FReceiversCS)
      {
        // Post message to all subscribed receivers
        foreach (wclMessageReceiver Receiver in FReceivers)
          Receiver.Post(Message, false);
      }
    } // InternalBroadcast

    // send message to all receivers
    public static int Broadcast(wclMessage Message)
    {
      // check parameters
      if (Message == null)
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      // getting mutex to avoid multiple instances
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      int ResCode = 0;

      // waiting to get free instance
      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      // The reference taken here keeps a concurrent Unsubscribe from disposing the instance while
      // InternalBroadcast runs outside the mutex. With no instance the message is not delivered
      // and WCL_E_NOT_INITIALIZED is returned.
      if (Broadcaster == null)
        ResCode = wclErrors.WCL_E_NOT_INITIALIZED;
      else
        RefCnt++;

      // unlock mutex
      wclWinAPI.ReleaseMutex(Mutex);

      if (ResCode == 0)
      {
        // Send message
        Broadcaster.InternalBroadcast(Message);

        // Remove reference
        wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

        wclMessageBroadcaster Broadcast = null;

        RefCnt--;
        // If the last subscriber left during the broadcast, this call is the one that detaches and
        // disposes the instance.
        if (RefCnt == 0)
        {
          Broadcast = Broadcaster;
          Broadcaster = null;
        }

        wclWinAPI.ReleaseMutex(Mutex);

        if (Broadcast != null)
          Broadcast.Dispose();
      }

      // close mutex handle
      wclWinAPI.CloseHandle(Mutex);

      return ResCode;
    } // Broadcast

    /// <summary>
    /// An alertable zero-length SleepEx runs queued APCs and returns WAIT_IO_COMPLETION when any
    /// ran. Looping until it returns something else drains the APC queue.
    /// </summary>
    private void InternalProcessApcMessages()
    {
      /* process messages asynchronously through APC */
      UInt32 Ret;
      do
      {
        Ret = wclWinAPI.SleepEx(0, true);
      }
      while (Ret == wclWinAPI.WAIT_IO_COMPLETION);
    }

    private void InternalProcessThreadMessages()
    {
      return;
    }

    /// <summary>
    /// Picks the receivers whose FThreadId is the calling thread and pumps each one's window. The
    /// snapshot lets dispatched handlers change FReceivers without breaking an enumeration in
    /// progress.
    /// </summary>
    private void InternalProcessWindowsMessages()
    {
      List<wclMessageReceiver> Receivers = new List<wclMessageReceiver>();

      // Collect objects from same thread
      lock (FReceiversCS)
      {
        foreach (wclMessageReceiver R in FReceivers)
        {
          if (R.FThreadId == Thread.CurrentThread.ManagedThreadId)
            Receivers.Add(R);
        }
      }

      // process messages for collected receivers w/o lock
      if (Receivers.Count > 0)
      {
        foreach (wclMessageReceiver R in Receivers)
        {
          IntPtr WinHandle = R.FWnd;

          wclUser32.MSG MessageEx;
          // PeekMessage with PM_REMOVE takes messages for this window only and returns false once
          // none are left, so the pump never blocks.
          while (wclUser32.PeekMessage(out MessageEx, WinHandle, 0, 0, wclUser32.PM_REMOVE))
          {
            wclUser32.TranslateMessage(ref MessageEx);
            wclUser32.DispatchMessage(ref MessageEx);
          }
        }
      }

      Receivers.Clear();
      Receivers = null;
    }

    // process messages for current synchronization method
    private void InternalProcessMessages()
    {
      // Values not listed in this switch leave the call doing nothing.
      switch (GetSyncMethod())
      {
        case wclMessageSynchronizationKind.skMessages:
          InternalProcessWindowsMessages();
          break;
        case wclMessageSynchronizationKind.skThread:
          InternalProcessThreadMessages();
          break;
        case wclMessageSynchronizationKind.skApc:
          InternalProcessApcMessages();
          break;
      }
    } // InternalProcessMessages

    // process messages routine
    public static int ProcessMessages()
    {
      // getting mutex to avoid multiplr instances
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      // Stays WCL_E_NOT_INITIALIZED unless an instance exists to take a reference on.
      int ResCode = wclErrors.WCL_E_NOT_INITIALIZED;

      // wait for some time to get first avail instance
      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      if (Broadcaster != null)
      {
        RefCnt++;
        ResCode = 0;
      }

      // unlock mutex
      wclWinAPI.ReleaseMutex(Mutex);

      // Same pattern as Broadcast: the work runs outside the mutex under a reference, and the last
      // reference disposes.
      if (ResCode == 0)
      {
        // Process messages
        Broadcaster.InternalProcessMessages();

        // delete reference
        wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

        wclMessageBroadcaster Broadcast = null;

        RefCnt--;
        if (RefCnt == 0)
        {
          Broadcast = Broadcaster;
          Broadcaster = null;
        }

        wclWinAPI.ReleaseMutex(Mutex);

        if (Broadcast != null)
          Broadcast.Dispose();
      }

      wclWinAPI.CloseHandle(Mutex);

      return ResCode;
    }

    /// <summary>
    /// Polls the handles with a zero, alertable wait and pumps this thread's receiver windows
    /// between polls until one is signaled or Timeout ms have passed. The unsigned tick subtraction
    /// survives GetTickCount wraparound: start 4294967000 and now 200 give 496. Any other status
    /// leaves the loop and returns the fixed code below.
    /// </summary>
    private int InternalWaitWindowsMessages(IntPtr[] Events, uint Timeout, out uint Index)
    {
      Index = 0;
      uint StartTime = wclWinAPI.GetTickCount();

      while (true)
      {
        uint Status = wclWinAPI.WaitForMultipleObjectsEx(
          (uint)Events.Length, Events, false, 0, true);
        if (Status < Events.Length)
        {
          Index = Status;
          return 0;
        }

        if ((Status == wclWinAPI.WAIT_TIMEOUT) || (Status == wclWinAPI.WAIT_IO_COMPLETION))
        {
          // calculate time on every loop
          uint CurTime = wclWinAPI.GetTickCount();
          if (CurTime - StartTime >= Timeout)
            return wclErrors.WCL_E_TIMEOUT;

          InternalProcessWindowsMessages();
        }
        else
          break;
      }

      return 73740;
    }

    /// <summary>
    /// A plain blocking wait that neither pumps windows nor runs APCs.
    /// </summary>
    private int InternalWaitThread(IntPtr[] Events, uint Timeout, out uint Index)
    {
      uint Status = wclWinAPI.WaitForMultipleObjects(
        (uint)Events.Length, Events, false, Timeout);
      if (Status < Events.Length)
      {
        Index = Status;
        return 0;
      }

      Index = 0;

      if (Status == wclWinAPI.WAIT_TIMEOUT)
        return wclErrors.WCL_E_TIMEOUT;

      return 73740;
    }

    /// <summary>
    /// Waits in an alertable state so queued APCs can run. When one runs, the wait returns
    /// WAIT_IO_COMPLETION and starts again with the full Timeout.
    /// </summary>
    private int InternalWaitApcMessages(IntPtr[] Events, uint Timeout, out uint Index)
    {
      /* wait for event in alertable state */
      Index = 0;

      UInt32 Ret;
      do
      {
        Ret = wclWinAPI.WaitForMultipleObjectsEx((uint)Events.Length, Events, false, Timeout, true);
        if (Ret < Events.Length)
        {
          Index = Ret;
          return 0;
        }

        if (Ret == wclWinAPI.WAIT_TIMEOUT)
          return wclErrors.WCL_E_TIMEOUT;
      }
      while (Ret == wclWinAPI.WAIT_IO_COMPLETION);

      return 73740;
    }

    private int InternalWait(IntPtr[] Events, uint Timeout, out uint Index)
    {
      Index = 0;
      // Repeats the range check on the array length, whose upper bound is the wait functions'
      // handle limit.
      if ((Events == null) || (Events.Length == 0) || (Events.Length > wclWinAPI.MAXIMUM_WAIT_OBJECTS))
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      switch (GetSyncMethod())
      {
        case wclMessageSynchronizationKind.skMessages:
          return InternalWaitWindowsMessages(Events, Timeout, out Index);
        case wclMessageSynchronizationKind.skThread:
          return InternalWaitThread(Events, Timeout, out Index);
        case wclMessageSynchronizationKind.skApc:
          return InternalWaitApcMessages(Events, Timeout, out Index);
        default:
          return wclErrors.WCL_E_NOT_IMPLEMENTED;
      }
    } // InternalWait

    // process message routine
    public static int Wait(IntPtr[] Events, uint Timeout, out uint Index)
    {
      // check parameters
      Index = 0;
      // Checks the arguments before any mutex work. The wait then runs on the caller's thread, so
      // skMessages pumps that thread's receiver windows.
      if ((Events == null) || (Events.Length == 0) || (Events.Length > wclWinAPI.MAXIMUM_WAIT_OBJECTS))
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      // getting mutex to avoid multiple instances
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      int ResCode = wclErrors.WCL_E_NOT_INITIALIZED;

      // getting first avail instance
      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      if (Broadcaster != null)
      {
        RefCnt++;
        ResCode = 0;
      }

      // unlock the mutex
      wclWinAPI.ReleaseMutex(Mutex);

      if (ResCode == 0)
      {
        // wait
        ResCode = Broadcaster.InternalWait(Events, Timeout, out Index);

        // remove reference
        wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

        wclMessageBroadcaster Broadcast = null;
        RefCnt--;

        if (RefCnt == 0)
        {
          Broadcast = Broadcaster;
          Broadcaster = null;
        }

        wclWinAPI.ReleaseMutex(Mutex);

        if (Broadcast != null)
          Broadcast.Dispose();
      }

      wclWinAPI.CloseHandle(Mutex);

      return ResCode;
    } // Wait

    // process message routine
    public static int Wait(IntPtr[] Events, out uint Index)
    {
      // Waits with an INFINITE timeout.
      return Wait(Events, wclWinAPI.INFINITE, out Index);
    }

    // process message routine
    public static int Wait(IntPtr Event, uint Timeout)
    {
      uint Index;
      // Wraps the single handle in an array; the returned index is always 0 on success and is
      // discarded.
      return Wait(new IntPtr[] { Event }, Timeout, out Index);
    }

    // process message routine
    public static int Wait(IntPtr Event)
    {
      return Wait(Event, wclWinAPI.INFINITE);
    }

    // process message routine
    public static int Wait(WaitHandle[] Events, uint Timeout, out uint Index)
    {
      Index = 0;

      // check parameters
      if ((Events == null) || (Events.Length == 0) || (Events.Length > wclWinAPI.MAXIMUM_WAIT_OBJECTS))
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      // The raw handles are taken without DangerousAddRef, so the WaitHandle objects have to stay
      // open until the wait returns.
      IntPtr[] Handles = new IntPtr[Events.Length];
      for (int i = 0; i < Events.Length; i++)
        Handles[i] = Events[i].SafeWaitHandle.DangerousGetHandle();

      return Wait(Handles, Timeout, out Index);
    } // Wait

    // process message routine
    public static int Wait(WaitHandle[] Events, out uint Index)
    {
      Index = 0;

      // check parameters
      if ((Events == null) || (Events.Length == 0) || (Events.Length > wclWinAPI.MAXIMUM_WAIT_OBJECTS))
        return wclErrors.WCL_E_INVALID_ARGUMENT;

      IntPtr[] Handles = new IntPtr[Events.Length];
      for (int i = 0; i < Events.Length; i++)
        Handles[i] = Events[i].SafeWaitHandle.DangerousGetHandle();

      return Wait(Handles, wclWinAPI.INFINITE, out Index);
    } // Wait

    // process message routine
    public static int Wait(WaitHandle Event, uint Timeout)
    {
      // A null Event throws NullReferenceException here instead of returning
      // WCL_E_INVALID_ARGUMENT.
      return Wait(Event.SafeWaitHandle.DangerousGetHandle(), Timeout);
    }

    // process message routine
    public static int Wait(WaitHandle Event)
    {
      return Wait(Event.SafeWaitHandle.DangerousGetHandle(), wclWinAPI.INFINITE);
    }

    // set method routine
    public static int SetSyncMethod(wclMessageSynchronizationKind Kind)
    {
      // getting mutex to avoid multiple instances
      IntPtr Mutex = wclHelpers.CreateMutex(WCL_MESSAGE_BROADCASTER_MUTEX, true, false);
      if (Mutex == IntPtr.Zero)
        return wclErrors.WCL_E_CREATE_MUTEX_FAILED;

      int ResCode = 0;

      // wait for first avail instance
      wclWinAPI.WaitForSingleObject(Mutex, wclWinAPI.INFINITE);

      // Refused while an instance exists; a new Kind takes effect only for the next broadcaster
      // created by Subscribe.
      if (Broadcaster != null)
        ResCode = 73737;
      else
        SyncMethod = Kind;

      // unlock mutex
      wclWinAPI.ReleaseMutex(Mutex);

      wclWinAPI.CloseHandle(Mutex);

      return ResCode;
    }

    #endregion
  }
}
