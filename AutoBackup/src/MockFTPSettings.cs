/*
 * Holds FTP or SFTP connection settings behind IFTPSettings, with defaults of port 21, directory
 * "/" and protocol FTP until loaded values replace them.
 */
using CAP.PresentationModel.Interfaces.Utilities;

namespace AutoBackup
{
    /// <summary>The FTP/SFTP settings (the FTP part of AutoBackup.xml).</summary>
    public class MockFTPSettings : IFTPSettings
    {
        public string Server { get; set; } = "";
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public int Port { get; set; } = 21;
        public string Directory { get; set; } = "/";
        public string Protocol { get; set; } = "FTP";
        public string Message { get; set; }
    }
}
