// Stand-in for the wcl WiFi library (wclWiFi): Wi-Fi client, interfaces, hosted network and SoftAP.
// Written from the callers in NORMENIA (AdHocTransfer.vb, Wifi.vb).
// Plain: a Wi-Fi radio is a device this stand-in does not drive. It reports what a machine without
// a Wi-Fi adapter reports: the client opens and lists no interfaces, the hosted network and the
// SoftAP cannot start (nonzero result codes, no events raised). Nothing throws.

using System;

namespace wclWiFi
{
    /// <summary>Result codes of this stand-in (0 is success).</summary>
    internal static class wclWiFiErrors
    {
        public const int WCL_E_WIFI_NOT_OPENED = 0x00060001;
        public const int WCL_E_WIFI_INTERFACE_NOT_FOUND = 0x00060002;
        public const int WCL_E_WIFI_NOT_SUPPORTED = 0x00060003;
    }

    public enum wclWiFiAvailableNetworkFilter
    {
        afNone = 0
    }

    public class wclWiFiAvailableNetwork
    {
        private wclWiFiAvailableNetwork() { }

        public uint Flags { get; private set; }
        public uint SignalQuality { get; private set; }
    }

    public class wclWiFiInterfaceData
    {
        private wclWiFiInterfaceData() { }

        public Guid Id { get; private set; }
    }

    public class wclWiFiConnectionAttributes
    {
    }

    public class wclWiFiClient
    {
        private bool FOpened;

        public int Open()
        {
            FOpened = true;
            return 0;
        }

        public int Close()
        {
            FOpened = false;
            return 0;
        }

        public int EnumInterfaces(out wclWiFiInterfaceData[] Interfaces)
        {
            Interfaces = null;
            if (!FOpened)
                return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
            Interfaces = new wclWiFiInterfaceData[0];
            return 0;
        }

        public int EnumAvailableNetworks(Guid Id, wclWiFiAvailableNetworkFilter Filter,
            out wclWiFiAvailableNetwork[] Networks)
        {
            Networks = new wclWiFiAvailableNetwork[0];
            if (!FOpened)
                return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
            return wclWiFiErrors.WCL_E_WIFI_INTERFACE_NOT_FOUND;
        }
    }

    /// <summary>A Wi-Fi interface by id; no interface exists here.</summary>
    public class wclWiFiInterface
    {
        public wclWiFiInterface(Guid Id)
        {
            this.Id = Id;
        }

        public Guid Id { get; private set; }

        public int TurnOn()
        {
            return wclWiFiErrors.WCL_E_WIFI_INTERFACE_NOT_FOUND;
        }

        public int GetConnectionAttributes(out wclWiFiConnectionAttributes Attributes)
        {
            Attributes = null;
            return wclWiFiErrors.WCL_E_WIFI_INTERFACE_NOT_FOUND;
        }
    }

    public class wclWiFiHostedNetworkConnectionSettings
    {
        public string Ssid { get; set; }
        public uint MaxNumberOfPeers { get; set; }
    }

    /// <summary>The hosted network needs a Wi-Fi adapter: Open fails, and so does every call after it.</summary>
    public class wclWiFiHostedNetwork
    {
        public int Open()
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_SUPPORTED;
        }

        public int SetConnectionSettings(wclWiFiHostedNetworkConnectionSettings Settings)
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }

        public int SetKey(byte[] Key, bool IsPassPhrase, bool Persistent)
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }

        public int SetState(bool Enabled)
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }

        public int Restart()
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }

        public int Close()
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }
    }

    public class wclWiFiDirectDevice
    {
        private wclWiFiDirectDevice() { }
    }

    public delegate void wclWiFiDirectDeviceEvent(object Sender, wclWiFiDirectDevice Device);

    /// <summary>The Wi-Fi Direct soft access point: it cannot start without an adapter.</summary>
    public class wclWiFiSoftAP
    {
#pragma warning disable 67 // a SoftAP that never starts raises none of its events
        public event EventHandler OnStarted;
        public event EventHandler OnStopped;
        public event wclWiFiDirectDeviceEvent OnDeviceConnected;
        public event wclWiFiDirectDeviceEvent OnDeviceDisconnected;
#pragma warning restore 67

        public bool Active
        {
            get { return false; }
        }

        public int Start(string Ssid, string Passphrase)
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_SUPPORTED;
        }

        public int Stop()
        {
            return wclWiFiErrors.WCL_E_WIFI_NOT_OPENED;
        }
    }
}
