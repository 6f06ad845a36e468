/*
 * Runs as a hidden tray form whose designer-enabled timer ticks every 60000 ms. Each tick asks
 * AutoBackupController whether the "AutoBackup" schedule is due and, if so, loads backup and FTP
 * settings and hands them to BackupFiles. The tray menu either opens the configuration dialog or
 * ends the application.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using CAP.PresentationModel.Interfaces.Backup;
using CAP.PresentationModel.Interfaces.Utilities;

namespace AutoBackup
{
    public partial class frmAutoCAPFTP : System.Windows.Forms.Form

    {
        public frmAutoCAPFTP()
        {
            Load += new EventHandler(frmAutoCAPFTP_Load);
            InitializeComponent();
        }

        private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Hiding the icon first takes it out of the notification area before the process ends.
            niCAPBackup.Visible = false;
            ProjectData.EndApp();
        }

        private void ConfigurationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Pausing the timer keeps a scheduled backup from starting while settings are being
            // edited; it resumes once the modal dialog closes.
            this.tmrAutoDailyReport.Stop();

            using (var frmConfig = new frmConfiguration())
            {
                frmConfig.ShowDialog(this);
            }

            this.tmrAutoDailyReport.Start();
        }

        private void frmAutoCAPFTP_Load(object sender, EventArgs e)
        {
        }

        private void cmsSysTray_Opening(object sender, CancelEventArgs e)
        {
           

        }

        private void tmrAutoDailyReport_Tick(object sender, EventArgs e)
        {
            if (AutoBackupController.CheckSchedule.CheckSchedule("AutoBackup"))

            {
                var oFTPSettings = new MockFTPSettings();

                BackupSettings oBackupSettings = new BackupSettings();

                IBackup backupSettings = oBackupSettings;
                // The loader fills the settings through ref, so they are cast back to
                // BackupSettings; this cast throws if the loader replaced the object with another
                // IBackup type.
                new AutoBackupController.LoadBackupSettings(ref backupSettings);
                oBackupSettings = (BackupSettings)backupSettings;

                IFTPSettings ftpSettings = oFTPSettings;
                bool ftpOption = false;
                // ftpOption starts false and is passed by ref so the loader can set it before it
                // reaches BackupFiles.
                new AutoBackupController.LoadFTPSettings(ref ftpSettings, ref ftpOption);
                oFTPSettings = (MockFTPSettings)ftpSettings;

                new AutoBackupController.BackupFiles(oBackupSettings, oFTPSettings, ftpOption);

                

            }
        }


    }



}
