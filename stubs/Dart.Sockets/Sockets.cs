// Stand-in for Dart PowerTCP Sockets (Dart.Sockets): real TCP and UDP over System.Net.Sockets.
// Only the types and members that NORMENIA calls (RadioTransferSend.vb, RadioTransferReceive.vb).
// Written from the callers in NORMENIA.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace Dart.Sockets
{
    public enum ConnectionState
    {
        Closed = 0,
        Connected = 1,
    }

    /// <summary>A slice of a buffer that was read or written: Buffer(Offset .. Offset + Count - 1).</summary>
    public class Data
    {
        public Data(byte[] buffer, int offset, int count)
        {
            Buffer = buffer;
            Offset = offset;
            Count = count;
        }

        public byte[] Buffer { get; }
        public int Offset { get; }
        public int Count { get; }
    }

    /// <summary>The bytes of one UDP datagram sent or received.</summary>
    public class Datagram : Data
    {
        public Datagram(byte[] buffer, int offset, int count) : base(buffer, offset, count) { }
    }

    public class IPEndPoint : System.Net.IPEndPoint
    {
        public IPEndPoint(IPAddress address, int port) : base(address, port) { }
    }

    /// <summary>Where a Tcp connects to.</summary>
    public class TcpSession
    {
        public TcpSession(IPEndPoint remoteEndPoint)
        {
            RemoteEndPoint = remoteEndPoint ?? throw new ArgumentNullException(nameof(remoteEndPoint));
        }

        public IPEndPoint RemoteEndPoint { get; }
    }

    /// <summary>A TCP connection: blocking Read and Write, State, Close.</summary>
    public abstract class TcpBase : Component
    {
        private Socket _socket;

        public ConnectionState State => _socket != null && _socket.Connected ? ConnectionState.Connected : ConnectionState.Closed;

        internal void Attach(Socket socket)
        {
            Close();
            _socket = socket;
        }

        /// <summary>Blocks until data arrives; returns what was read into buffer, or Nothing when the peer closed the connection.</summary>
        public Data Read(byte[] buffer)
        {
            Socket s = Open();
            int n;
            try
            {
                n = s.Receive(buffer, 0, buffer.Length, SocketFlags.None);
            }
            catch (Exception)
            {
                Close();
                throw;
            }
            if (n == 0)
            {
                Close();
                return null;
            }
            return new Data(buffer, 0, n);
        }

        /// <summary>Sends all of buffer; returns what was sent.</summary>
        public Data Write(byte[] buffer)
        {
            Socket s = Open();
            int sent = 0;
            while (sent < buffer.Length)
                sent += s.Send(buffer, sent, buffer.Length - sent, SocketFlags.None);
            return new Data(buffer, 0, sent);
        }

        /// <summary>Sends what is left, then closes the connection.</summary>
        public void Close()
        {
            Socket s = Interlocked.Exchange(ref _socket, null);
            if (s == null) return;
            try { if (s.Connected) s.Shutdown(SocketShutdown.Both); } catch (SocketException) { }
            s.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        private Socket Open()
        {
            return _socket ?? throw new InvalidOperationException("The TCP connection is not open.");
        }
    }

    /// <summary>A TCP client connection.</summary>
    public class Tcp : TcpBase
    {
        /// <summary>Connects to session.RemoteEndPoint (blocks until connected or refused).</summary>
        public void Connect(TcpSession session)
        {
            var socket = new Socket(session.RemoteEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp);
            try
            {
                socket.Connect(session.RemoteEndPoint);
            }
            catch
            {
                socket.Close();
                throw;
            }
            Attach(socket);
        }
    }

    /// <summary>A TCP server: each accepted connection is handed to the callback on its own thread and closed when the callback returns.</summary>
    public class Server : Component
    {
        private TcpListener _listener;

        /// <summary>Listens on every local address at port and returns; newConnection(connection, state) runs for each client.</summary>
        public void Start(Action<TcpBase, object> newConnection, int port, object state)
        {
            if (newConnection == null) throw new ArgumentNullException(nameof(newConnection));
            Stop();
            var listener = new TcpListener(IPAddress.Any, port);
            listener.Start();
            _listener = listener;
            var accept = new Thread(() => AcceptLoop(listener, newConnection, state)) { IsBackground = true, Name = "Dart.Sockets.Server " + port };
            accept.Start();
        }

        public void Stop()
        {
            TcpListener l = Interlocked.Exchange(ref _listener, null);
            l?.Stop();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Stop();
            base.Dispose(disposing);
        }

        private static void AcceptLoop(TcpListener listener, Action<TcpBase, object> newConnection, object state)
        {
            while (true)
            {
                Socket client;
                try
                {
                    client = listener.AcceptSocket();
                }
                catch (Exception)
                {
                    return; // stopped
                }
                var t = new Thread(() =>
                {
                    var connection = new Tcp();
                    connection.Attach(client);
                    try
                    {
                        newConnection(connection, state);
                    }
                    catch (Exception ex)
                    {
                        Trace.TraceWarning("Dart.Sockets.Server: connection ended with an error: {0}", ex.Message);
                    }
                    finally
                    {
                        connection.Dispose();
                    }
                }) { IsBackground = true };
                t.Start();
            }
        }
    }

    /// <summary>Options of the UDP socket; they apply at once.</summary>
    public class UdpSocketOption
    {
        private readonly Socket _socket;

        internal UdpSocketOption(Socket socket) { _socket = socket; }

        public int ReceiveBufferSize
        {
            get => _socket.ReceiveBufferSize;
            set => _socket.ReceiveBufferSize = value;
        }

        /// <summary>Milliseconds Receive waits; 0 waits for ever.</summary>
        public int ReceiveTimeout
        {
            get => _socket.ReceiveTimeout;
            set => _socket.ReceiveTimeout = value;
        }
    }

    /// <summary>A UDP socket: Open (bind), Send, Receive, Close.</summary>
    public class Udp : Component
    {
        private readonly Socket _socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);

        public Udp()
        {
            SocketOption = new UdpSocketOption(_socket);
        }

        public UdpSocketOption SocketOption { get; }

        /// <summary>Binds to a local address and port (port 0: any free port).</summary>
        public void Open(System.Net.IPEndPoint localEndPoint)
        {
            _socket.Bind(localEndPoint);
        }

        /// <summary>Binds to a local port on every local address.</summary>
        public void Open(int localPort)
        {
            Open(new System.Net.IPEndPoint(IPAddress.Any, localPort));
        }

        public Datagram Send(byte[] buffer, System.Net.IPEndPoint remoteEndPoint)
        {
            int n = _socket.SendTo(buffer, 0, buffer.Length, SocketFlags.None, remoteEndPoint);
            return new Datagram(buffer, 0, n);
        }

        /// <summary>Waits for one datagram and reads it into buffer; returns Nothing when SocketOption.ReceiveTimeout passes first.</summary>
        public Datagram Receive(byte[] buffer)
        {
            EndPoint from = new System.Net.IPEndPoint(IPAddress.Any, 0);
            int n;
            try
            {
                n = _socket.ReceiveFrom(buffer, 0, buffer.Length, SocketFlags.None, ref from);
            }
            catch (SocketException ex) when (ex.SocketErrorCode == SocketError.TimedOut || ex.SocketErrorCode == SocketError.WouldBlock)
            {
                return null;
            }
            return new Datagram(buffer, 0, n);
        }

        public void Close()
        {
            _socket.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }
    }
}
