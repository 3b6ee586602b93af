// Stand-in for the wcl Serial library (wclSerial): wclSerialClient is a real serial client over
// System.IO.Ports.SerialPort (any device name the OS opens: /dev/ttyS0, /dev/ttyUSB0, a pty such
// as /dev/pts/3, or COMn on Windows). Written from the callers in NORMENIA (SerialTransfer.vb,
// SerialTransferSend.vb, SacrificatorSensor.vb).
//
// Behaviour, as those callers use it:
// - Methods return 0 on success and a nonzero code (wclSerialErrors) on failure; Connect does not
//   throw.
// - The configuration may be set before Connect (SerialTransferSend) or from OnConnect
//   (SerialTransfer, SacrificatorSensor); OnConnect is raised inside a successful Connect.
// - OnData is raised from a reader thread; when Connect was called on a thread with a
//   SynchronizationContext (the UI thread), the events are posted to that context instead.
// - Write writes the whole buffer. A Write on a client that is not connected, or a failing port,
//   throws (InvalidOperationException, IOException, TimeoutException): the callers' write loops
//   only end when bytes are written, and their comments expect a failed send to throw.
// - A port that fails while reading (device removed) ends in State csDisconnected.
// - Mono's SerialPort.Open always sets the DTR line and so fails on a pseudo-terminal ("Inappropriate
//   ioctl for device"); on Unix the client then opens the device as a plain file and sets the line
//   with stty (raw, speed, data bits, no parity, 0.2 s read timeout). A pty has no DTR/RTS lines.

using System;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Threading;
using wclCommunication;

namespace wclSerial
{
    public delegate void wclSerialConnectEvent(object Sender, int Error);
    public delegate void wclSerialDataEvent(object Sender, byte[] Data);

    public enum wclSerialParity
    {
        spNone = 0,
        wclPaNone = 0
    }

    public enum wclSerialDtrControl
    {
        wclDsDisable = 0,
        DtrEnable = 1,
        ctEnable = 1
    }

    public enum wclSerialRtsControl
    {
        wclRsDisable = 0,
        RtsEnable = 1,
        ctEnable = 1
    }

    /// <summary>Serial line settings (one stop bit, no handshake besides the DTR/RTS lines).</summary>
    public class wclSerialConfig
    {
        public int BaudRate = 9600;
        public byte ByteSize = 8;
        public wclSerialParity Parity = wclSerialParity.spNone;
        public wclSerialDtrControl DtrControl = wclSerialDtrControl.wclDsDisable;
        public wclSerialRtsControl RtsControl = wclSerialRtsControl.wclRsDisable;

        internal wclSerialConfig Copy()
        {
            return (wclSerialConfig)MemberwiseClone();
        }
    }

    public class wclSerialClient
    {
        private readonly object FLock = new object();
        private wclSerialConfig FConfig = new wclSerialConfig();
        private int FReadBufferSize = 4096;
        private SerialPort FPort;       // the port, when SerialPort could open it
        private FileStream FTty;        // the device opened as a file (Unix fallback)
        private Stream FStream;         // what is read and written: FPort.BaseStream or FTty
        private Thread FReader;
        private volatile bool FReading;
        private SynchronizationContext FContext;
        private volatile wclClientState FState = wclClientState.csDisconnected;

        public event wclSerialConnectEvent OnConnect;
        public event wclSerialDataEvent OnData;

        public string DeviceName { get; set; }

        public wclClientState State
        {
            get { return FState; }
        }

        public int Connect()
        {
            lock (FLock)
            {
                if (FState != wclClientState.csDisconnected)
                    return wclSerialErrors.WCL_E_SERIAL_ALREADY_CONNECTED;
                if (string.IsNullOrEmpty(DeviceName))
                    return wclSerialErrors.WCL_E_INVALID_ARGUMENT;

                FState = wclClientState.csConnecting;
                try
                {
                    OpenLine();
                }
                catch (Exception)
                {
                    FState = wclClientState.csDisconnected;
                    return wclSerialErrors.WCL_E_SERIAL_OPEN_FAILED;
                }

                FContext = SynchronizationContext.Current;
                FState = wclClientState.csConnected;
                FReading = true;
                FReader = new Thread(ReadLoop) { IsBackground = true, Name = "wclSerialClient " + DeviceName };
                FReader.Start(FStream);
            }

            wclSerialConnectEvent handler = OnConnect;
            if (handler != null)
                handler(this, 0);
            return 0;
        }

        public int Disconnect()
        {
            Thread reader;
            lock (FLock)
            {
                if (FStream == null)
                    return wclSerialErrors.WCL_E_SERIAL_NOT_CONNECTED;
                FReading = false;
                reader = FReader;
                FReader = null;
            }
            // The reader wakes up at least every 0.2 s (read timeout) and sees FReading.
            if (reader != null && reader != Thread.CurrentThread)
                reader.Join(1000);
            lock (FLock)
                ClosePort();
            return 0;
        }

        public int GetConfig(out wclSerialConfig Config)
        {
            lock (FLock)
                Config = FConfig.Copy();
            return 0;
        }

        public int SetConfig(wclSerialConfig Config)
        {
            if (Config == null)
                return wclSerialErrors.WCL_E_INVALID_ARGUMENT;
            lock (FLock)
            {
                if (FStream != null)
                {
                    try
                    {
                        if (FPort != null)
                        {
                            ApplyLineSettings(FPort, Config);
                            ApplyLines(FPort, Config);
                        }
                        else
                            Stty(DeviceName, Config);
                    }
                    catch (Exception)
                    {
                        return wclSerialErrors.WCL_E_SERIAL_CONFIG_FAILED;
                    }
                }
                FConfig = Config.Copy();
            }
            return 0;
        }

        public int SetReadBufferSize(int Size)
        {
            if (Size <= 0)
                return wclSerialErrors.WCL_E_INVALID_ARGUMENT;
            FReadBufferSize = Size;
            return 0;
        }

        public int Write(byte[] Data, out int Written)
        {
            Written = 0;
            if (Data == null)
                return wclSerialErrors.WCL_E_INVALID_ARGUMENT;
            Stream stream = FStream;
            if (stream == null)
                throw new InvalidOperationException("The serial client is not connected.");
            stream.Write(Data, 0, Data.Length);
            stream.Flush();
            Written = Data.Length;
            return 0;
        }

        private void OpenLine()
        {
            SerialPort port = new SerialPort(DeviceName);
            try
            {
                port.Handshake = Handshake.None;
                port.StopBits = StopBits.One;
                port.ReadTimeout = 200;
                port.WriteTimeout = 5000;
                ApplyLineSettings(port, FConfig);
                port.Open();
                ApplyLines(port, FConfig);
                FPort = port;
                FStream = port.BaseStream;
                return;
            }
            catch (IOException)
            {
                port.Dispose();
                if (Path.DirectorySeparatorChar != '/')
                    throw;
            }

            // Unix fallback (pseudo-terminals and devices without modem lines).
            Stty(DeviceName, FConfig);
            FTty = new FileStream(DeviceName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1);
            FStream = FTty;
        }

        private static void Stty(string Device, wclSerialConfig Config)
        {
            ProcessStartInfo info = new ProcessStartInfo("stty",
                "-F \"" + Device + "\" " + Config.BaudRate + " cs" + Config.ByteSize +
                " -parenb -cstopb -crtscts raw -echo min 0 time 2");
            info.UseShellExecute = false;
            info.CreateNoWindow = true;
            info.RedirectStandardError = true;
            using (Process stty = Process.Start(info))
            {
                string error = stty.StandardError.ReadToEnd();
                stty.WaitForExit();
                if (stty.ExitCode != 0)
                    throw new IOException(error.Trim());
            }
        }

        private static void ApplyLineSettings(SerialPort Port, wclSerialConfig Config)
        {
            Port.BaudRate = Config.BaudRate;
            Port.DataBits = Config.ByteSize;
            Port.Parity = Parity.None;
        }

        // DTR and RTS are modem lines; a pseudo-terminal has none, so a failure to set them is
        // left as is (the line simply does not exist).
        private static void ApplyLines(SerialPort Port, wclSerialConfig Config)
        {
            try { Port.DtrEnable = Config.DtrControl != wclSerialDtrControl.wclDsDisable; }
            catch (IOException) { }
            try { Port.RtsEnable = Config.RtsControl != wclSerialRtsControl.wclRsDisable; }
            catch (IOException) { }
        }

        private void ClosePort()
        {
            SerialPort port = FPort;
            Stream tty = FTty;
            FPort = null;
            FTty = null;
            FStream = null;
            FState = wclClientState.csDisconnected;
            try
            {
                if (port != null)
                    port.Close();
                if (tty != null)
                    tty.Close();
            }
            catch (Exception) { }
        }

        private void ReadLoop(object State)
        {
            Stream stream = (Stream)State;
            byte[] buffer = new byte[Math.Max(FReadBufferSize, 1)];
            while (FReading)
            {
                if (buffer.Length != FReadBufferSize)
                    buffer = new byte[FReadBufferSize];
                int count;
                try
                {
                    count = stream.Read(buffer, 0, buffer.Length);
                }
                catch (TimeoutException)
                {
                    continue;
                }
                catch (Exception)
                {
                    // The port was closed by Disconnect or failed (device removed).
                    lock (FLock)
                    {
                        if (FReading && FStream == stream)
                        {
                            FReading = false;
                            ClosePort();
                        }
                    }
                    break;
                }
                if (count <= 0)
                {
                    Thread.Sleep(10);
                    continue;
                }
                byte[] data = new byte[count];
                Buffer.BlockCopy(buffer, 0, data, 0, count);
                RaiseData(data);
            }
        }

        private void RaiseData(byte[] Data)
        {
            SynchronizationContext context = FContext;
            if (context != null)
                context.Post(delegate { DoData(Data); }, null);
            else
                DoData(Data);
        }

        private void DoData(byte[] Data)
        {
            wclSerialDataEvent handler = OnData;
            if (handler != null)
                handler(this, Data);
        }
    }

    /// <summary>Result codes of this stand-in (0 is success).</summary>
    internal static class wclSerialErrors
    {
        public const int WCL_E_INVALID_ARGUMENT = 0x00010001;
        public const int WCL_E_SERIAL_OPEN_FAILED = 0x00050001;
        public const int WCL_E_SERIAL_NOT_CONNECTED = 0x00050002;
        public const int WCL_E_SERIAL_ALREADY_CONNECTED = 0x00050003;
        public const int WCL_E_SERIAL_CONFIG_FAILED = 0x00050004;
        public const int WCL_E_USB_DEVICE_NOT_FOUND = 0x00050005;
    }
}
