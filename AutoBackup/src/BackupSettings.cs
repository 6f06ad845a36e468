/*
 * Holds the backup options as plain settable properties behind IBackup; frmConfiguration loads,
 * edits and saves one instance.
 */
using System.Collections.Generic;
using CAP.PresentationModel.Interfaces.Backup;

namespace AutoBackup
{
    /// <summary>The backup settings (the Backup part of AutoBackup.xml).</summary>
    public class BackupSettings : IBackup
    {
        /// <summary>
        /// Starts as an empty list, so the form's ToArray call works before anything is loaded.
        /// </summary>
        public List<string> lstFiles { get; set; } = new List<string>();
        public bool Zip { get; set; }
        public bool Offsite { get; set; }
        public bool Onsite { get; set; }
        public string OnSiteDirectory { get; set; } = "";
        public string Password { get; set; } = "";
        public bool Reports { get; set; }
    }
}
