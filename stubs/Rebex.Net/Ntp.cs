// Stand-in for Rebex Time (Rebex.Net.Ntp): a real SNTP (RFC 4330) client over UDP.
// NORMENIA only constructs it (Ftp.vb NTP_Connect); GetTime is the one query that makes it a client.
// Written from the callers in NORMENIA.
using System;
using System.Net;
using System.Net.Sockets;

namespace Rebex.Net
{
    public class Ntp
    {
        private readonly string _serverName;
        private readonly int _serverPort;

        public Ntp(string serverName) : this(serverName, 123) { }

        public Ntp(string serverName, int serverPort)
        {
            if (string.IsNullOrEmpty(serverName))
                throw new ArgumentNullException(nameof(serverName));
            _serverName = serverName;
            _serverPort = serverPort;
        }

        /// <summary>Asks the server for the time (one SNTP request) and returns it in UTC, corrected by half the round trip.</summary>
        public DateTime GetTime()
        {
            var request = new byte[48];
            request[0] = 0x23; // leap indicator 0, version 4, mode 3 (client)
            using (var udp = new UdpClient())
            {
                udp.Client.ReceiveTimeout = 5000;
                udp.Connect(_serverName, _serverPort);
                DateTime sent = DateTime.UtcNow;
                udp.Send(request, request.Length);
                IPEndPoint from = null;
                byte[] reply = udp.Receive(ref from);
                DateTime received = DateTime.UtcNow;
                if (reply.Length < 48 || (reply[0] & 0x07) != 4)
                    throw new InvalidOperationException("Invalid NTP reply from " + _serverName + ".");
                DateTime transmit = ReadTimestamp(reply, 40);
                return transmit + TimeSpan.FromTicks((received - sent).Ticks / 2);
            }
        }

        private static DateTime ReadTimestamp(byte[] data, int offset)
        {
            ulong seconds = ((ulong)data[offset] << 24) | ((ulong)data[offset + 1] << 16) | ((ulong)data[offset + 2] << 8) | data[offset + 3];
            ulong fraction = ((ulong)data[offset + 4] << 24) | ((ulong)data[offset + 5] << 16) | ((ulong)data[offset + 6] << 8) | data[offset + 7];
            // Era 0 starts 1900-01-01; values with the top bit clear are taken as era 1 (from 2036-02-07).
            DateTime era = (seconds & 0x80000000UL) != 0
                ? new DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)
                : new DateTime(2036, 2, 7, 6, 28, 16, DateTimeKind.Utc);
            return era.AddTicks((long)seconds * TimeSpan.TicksPerSecond + (long)(fraction * TimeSpan.TicksPerSecond >> 32));
        }
    }
}
