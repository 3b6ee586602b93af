// Stand-in for ZylGpsReceiver (ZylSoft.Gps): the serial port reading under GpsReceiver.
// Written from the callers in NORMENIA.
using System;
using System.IO;
using System.IO.Ports;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace ZylSoft.Gps
{
    /// <summary>Bytes from the receiver's serial device.</summary>
    internal abstract class PortReader : IDisposable
    {
        /// <summary>Reads what is pending, waiting up to wait milliseconds; 0 when nothing came. Throws IOException when the device fails.</summary>
        public abstract int Read(byte[] buffer, int wait);

        public abstract void Dispose();

        /// <summary>
        /// Opens the device through SerialPort (8N1, baud rate set). Where SerialPort refuses a Unix device that has no modem
        /// lines (Mono 6.8 on Linux 5.13 or later fails on pseudo-terminals with "Inappropriate ioctl for device"), the device
        /// is read directly instead, as it is set up (e.g. a socat pty pair made with raw,echo=0).
        /// </summary>
        public static PortReader Open(string device, int baudRate)
        {
            var port = new SerialPort(device, baudRate, Parity.None, 8, StopBits.One) { Encoding = Encoding.ASCII, Handshake = Handshake.None };
            try
            {
                port.Open();
                return new SerialPortReader(port);
            }
            catch (IOException) when (Path.DirectorySeparatorChar == '/' && File.Exists(device))
            {
                port.Dispose();
                return new UnixDeviceReader(device);
            }
        }
    }

    internal sealed class SerialPortReader : PortReader
    {
        private readonly SerialPort _port;

        public SerialPortReader(SerialPort port) { _port = port; }

        public override int Read(byte[] buffer, int wait)
        {
            if (_port.BytesToRead > 0)
                return _port.Read(buffer, 0, buffer.Length);
            Thread.Sleep(wait);
            return 0;
        }

        public override void Dispose()
        {
            try { _port.Close(); } catch (IOException) { }
        }
    }

    internal sealed class UnixDeviceReader : PortReader
    {
        private const int O_RDONLY = 0, O_NOCTTY = 0x100, EINTR = 4;
        private const short POLLIN = 0x1, POLLERR = 0x8, POLLHUP = 0x10, POLLNVAL = 0x20;

        [StructLayout(LayoutKind.Sequential)]
        private struct PollFd { public int fd; public short events; public short revents; }

        [DllImport("libc", SetLastError = true)] private static extern int open(string path, int flags);
        [DllImport("libc", SetLastError = true)] private static extern int close(int fd);
        [DllImport("libc", SetLastError = true)] private static extern IntPtr read(int fd, byte[] buffer, UIntPtr count);
        [DllImport("libc", SetLastError = true)] private static extern int poll([In, Out] PollFd[] fds, uint nfds, int timeout);

        private int _fd;

        public UnixDeviceReader(string device)
        {
            _fd = open(device, O_RDONLY | O_NOCTTY);
            if (_fd < 0)
                throw new IOException("Cannot open " + device + " (errno " + Marshal.GetLastWin32Error() + ").");
        }

        public override int Read(byte[] buffer, int wait)
        {
            int fd = _fd;
            if (fd < 0) throw new IOException("The port is closed.");
            var fds = new[] { new PollFd { fd = fd, events = POLLIN } };
            int r;
            do r = poll(fds, 1, wait); while (r < 0 && Marshal.GetLastWin32Error() == EINTR);
            if (r < 0) throw new IOException("poll failed (errno " + Marshal.GetLastWin32Error() + ").");
            if (r == 0) return 0;
            if ((fds[0].revents & POLLIN) != 0)
            {
                long n = (long)read(fd, buffer, (UIntPtr)buffer.Length);
                if (n > 0) return (int)n;
                throw new IOException("The device was closed or failed (errno " + Marshal.GetLastWin32Error() + ").");
            }
            if ((fds[0].revents & (POLLERR | POLLHUP | POLLNVAL)) != 0)
                throw new IOException("The device hung up.");
            return 0;
        }

        public override void Dispose()
        {
            int fd = Interlocked.Exchange(ref _fd, -1);
            if (fd >= 0) close(fd);
        }
    }
}
