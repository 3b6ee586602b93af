// Stand-in for 32feet.NET (InTheHand.Net, InTheHand.Net.Bluetooth, InTheHand.Net.Sockets,
// InTheHand.Windows.Forms): Bluetooth discovery, device information and OBEX push. Written from the
// callers in NORMENIA (SendFilesBluetooth.vb).
// Plain: a Bluetooth radio is a device this stand-in does not drive. As on a machine without a
// radio, discovery finds no device, a device looked up by address is unknown and not
// authenticated, the device dialog shows nothing and returns Cancel, and an OBEX request fails
// with a WebException. Nothing else throws, so SendFilesBluetooth ends with CANNOT_FIND_DEVICE.

using System;
using System.IO;
using System.Net;
using System.Windows.Forms;
using InTheHand.Net.Bluetooth;

namespace InTheHand.Net
{
    public class BluetoothAddress
    {
        private readonly long FAddress;

        public BluetoothAddress(long Address)
        {
            FAddress = Address;
        }

        public long ToInt64()
        {
            return FAddress;
        }

        public override string ToString()
        {
            return FAddress.ToString("X12");
        }
    }

    public class ObexWebRequest
    {
        private readonly Uri FUri;
        private byte[] FContent;

        public ObexWebRequest(Uri RequestUri)
        {
            FUri = RequestUri;
        }

        /// <summary>Reads the file to push as the request body.</summary>
        public void ReadFile(string FileName)
        {
            FContent = File.ReadAllBytes(FileName);
        }

        public ObexWebResponse GetResponse()
        {
            throw new WebException("No Bluetooth radio: cannot connect to " + FUri.Host + ".",
                WebExceptionStatus.ConnectFailure);
        }
    }

    public class ObexWebResponse
    {
        private ObexWebResponse() { }

        public void Close()
        {
        }
    }
}

namespace InTheHand.Net.Bluetooth
{
    public static class BluetoothService
    {
        // Bluetooth SIG service class UUIDs 0x1105 and 0x1106 on the Bluetooth base UUID.
        public static readonly Guid ObexObjectPush = new Guid("00001105-0000-1000-8000-00805F9B34FB");
        public static readonly Guid ObexFileTransfer = new Guid("00001106-0000-1000-8000-00805F9B34FB");
    }
}

namespace InTheHand.Net.Sockets
{
    public class BluetoothDeviceInfo
    {
        public BluetoothDeviceInfo(BluetoothAddress Address)
        {
            DeviceAddress = Address;
        }

        public BluetoothAddress DeviceAddress { get; private set; }

        /// <summary>An unknown device has no name.</summary>
        public string DeviceName
        {
            get { return ""; }
        }

        public bool Authenticated
        {
            get { return false; }
        }

        public void Refresh()
        {
        }

        public void Update()
        {
        }

        public void SetServiceState(Guid Service, bool State)
        {
        }
    }

    public class BluetoothClient : IDisposable
    {
        public BluetoothDeviceInfo[] DiscoverDevices()
        {
            return new BluetoothDeviceInfo[0];
        }

        public void Dispose()
        {
        }
    }
}

namespace InTheHand.Windows.Forms
{
    public class SelectBluetoothDeviceDialog
    {
        public bool AddNewDeviceWizard { get; set; }
        public bool ForceAuthentication { get; set; }

        /// <summary>There is no device to choose: returns Cancel without showing a window.</summary>
        public DialogResult ShowDialog()
        {
            return DialogResult.Cancel;
        }
    }
}
