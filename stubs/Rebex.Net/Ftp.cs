// Stand-in for Rebex FTP (Rebex.Net.Ftp): a real FTP client that hands on to FluentFTP.
// Only the members that NORMENIA calls (Ftp.vb SendFile_FTP). Written from the callers in NORMENIA.
using System;
using System.IO;
using FluentFTP;

namespace Rebex.Net
{
    /// <summary>How the FTP control connection is secured. The code only asks for none.</summary>
    public enum SslMode
    {
        None = 0,
    }

    public class FtpTransferProgressChangedEventArgs : EventArgs
    {
        public FtpTransferProgressChangedEventArgs(double percentage) { CurrentFileProgressPercentage = percentage; }

        /// <summary>Percentage (0-100) of the current file already sent.</summary>
        public double CurrentFileProgressPercentage { get; }
    }

    /// <summary>FTP client: Connect (checks the server and returns its greeting), Login, PutFile.</summary>
    public class Ftp : IDisposable
    {
        private string _host;
        private int _port;
        private FtpClient _client;

        public event EventHandler<FtpTransferProgressChangedEventArgs> TransferProgressChanged;

        /// <summary>
        /// Opens a control connection to check that an FTP server answers, and returns its greeting.
        /// FluentFTP logs in as part of its own connect, so the session itself is opened by Login.
        /// </summary>
        public string Connect(string serverName, int serverPort, SslMode security)
        {
            _client?.Dispose();
            _client = null;
            string greeting = ServerGreeting.Read(serverName, serverPort, line => line.Length >= 4 && char.IsDigit(line[0]) && line[3] == ' ');
            if (!greeting.StartsWith("2"))
                throw new IOException("FTP server refused the connection: " + greeting);
            _host = serverName;
            _port = serverPort;
            return greeting;
        }

        /// <summary>Opens the FTP session with these credentials; returns the server's last reply.</summary>
        public string Login(string userName, string password)
        {
            if (_host == null)
                throw new InvalidOperationException("Not connected.");
            var client = new FtpClient(_host, userName, password, _port);
            client.Config.EncryptionMode = FtpEncryptionMode.None;
            client.Connect();
            _client = client;
            return client.LastReply.Message;
        }

        /// <summary>Uploads a local file to the remote path, overwriting it; returns the bytes sent.</summary>
        public long PutFile(string localPath, string remotePath)
        {
            if (_client == null || !_client.IsConnected)
                throw new InvalidOperationException("Not logged in.");
            long length = new FileInfo(localPath).Length;
            FtpStatus status = _client.UploadFile(localPath, remotePath, FtpRemoteExists.Overwrite, false, FtpVerify.None,
                p => TransferProgressChanged?.Invoke(this, new FtpTransferProgressChangedEventArgs(Math.Max(0, p.Progress))));
            if (status == FtpStatus.Failed)
                throw new IOException("FTP upload failed: " + remotePath + " (" + _client.LastReply.Message + ")");
            TransferProgressChanged?.Invoke(this, new FtpTransferProgressChangedEventArgs(100));
            return length;
        }

        public void Dispose()
        {
            if (_client != null)
            {
                try { if (_client.IsConnected) _client.Disconnect(); } catch (Exception) { }
                _client.Dispose();
                _client = null;
            }
            _host = null;
        }
    }
}
