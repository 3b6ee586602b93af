// Stand-in for Rebex File Server (Rebex.Net.Servers.FileServer, FileServerProtocol): PLAIN. No served package
// provides an SFTP server, so Start serves nothing: it writes a trace warning and returns; peers then find no
// SFTP server of this program on the bound port. Written from the callers in NORMENIA (FtpTransferAuto.vb FtpServer).
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Rebex.Net.Servers
{
    public enum FileServerProtocol
    {
        Sftp = 1,
    }

    public class FileServerUserCollection
    {
        private readonly Dictionary<string, string> _roots = new Dictionary<string, string>();

        /// <summary>Adds a user with its password and the local folder it would see as its root.</summary>
        public void Add(string userName, string password, string rootPath)
        {
            _roots[userName] = rootPath;
        }

        public int Count => _roots.Count;
    }

    public class FileServer
    {
        private readonly List<KeyValuePair<int, FileServerProtocol>> _bindings = new List<KeyValuePair<int, FileServerProtocol>>();

        public List<Rebex.Net.SshPrivateKey> Keys { get; } = new List<Rebex.Net.SshPrivateKey>();

        public FileServerUserCollection Users { get; } = new FileServerUserCollection();

        public void Bind(int port, FileServerProtocol protocol)
        {
            _bindings.Add(new KeyValuePair<int, FileServerProtocol>(port, protocol));
        }

        /// <summary>Starts nothing: this machine has no SFTP server component. Says so through Trace.</summary>
        public void Start()
        {
            foreach (var b in _bindings)
                Trace.TraceWarning("Rebex.Net.Servers.FileServer stand-in: no {0} server is started on port {1} (not available on this machine).", b.Value, b.Key);
        }

        public void Stop()
        {
        }
    }
}
