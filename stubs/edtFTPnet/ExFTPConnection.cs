// Stand-in for the commercial FTP component edtFTPnet/PRO, which is not served: only the members
// that 015's export calls, handed on to FluentFTP. The component's licence stays in force: the
// stand-in knows no valid key, so Connect() refuses with FTPException before any connection is
// made, whatever LicenseOwner and LicenseKey hold. Only a test's own call may set
// ConnectWithoutLicenceForTests, so that the upload path behind the check stays tested.
// Every command and its answer are logged to FTPConnection.LogFile at LogLevel.All.
using System;
using System.IO;
using FluentFTP;

namespace EnterpriseDT.Util.Debug
{
    public enum LogLevel
    {
        Off,
        Error,
        Warning,
        Information,
        Debug,
        All
    }
}

namespace EnterpriseDT.Net.Ftp
{
    using EnterpriseDT.Util.Debug;

    public class FTPConnection
    {
        public static LogLevel LogLevel { get; set; } = LogLevel.Off;
        public static string LogFile { get; set; }

        internal static void Log(string message)
        {
            if (LogLevel != LogLevel.Off && !string.IsNullOrEmpty(LogFile))
                File.AppendAllText(LogFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + message + Environment.NewLine);
        }
    }

    public class FTPException : Exception
    {
        public FTPException(string message) : base(message) { }
    }

    public class ExFTPConnection : IDisposable
    {
        private FtpClient client;

        /// <summary>Set by a test's own call only; no run of the program sets it.</summary>
        public static bool ConnectWithoutLicenceForTests { get; set; }

        public string LicenseOwner { get; set; }
        public string LicenseKey { get; set; }
        public string ServerAddress { get; set; }
        public int ServerPort { get; set; } = 21;
        public string UserName { get; set; }
        public string Password { get; set; }

        public bool IsConnected => client != null && client.IsConnected;

        public void Connect()
        {
            if (!ConnectWithoutLicenceForTests)
                throw new FTPException("The licence is not valid (owner '" + LicenseOwner + "'): the connection is refused");
            client = new FtpClient(ServerAddress, ServerPort, UserName, Password);
            client.OnLogEvent = (level, text) => FTPConnection.Log(text);
            FTPConnection.Log("Connecting to " + ServerAddress + ":" + ServerPort + " as " + UserName);
            client.Connect();
        }

        public void UploadFile(string localPath, string remoteFile)
        {
            if (!IsConnected) throw new InvalidOperationException("Not connected");
            FtpStatus status = client.UploadFile(localPath, remoteFile, FtpRemoteExists.Overwrite);
            FTPConnection.Log("Uploaded " + localPath + " as " + remoteFile + ": " + status);
            if (status == FtpStatus.Failed) throw new IOException("Upload of " + localPath + " failed");
        }

        public void Close()
        {
            client?.Disconnect();
        }

        public void Dispose()
        {
            client?.Dispose();
            client = null;
        }
    }
}
