/*
 * Shows a dialog that edits the backup and FTP/SFTP settings and the weekly run window of the
 * AutoBackup schedule. The constructor lays out the controls, then LoadSettings fills them from
 * the backup and ftp objects and the loaded schedule. Save works in reverse: it parses the three
 * times, copies the controls into the same two objects, writes them, then updates the schedule.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using CAP.PresentationModel.Interfaces.Backup;
using CAP.PresentationModel.Interfaces.Utilities;

namespace AutoBackup
{
    /// <summary>
    /// Edits the FTP and backup settings (AutoBackup.xml) and the "AutoBackup" schedule
    /// (AutoScheduler.xml); Save writes both files and closes the dialog.
    /// </summary>
    public class frmConfiguration : Form
    {
        private const string TaskName = "AutoBackup";
        /// <summary>
        /// Each row holds a label and then a control; AutoScroll lets rows beyond the window height
        /// scroll.
        /// </summary>
        private readonly TableLayoutPanel grid = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };
        internal readonly TextBox txtServer = new TextBox(), txtUserName = new TextBox(), txtPassword = new TextBox { UseSystemPasswordChar = true },
            txtDirectory = new TextBox(), txtFolders = new TextBox { Multiline = true, Height = 60, ScrollBars = ScrollBars.Vertical },
            txtZipPassword = new TextBox { UseSystemPasswordChar = true }, txtOnSiteDirectory = new TextBox(),
            txtStartTime = new TextBox(), txtEndTime = new TextBox(), txtInterval = new TextBox();
        /// <summary>
        /// NumericUpDown rejects values outside these bounds, so LoadSettings clamps the stored
        /// port first.
        /// </summary>
        internal readonly NumericUpDown numPort = new NumericUpDown { Minimum = 1, Maximum = 65535 };
        internal readonly ComboBox cboProtocol = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        internal readonly CheckBox chkZip = new CheckBox { Text = "Zip", AutoSize = true }, chkOnsite = new CheckBox { Text = "Onsite", AutoSize = true },
            chkOffsite = new CheckBox { Text = "Offsite (FTP/SFTP)", AutoSize = true };
        /// <summary>
        /// Keys are full DayOfWeek names, Sunday through Saturday, matching the schedule's
        /// DaysofWeek keys; each box shows three letters, e.g. Monday shows Mon.
        /// </summary>
        internal readonly Dictionary<string, CheckBox> chkDays = Enum.GetNames(typeof(DayOfWeek)).ToDictionary(d => d, d => new CheckBox { Text = d.Substring(0, 3), Width = 50 });
        /// <summary>
        /// Save refills these same objects, so properties with no control, such as Reports, keep
        /// whatever they held.
        /// </summary>
        private readonly BackupSettings backup = new BackupSettings();
        private readonly MockFTPSettings ftp = new MockFTPSettings();
        internal readonly Button btnSave = new Button { Text = "Save" }, btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };

        public frmConfiguration()
        {
            Text = "AutoBackup Configuration";
            Width = 480;
            Height = 560;
            // The items must exist before LoadSettings sets SelectedItem, or the selection would
            // not take.
            cboProtocol.Items.AddRange(new object[] { "FTP", "SFTP" });
            var days = new FlowLayoutPanel { AutoSize = true };
            days.Controls.AddRange(chkDays.Values.ToArray());
            var buttons = new FlowLayoutPanel { AutoSize = true };
            buttons.Controls.AddRange(new Control[] { btnSave, btnCancel });
            Add("FTP server", txtServer); Add("User", txtUserName); Add("Password", txtPassword); Add("Port", numPort);
            Add("Directory", txtDirectory); Add("Protocol", cboProtocol);
            Add("Folders (one a line)", txtFolders); Add("", chkZip); Add("Zip password", txtZipPassword);
            Add("", chkOffsite); Add("", chkOnsite); Add("Onsite folder", txtOnSiteDirectory);
            Add("Days", days); Add("Start (hh:mm)", txtStartTime); Add("End (hh:mm)", txtEndTime); Add("Interval (d.hh:mm)", txtInterval);
            Add("", buttons);
            Controls.Add(grid);
            AcceptButton = btnSave;
            CancelButton = btnCancel;
            // When Save returns false, the dialog stays open so the times can be corrected.
            btnSave.Click += (s, e) => { if (Save()) { DialogResult = DialogResult.OK; Close(); } };
            LoadSettings();
        }

        /// <summary>
        /// Panels and check boxes keep their own size; other controls are set 280 pixels wide.
        /// </summary>
        private void Add(string label, Control control)
        {
            if (!(control is FlowLayoutPanel) && !(control is CheckBox)) control.Width = 280;
            grid.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
            grid.Controls.Add(control);
        }

        private void LoadSettings()
        {
            IBackup backupSettings = backup;
            new AutoBackupController.LoadBackupSettings(ref backupSettings);
            IFTPSettings ftpSettings = ftp;
            // The FTP loader may change this, and the result picks FTP or SFTP in the combo box.
            bool isFtp = true;
            new AutoBackupController.LoadFTPSettings(ref ftpSettings, ref isFtp);
            var schedule = AutoBackupController.ScheduleSettings.Load(TaskName);

            txtServer.Text = ftp.Server; txtUserName.Text = ftp.UserName; txtPassword.Text = ftp.Password;
            // For example, a stored 0 shows as 1 and 70000 as 65535.
            numPort.Value = Math.Max(1, Math.Min(65535, ftp.Port)); txtDirectory.Text = ftp.Directory;
            cboProtocol.SelectedItem = isFtp ? "FTP" : "SFTP";
            txtFolders.Lines = backup.lstFiles.ToArray(); chkZip.Checked = backup.Zip; txtZipPassword.Text = backup.Password;
            chkOffsite.Checked = backup.Offsite; chkOnsite.Checked = backup.Onsite; txtOnSiteDirectory.Text = backup.OnSiteDirectory;
            foreach (var day in chkDays)
                day.Value.Checked = schedule.DaysofWeek.TryGetValue(day.Key, out bool on) && on;
            txtStartTime.Text = schedule.StartTime.ToString(@"hh\:mm", CultureInfo.InvariantCulture);
            txtEndTime.Text = schedule.EndTime.ToString(@"hh\:mm", CultureInfo.InvariantCulture);
            // For example, one day and two hours shows as 1.02:00, a form that Save's TryParse
            // reads back.
            txtInterval.Text = schedule.Interval.ToString(@"d\.hh\:mm", CultureInfo.InvariantCulture);
        }

        /// <summary>Writes the settings; false (and a message) when a time can't be read.</summary>
        internal bool Save()
        {
            // The checks short-circuit, and nothing is written unless all three parse.
            if (!TimeSpan.TryParse(txtStartTime.Text, CultureInfo.InvariantCulture, out TimeSpan start)
                || !TimeSpan.TryParse(txtEndTime.Text, CultureInfo.InvariantCulture, out TimeSpan end)
                || !TimeSpan.TryParse(txtInterval.Text, CultureInfo.InvariantCulture, out TimeSpan interval))
            {
                MessageBox.Show(this, "Start, End and Interval must be times such as 01:30 and 1.00:00.", Text);
                return false;
            }
            // Server and directory are trimmed; the user name and password are kept as typed.
            ftp.Server = txtServer.Text.Trim(); ftp.UserName = txtUserName.Text; ftp.Password = txtPassword.Text; ftp.Port = (int)numPort.Value;
            ftp.Directory = txtDirectory.Text.Trim(); ftp.Protocol = (string)cboProtocol.SelectedItem ?? "FTP";
            // For example, the lines " C:\Data " and "" become the single entry C:\Data.
            backup.lstFiles = txtFolders.Lines.Select(l => l.Trim()).Where(l => l.Length > 0).ToList(); backup.Zip = chkZip.Checked;
            backup.Password = txtZipPassword.Text; backup.Offsite = chkOffsite.Checked; backup.Onsite = chkOnsite.Checked;
            backup.OnSiteDirectory = txtOnSiteDirectory.Text.Trim();
            AutoBackupController.SettingsFiles.SaveSettings(backup, ftp);

            // The schedule is reloaded so fields the form doesn't edit are kept; only the times
            // and days are replaced.
            var schedule = AutoBackupController.ScheduleSettings.Load(TaskName);
            schedule.StartTime = start;
            schedule.EndTime = end;
            schedule.Interval = interval;
            // Unchecked days are stored as false.
            foreach (var day in chkDays) schedule.DaysofWeek[day.Key] = day.Value.Checked;
            schedule.Save();
            return true;
        }
    }
}
