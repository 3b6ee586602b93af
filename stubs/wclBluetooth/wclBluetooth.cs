// Stand-in for the wcl Bluetooth library (wclBluetooth): manager, radio, discovery, pairing and
// virtual COM ports. Written from the callers in NORMENIA (Frm_find_BlueT.vb).
// Plain: a Bluetooth radio is a device this stand-in does not drive. It reports what a machine
// without a radio reports, the way Frm_find_BlueT handles it: Open succeeds but the manager stays
// inactive and holds no radio ("You don't have any Bluetooth equipment"); no event is raised.

using System;

namespace wclBluetooth
{
    public enum wclBluetoothError
    {
        WCL_E_SUCCESS = 0,
        /// <summary>Code of this stand-in: no Bluetooth radio.</summary>
        WCL_E_BLUETOOTH_RADIO_UNAVAILABLE = 0x00070001
    }

    public enum wclBluetoothDiscoverKind
    {
        dkClassic = 0
    }

    public enum wclBluetoothPairingMethod
    {
        pmFailTryUsePIN = 0
    }

    // The callers only assign numbers to these (Frm_find_BlueT.vb:419-420, 499).
    public enum wclBluetoothMitmProtection { }
    public enum wclBluetoothIoCapability { }
    public enum wclBluetoothleProtectionLevel { }

    public class wclBluetoothOobData
    {
    }

    public class wclBluetoothService
    {
        private wclBluetoothService() { }

        public Guid Uuid { get; private set; }
    }

    public class wclVirtualComPort
    {
        private wclVirtualComPort() { }

        public ushort Number { get; private set; }
    }

    public delegate void wclBluetoothEvent(object Sender, wclBluetoothRadio Radio);
    public delegate void wclBluetoothDeviceEvent(object Sender, wclBluetoothRadio Radio, long Address);
    public delegate void wclBluetoothResultEvent(object Sender, wclBluetoothRadio Radio, int Error);
    public delegate void wclBluetoothIoCapabilityRequestEvent(object Sender, wclBluetoothRadio Radio, long Address,
        ref wclBluetoothMitmProtection Mitm, ref wclBluetoothIoCapability IoCapability, ref bool Handled);
    public delegate void wclBluetoothNumericComparisonEvent(object Sender, wclBluetoothRadio Radio, long Address,
        uint Number, ref bool Confirm);
    public delegate void wclBluetoothOobDataRequestEvent(object Sender, wclBluetoothRadio Radio, long Address,
        ref wclBluetoothOobData OobData);
    public delegate void wclBluetoothPasskeyNotificationEvent(object Sender, wclBluetoothRadio Radio, long Address,
        uint Passkey);
    public delegate void wclBluetoothPasskeyRequestEvent(object Sender, wclBluetoothRadio Radio, long Address,
        ref uint Passkey);
    public delegate void wclBluetoothPinRequestEvent(object Sender, wclBluetoothRadio Radio, long Address,
        ref string Pin);
    public delegate void wclBluetoothProtectionLevelRequestEvent(object Sender, wclBluetoothRadio Radio, long Address,
        ref wclBluetoothleProtectionLevel Protection);

    public class wclBluetoothManager
    {
#pragma warning disable 67 // no radio: none of these is raised
        public event wclBluetoothDeviceEvent OnDeviceFound;
        public event wclBluetoothResultEvent OnDiscoveringCompleted;
        public event wclBluetoothEvent OnDiscoveringStarted;
        public event wclBluetoothIoCapabilityRequestEvent OnIoCapabilityRequest;
        public event wclBluetoothNumericComparisonEvent OnNumericComparison;
        public event wclBluetoothOobDataRequestEvent OnOobDataRequest;
        public event wclBluetoothPasskeyNotificationEvent OnPasskeyNotification;
        public event wclBluetoothPasskeyRequestEvent OnPasskeyRequest;
        public event wclBluetoothPinRequestEvent OnPinRequest;
        public event wclBluetoothProtectionLevelRequestEvent OnProtectionLevelRequest;
        public event wclBluetoothEvent OnStatusChanged;
#pragma warning restore 67

        /// <summary>Succeeds; with no radio found the manager does not become active.</summary>
        public int Open()
        {
            return (int)wclBluetoothError.WCL_E_SUCCESS;
        }

        public int Close()
        {
            return (int)wclBluetoothError.WCL_E_SUCCESS;
        }

        public bool Active
        {
            get { return false; }
        }

        /// <summary>The radios found: there are none.</summary>
        public wclBluetoothRadio this[int Index]
        {
            get { throw new ArgumentOutOfRangeException("Index", "No Bluetooth radio."); }
        }
    }

    /// <summary>A Bluetooth radio. None exists here, so the manager never hands one out.</summary>
    public class wclBluetoothRadio
    {
        private const int NoRadio = (int)wclBluetoothError.WCL_E_BLUETOOTH_RADIO_UNAVAILABLE;

        private wclBluetoothRadio() { }

        public bool Available { get { return false; } }
        public bool Plugged { get { return false; } }

        public int TurnOn() { return NoRadio; }

        public int Discover(byte Timeout, wclBluetoothDiscoverKind Kind) { return NoRadio; }

        public int GetRemoteCod(long Address, out uint Cod) { Cod = 0; return NoRadio; }

        public int GetRemoteName(long Address, out string Name) { Name = ""; return NoRadio; }

        public int GetRemotePaired(long Address, out bool Paired) { Paired = false; return NoRadio; }

        public int EnumComPorts(out wclVirtualComPort[] Ports) { Ports = null; return NoRadio; }

        public int EnumRemoteServices(long Address, Guid Uuid, out wclBluetoothService[] Services)
        {
            Services = null;
            return NoRadio;
        }

        public int InstallDevice(long Address, Guid Service) { return NoRadio; }

        public int UninstallDevice(long Address, Guid Service) { return NoRadio; }

        public int RemotePair(long Address, wclBluetoothPairingMethod Method) { return NoRadio; }

        public int CreateComPort(long Address, Guid Service, out ushort Port) { Port = 0; return NoRadio; }
    }
}
