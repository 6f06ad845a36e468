namespace AutoBackup
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmAutoCAPFTP : global::System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAutoCAPFTP));
            this.niCAPBackup = new System.Windows.Forms.NotifyIcon(this.components);
            this.cmsSysTray = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ConfigurationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CloseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tmrAutoDailyReport = new System.Windows.Forms.Timer(this.components);
            this.cmsSysTray.SuspendLayout();
            this.SuspendLayout();
            // 
            // niCAPBackup
            // 
            this.niCAPBackup.ContextMenuStrip = this.cmsSysTray;
            this.niCAPBackup.Icon = (System.Drawing.Icon)resources.GetObject("niCAPBackup.Icon");
            this.niCAPBackup.Text = "CAP Backup";
            this.niCAPBackup.Visible = true;
            // 
            // cmsSysTray
            // 
            this.cmsSysTray.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ConfigurationToolStripMenuItem,
            this.CloseToolStripMenuItem});
            this.cmsSysTray.Name = "cmsSysTray";
            this.cmsSysTray.Size = new System.Drawing.Size(149, 48);
            // 
            // ConfigurationToolStripMenuItem
            // 
            this.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem";
            this.ConfigurationToolStripMenuItem.Size = new System.Drawing.Size(148, 22);
            this.ConfigurationToolStripMenuItem.Text = "Configuration";
            // 
            // CloseToolStripMenuItem
            // 
            this.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
            this.CloseToolStripMenuItem.Size = new System.Drawing.Size(148, 22);
            this.CloseToolStripMenuItem.Text = "Close";
            // 
            // tmrAutoDailyReport
            // 
            this.tmrAutoDailyReport.Enabled = true;
            this.tmrAutoDailyReport.Interval = 60000;
            // 
            // frmAutoCAPFTP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 262);
            this.Name = "frmAutoCAPFTP";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "AutoCAPFTP";
            this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
            this.cmsSysTray.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        internal virtual System.Windows.Forms.NotifyIcon niCAPBackup
        {
            get
            {
                return _niCAPBackup;
            }
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _niCAPBackup = value;
            }
        }
        [global::System.Diagnostics.DebuggerBrowsable(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("niCAPBackup")]
        private global::System.Windows.Forms.NotifyIcon _niCAPBackup;

        internal virtual global::System.Windows.Forms.ContextMenuStrip cmsSysTray
        {
            get
            {
                return _cmsSysTray;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.ComponentModel.CancelEventHandler value2 = new global::System.ComponentModel.CancelEventHandler(cmsSysTray_Opening);
                var value1 = _cmsSysTray;
                if (value1 != null)
                {
                    value1.Opening -= value2;
                }
                _cmsSysTray = value;
                value1 = _cmsSysTray;
                if (value1 != null)
                {
                    value1.Opening += value2;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem ConfigurationToolStripMenuItem
        {
            get
            {
                return _ConfigurationToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(ConfigurationToolStripMenuItem_Click);
                var value1 = _ConfigurationToolStripMenuItem;
                if (value1 != null)
                {
                    value1.Click -= value2;
                }
                _ConfigurationToolStripMenuItem = value;
                value1 = _ConfigurationToolStripMenuItem;
                if (value1 != null)
                {
                    value1.Click += value2;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem CloseToolStripMenuItem
        {
            get
            {
                return _CloseToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(CloseToolStripMenuItem_Click);
                var value1 = _CloseToolStripMenuItem;
                if (value1 != null)
                {
                    value1.Click -= value2;
                }
                _CloseToolStripMenuItem = value;
                value1 = _CloseToolStripMenuItem;
                if (value1 != null)
                {
                    value1.Click += value2;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Timer tmrAutoDailyReport
        {
            get
            {
                return _tmrAutoDailyReport;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler value2 = new global::System.EventHandler(tmrAutoDailyReport_Tick);
                var value1 = _tmrAutoDailyReport;
                if (value1 != null)
                {
                    value1.Tick -= value2;
                }
                _tmrAutoDailyReport = value;
                value1 = _tmrAutoDailyReport;
                if (value1 != null)
                {
                    value1.Tick += value2;
                }
            }
        }

        [global::System.Diagnostics.DebuggerBrowsable(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("cmsSysTray")]
        private global::System.Windows.Forms.ContextMenuStrip _cmsSysTray;

        [global::System.Diagnostics.DebuggerBrowsable(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("ConfigurationToolStripMenuItem")]
        private global::System.Windows.Forms.ToolStripMenuItem _ConfigurationToolStripMenuItem;

        [global::System.Diagnostics.DebuggerBrowsable(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("CloseToolStripMenuItem")]
        private global::System.Windows.Forms.ToolStripMenuItem _CloseToolStripMenuItem;

        [global::System.Diagnostics.DebuggerBrowsable(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        [global::System.Runtime.CompilerServices.AccessedThroughProperty("tmrAutoDailyReport")]
        private global::System.Windows.Forms.Timer _tmrAutoDailyReport;
    }
}
