// Stand-in for Rebex (Rebex.Net): helper of the Ftp and Sftp stand-ins. Written from the callers in NORMENIA.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace Rebex.Net
{
    /// <summary>
    /// Connects to a server, reads its greeting and closes again. Used by Connect, which the code calls
    /// before Login, while FluentFTP and SSH.NET only open a session together with the credentials.
    /// </summary>
    internal static class ServerGreeting
    {
        internal const int TimeoutMilliseconds = 30000;

        internal static string Read(string host, int port, Func<string, bool> isGreeting)
        {
            return Read(host, port, isGreeting, out _);
        }

        internal static string Read(string host, int port, Func<string, bool> isGreeting, out EndPoint remoteEndPoint)
        {
            using (var tcp = new TcpClient())
            {
                IAsyncResult ar = tcp.BeginConnect(host, port, null, null);
                if (!ar.AsyncWaitHandle.WaitOne(TimeoutMilliseconds))
                    throw new TimeoutException("Timeout while connecting to " + host + ":" + port + ".");
                tcp.EndConnect(ar);
                remoteEndPoint = tcp.Client.RemoteEndPoint;
                tcp.ReceiveTimeout = TimeoutMilliseconds;
                var reader = new StreamReader(tcp.GetStream(), Encoding.ASCII);
                for (int i = 0; i < 100; i++)
                {
                    string line = reader.ReadLine();
                    if (line == null)
                        break;
                    if (isGreeting(line))
                        return line;
                }
                throw new IOException("No greeting from " + host + ":" + port + ".");
            }
        }
    }
}
