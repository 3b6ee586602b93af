// Stand-in for Rebex SFTP (Rebex.Net.Sftp, SftpItem, SftpItemCollection, SshHostKeyAlgorithm, SshPrivateKey):
// a real SFTP client that hands on to SSH.NET (Renci.SshNet). Only the members that NORMENIA calls
// (Ftp.vb, FtpTransferAuto.vb). Written from the callers in NORMENIA.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net;
using Renci.SshNet;
using Renci.SshNet.Sftp;

namespace Rebex.Net
{
    public enum SshHostKeyAlgorithm
    {
        RSA = 1,
    }

    public class SshParameters
    {
        /// <summary>Host key algorithm offered first to the server (the others stay available after it).</summary>
        public SshHostKeyAlgorithm? PreferredHostKeyAlgorithm { get; set; }
    }

    public class SftpSettings
    {
        public SshParameters SshParameters { get; } = new SshParameters();
    }

    /// <summary>An SSH private key given as bytes and a pass phrase. The code only hands it to FileServer.Keys.</summary>
    public class SshPrivateKey
    {
        public SshPrivateKey(byte[] privateKey, string password)
        {
            KeyData = privateKey;
            Password = password;
        }

        internal byte[] KeyData { get; }
        internal string Password { get; }
    }

    public class SftpTransferProgressChangedEventArgs : EventArgs
    {
        public SftpTransferProgressChangedEventArgs(double percentage) { CurrentFileProgressPercentage = percentage; }

        /// <summary>Percentage (0-100) of the current file already transferred.</summary>
        public double CurrentFileProgressPercentage { get; }
    }

    /// <summary>One entry of a remote directory listing.</summary>
    public class SftpItem
    {
        internal SftpItem(ISftpFile file)
        {
            Name = file.Name;
            Length = file.Length;
            IsFile = file.IsRegularFile;
            LastWriteTime = file.LastWriteTime;
        }

        public string Name { get; }
        public long Length { get; }
        public bool IsFile { get; }
        public DateTime? LastWriteTime { get; }
    }

    public class SftpItemCollection : ReadOnlyCollection<SftpItem>
    {
        internal SftpItemCollection(IList<SftpItem> items) : base(items) { }
    }

    /// <summary>SFTP client: Connect (checks the SSH server), Login, GetList, PutFile, GetFile, DeleteFile, GetFileDateTime.</summary>
    public class Sftp : IDisposable
    {
        private string _host;
        private int _port;
        private SftpClient _client;
        private double _lastPercentage;

        public event EventHandler<SftpTransferProgressChangedEventArgs> TransferProgressChanged;

        public SftpSettings Settings { get; } = new SftpSettings();

        /// <summary>Address and port of the server found by Connect.</summary>
        public EndPoint RemoteEndPoint { get; private set; }

        public bool IsConnected => _client != null && _client.IsConnected;

        /// <summary>
        /// Connects to check that an SSH server answers (reads its identification line) and keeps its address.
        /// SSH.NET opens the session together with the credentials, so that is done by Login.
        /// </summary>
        public void Connect(string serverName, int serverPort)
        {
            CloseClient();
            ServerGreeting.Read(serverName, serverPort, line => line.StartsWith("SSH-", StringComparison.Ordinal), out EndPoint remote);
            _host = serverName;
            _port = serverPort;
            RemoteEndPoint = remote;
        }

        /// <summary>Opens the SSH session and the SFTP subsystem with a user name and password.</summary>
        public void Login(string userName, string password)
        {
            if (_host == null)
                throw new InvalidOperationException("Not connected.");
            var info = new ConnectionInfo(_host, _port, userName, new PasswordAuthenticationMethod(userName, password));
            info.Timeout = TimeSpan.FromMilliseconds(ServerGreeting.TimeoutMilliseconds);
            if (Settings.SshParameters.PreferredHostKeyAlgorithm == SshHostKeyAlgorithm.RSA)
            {
                string[] rsa = info.HostKeyAlgorithms.Keys.Where(k => k.IndexOf("rsa", StringComparison.OrdinalIgnoreCase) >= 0).ToArray();
                for (int i = 0; i < rsa.Length; i++)
                    info.HostKeyAlgorithms.SetPosition(rsa[i], i);
            }
            var client = new SftpClient(info);
            try
            {
                client.Connect();
            }
            catch
            {
                client.Dispose();
                throw;
            }
            _client = client;
        }

        /// <summary>Lists the current remote directory (without "." and "..").</summary>
        public SftpItemCollection GetList()
        {
            SftpClient c = Session();
            var items = c.ListDirectory(c.WorkingDirectory)
                .Where(f => f.Name != "." && f.Name != "..")
                .Select(f => new SftpItem(f))
                .ToList();
            return new SftpItemCollection(items);
        }

        /// <summary>Uploads a local file to the remote path, overwriting it; returns the bytes sent.</summary>
        public long PutFile(string localPath, string remotePath)
        {
            SftpClient c = Session();
            using (var input = File.OpenRead(localPath))
            {
                long length = input.Length;
                _lastPercentage = -1;
                c.UploadFile(input, remotePath, true, sent => Progress((long)sent, length));
                Progress(length, length);
                return length;
            }
        }

        /// <summary>Downloads a remote file to a local path, overwriting it; returns the bytes received.</summary>
        public long GetFile(string remotePath, string localPath)
        {
            SftpClient c = Session();
            long length = c.GetAttributes(remotePath).Size;
            long received = 0;
            _lastPercentage = -1;
            using (var output = File.Create(localPath))
            {
                c.DownloadFile(remotePath, output, got => { received = (long)got; Progress(received, length); });
                received = output.Length;
            }
            Progress(length, length);
            return received;
        }

        public void DeleteFile(string remotePath)
        {
            Session().DeleteFile(remotePath);
        }

        /// <summary>Last write time of a remote file, in local time.</summary>
        public DateTime GetFileDateTime(string remotePath)
        {
            return Session().GetLastWriteTime(remotePath);
        }

        public void Dispose()
        {
            CloseClient();
            _host = null;
        }

        private SftpClient Session()
        {
            if (_client == null || !_client.IsConnected)
                throw new InvalidOperationException("Not logged in.");
            return _client;
        }

        // SSH.NET reports from several threads, not always in order: only a higher percentage is passed on.
        private void Progress(long done, long total)
        {
            double percentage = total > 0 ? Math.Min(100.0, done * 100.0 / total) : 100.0;
            lock (this)
            {
                if (percentage <= _lastPercentage) return;
                _lastPercentage = percentage;
                TransferProgressChanged?.Invoke(this, new SftpTransferProgressChangedEventArgs(percentage));
            }
        }

        private void CloseClient()
        {
            if (_client == null) return;
            try { if (_client.IsConnected) _client.Disconnect(); } catch (Exception) { }
            _client.Dispose();
            _client = null;
        }
    }
}
