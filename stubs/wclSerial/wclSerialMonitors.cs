// Stand-in for the wcl Serial library (wclSerial): the serial and USB device monitors. Written from
// the callers in NORMENIA (FrmChoixGPS.vb, SacrificatorSensor.vb).
// wclSerialMonitor lists the serial ports the OS reports (System.IO.Ports.SerialPort.GetPortNames);
// there are no friendly names here, so FriendlyName is the port name. wclUsbMonitor is plain: no
// USB device enumeration or enabling/disabling is available, so it lists no devices.

using System;
using System.IO.Ports;

namespace wclSerial
{
    public class wclSerialDevice
    {
        internal wclSerialDevice(string Name)
        {
            DeviceName = Name;
            FriendlyName = Name;
        }

        public string DeviceName { get; private set; }
        public string FriendlyName { get; private set; }
    }

    public class wclSerialMonitor
    {
        public int EnumDevices(out wclSerialDevice[] Devices)
        {
            string[] names;
            try
            {
                names = SerialPort.GetPortNames();
            }
            catch (Exception)
            {
                names = new string[0];
            }
            Devices = Array.ConvertAll(names, n => new wclSerialDevice(n));
            return 0;
        }
    }

    public class wclUsbDevice
    {
        private wclUsbDevice() { }

        public Guid ClassGuid { get; private set; }
        public bool Enabled { get; private set; }
        public string FriendlyName { get; private set; }
        public string HardwareId { get; private set; }
        public string Instance { get; private set; }
        public string Manufacturer { get; private set; }
    }

    public class wclUsbMonitor
    {
        public int Start()
        {
            return 0;
        }

        public int EnumDevices(out wclUsbDevice[] Devices)
        {
            Devices = new wclUsbDevice[0];
            return 0;
        }

        public int Enable(string Instance)
        {
            return wclSerialErrors.WCL_E_USB_DEVICE_NOT_FOUND;
        }

        public int Disable(string Instance)
        {
            return wclSerialErrors.WCL_E_USB_DEVICE_NOT_FOUND;
        }
    }
}
