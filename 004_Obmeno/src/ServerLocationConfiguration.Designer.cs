namespace Obmeno
{
    public partial class ServerLocationConfiguration : global::System.Windows.Forms.UserControl
    {
        protected global::Krypton.Toolkit.KryptonTextBox txtLocationDomain;

        protected global::Krypton.Toolkit.KryptonLabel KryptonLabel7;
        internal global::Krypton.Toolkit.KryptonWrapLabel KryptonWrapLabel2;
        internal global::Krypton.Toolkit.KryptonTextBox txtRootPath;
        protected global::Krypton.Toolkit.KryptonTextBox txtLocationSubDir;
        internal global::Krypton.Toolkit.KryptonLabel Label6;
        private global::Krypton.Toolkit.KryptonButton _cmdMountTest;

        protected global::Krypton.Toolkit.KryptonButton cmdMountTest
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _cmdMountTest;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_cmdMountTest != null)
                    _cmdMountTest.Click -= cmdMountTest_ClickAsync;
                _cmdMountTest = value;
                if (_cmdMountTest != null)
                    _cmdMountTest.Click += cmdMountTest_ClickAsync;
            }
        }

        protected global::Krypton.Toolkit.KryptonTextBox txtLocationUserName;
        protected global::Krypton.Toolkit.KryptonTextBox txtLocationPassword;
        protected global::Krypton.Toolkit.KryptonLabel Label24;
        protected global::Krypton.Toolkit.KryptonLabel Label25;
        internal global::Krypton.Toolkit.KryptonWrapLabel Label23;
        internal global::Krypton.Toolkit.KryptonLabel Label21;
        private global::Krypton.Toolkit.ButtonSpecAny _btnRemoteBrowse;

        internal global::Krypton.Toolkit.ButtonSpecAny btnRemoteBrowse
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnRemoteBrowse;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnRemoteBrowse != null)
                    _btnRemoteBrowse.Click -= btnRemoteBrowse_Click;
                _btnRemoteBrowse = value;
                if (_btnRemoteBrowse != null)
                    _btnRemoteBrowse.Click += btnRemoteBrowse_Click;
            }
        }

        private global::System.Windows.Forms.ContextMenuStrip _cmsPath;

        internal global::System.Windows.Forms.ContextMenuStrip cmsPath
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _cmsPath;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_cmsPath != null)
                    _cmsPath.Opening -= cmsPath_Opening;
                _cmsPath = value;
                if (_cmsPath != null)
                    _cmsPath.Opening += cmsPath_Opening;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _AddMachineNameToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem AddMachineNameToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _AddMachineNameToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AddMachineNameToolStripMenuItem != null)
                    _AddMachineNameToolStripMenuItem.Click -= AddMachineNameToolStripMenuItem_Click;
                _AddMachineNameToolStripMenuItem = value;
                if (_AddMachineNameToolStripMenuItem != null)
                    _AddMachineNameToolStripMenuItem.Click += AddMachineNameToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _AddVMMachineToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem AddVMMachineToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _AddVMMachineToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AddVMMachineToolStripMenuItem != null)
                    _AddVMMachineToolStripMenuItem.Click -= AddMachineToolStripMenuItem_Click;
                _AddVMMachineToolStripMenuItem = value;
                if (_AddVMMachineToolStripMenuItem != null)
                    _AddVMMachineToolStripMenuItem.Click += AddMachineToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _AddPathSeparatorToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem AddPathSeparatorToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _AddPathSeparatorToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AddPathSeparatorToolStripMenuItem != null)
                    _AddPathSeparatorToolStripMenuItem.Click -= AddPathSeparatorToolStripMenuItem_Click;
                _AddPathSeparatorToolStripMenuItem = value;
                if (_AddPathSeparatorToolStripMenuItem != null)
                    _AddPathSeparatorToolStripMenuItem.Click += AddPathSeparatorToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _AddJobNameToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem AddJobNameToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _AddJobNameToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AddJobNameToolStripMenuItem != null)
                    _AddJobNameToolStripMenuItem.Click -= AddJobNameToolStripMenuItem_Click;
                _AddJobNameToolStripMenuItem = value;
                if (_AddJobNameToolStripMenuItem != null)
                    _AddJobNameToolStripMenuItem.Click += AddJobNameToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _AddGroupNameToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem AddGroupNameToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _AddGroupNameToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_AddGroupNameToolStripMenuItem != null)
                    _AddGroupNameToolStripMenuItem.Click -= AddGroupNameToolStripMenuItemToolStripMenuItem_Click;
                _AddGroupNameToolStripMenuItem = value;
                if (_AddGroupNameToolStripMenuItem != null)
                    _AddGroupNameToolStripMenuItem.Click += AddGroupNameToolStripMenuItemToolStripMenuItem_Click;
            }
        }

        internal global::System.Windows.Forms.ToolStripMenuItem AddDateToolStripMenuItem;
        private global::System.Windows.Forms.ToolStripMenuItem _YearToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem YearToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _YearToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_YearToolStripMenuItem != null)
                    _YearToolStripMenuItem.Click -= YearToolStripMenuItem_Click;
                _YearToolStripMenuItem = value;
                if (_YearToolStripMenuItem != null)
                    _YearToolStripMenuItem.Click += YearToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _MonthToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem MonthToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _MonthToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_MonthToolStripMenuItem != null)
                    _MonthToolStripMenuItem.Click -= MonthToolStripMenuItem_Click;
                _MonthToolStripMenuItem = value;
                if (_MonthToolStripMenuItem != null)
                    _MonthToolStripMenuItem.Click += MonthToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _DayToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem DayToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _DayToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_DayToolStripMenuItem != null)
                    _DayToolStripMenuItem.Click -= DayToolStripMenuItem_Click;
                _DayToolStripMenuItem = value;
                if (_DayToolStripMenuItem != null)
                    _DayToolStripMenuItem.Click += DayToolStripMenuItem_Click;
            }
        }

        internal global::System.Windows.Forms.ToolStripMenuItem DayOfWeekToolStripMenuItem;
        private global::System.Windows.Forms.ToolStripMenuItem _DayOfWeekToolStripMenuItem1;

        internal global::System.Windows.Forms.ToolStripMenuItem DayOfWeekToolStripMenuItem1
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _DayOfWeekToolStripMenuItem1;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_DayOfWeekToolStripMenuItem1 != null)
                    _DayOfWeekToolStripMenuItem1.Click -= DayOfWeekToolStripMenuItem1_Click;
                _DayOfWeekToolStripMenuItem1 = value;
                if (_DayOfWeekToolStripMenuItem1 != null)
                    _DayOfWeekToolStripMenuItem1.Click += DayOfWeekToolStripMenuItem1_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _DayOfYearToolStripMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem DayOfYearToolStripMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _DayOfYearToolStripMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_DayOfYearToolStripMenuItem != null)
                    _DayOfYearToolStripMenuItem.Click -= DayOfYearToolStripMenuItem_Click;
                _DayOfYearToolStripMenuItem = value;
                if (_DayOfYearToolStripMenuItem != null)
                    _DayOfYearToolStripMenuItem.Click += DayOfYearToolStripMenuItem_Click;
            }
        }

        private global::System.Windows.Forms.ToolStripMenuItem _CustomDateMenuItem;

        internal global::System.Windows.Forms.ToolStripMenuItem CustomDateMenuItem
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _CustomDateMenuItem;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_CustomDateMenuItem != null)
                    _CustomDateMenuItem.Click -= CustomDateMenuItem_Click;
                _CustomDateMenuItem = value;
                if (_CustomDateMenuItem != null)
                    _CustomDateMenuItem.Click += CustomDateMenuItem_Click;
            }
        }

        internal global::System.Windows.Forms.ContextMenuStrip cmsLocations;
        private global::Krypton.Toolkit.ButtonSpecAny _btnPresets;

        internal global::Krypton.Toolkit.ButtonSpecAny btnPresets
        {
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnPresets;
            }

            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnPresets != null)
                    _btnPresets.Click -= btnRemoreBrowse_ClickAsync;
                _btnPresets = value;
                if (_btnPresets != null)
                    _btnPresets.Click += btnRemoreBrowse_ClickAsync;
            }
        }

        internal global::System.Windows.Forms.ToolStripMenuItem SavedLocationsToolStripMenuItem;
        internal global::System.Windows.Forms.ToolStripMenuItem PreviouslyUsedToolStripMenuItem;
        internal global::System.Windows.Forms.ToolStripMenuItem HypervisorMountsToolStripMenuItem;

        private global::System.ComponentModel.IContainer components = null;

        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new global::System.ComponentModel.Container();
            var resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ServerLocationConfiguration));
            this.txtLocationDomain = new global::Krypton.Toolkit.KryptonTextBox();
            this.KryptonLabel7 = new global::Krypton.Toolkit.KryptonLabel();
            this.KryptonWrapLabel2 = new global::Krypton.Toolkit.KryptonWrapLabel();
            this.txtRootPath = new global::Krypton.Toolkit.KryptonTextBox();
            this._btnRemoteBrowse = new global::Krypton.Toolkit.ButtonSpecAny();
            this._btnPresets = new global::Krypton.Toolkit.ButtonSpecAny();
            this.txtLocationSubDir = new global::Krypton.Toolkit.KryptonTextBox();
            this._cmsPath = new global::System.Windows.Forms.ContextMenuStrip(this.components);
            this._AddMachineNameToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._AddVMMachineToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._AddPathSeparatorToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._AddJobNameToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._AddGroupNameToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this.AddDateToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._YearToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._MonthToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._DayToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this.DayOfWeekToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._DayOfWeekToolStripMenuItem1 = new global::System.Windows.Forms.ToolStripMenuItem();
            this._DayOfYearToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._CustomDateMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this.Label6 = new global::Krypton.Toolkit.KryptonLabel();
            this._cmdMountTest = new global::Krypton.Toolkit.KryptonButton();
            this.txtLocationUserName = new global::Krypton.Toolkit.KryptonTextBox();
            this.txtLocationPassword = new global::Krypton.Toolkit.KryptonTextBox();
            this.Label24 = new global::Krypton.Toolkit.KryptonLabel();
            this.Label25 = new global::Krypton.Toolkit.KryptonLabel();
            this.Label23 = new global::Krypton.Toolkit.KryptonWrapLabel();
            this.Label21 = new global::Krypton.Toolkit.KryptonLabel();
            this.cmsLocations = new global::System.Windows.Forms.ContextMenuStrip(this.components);
            this.SavedLocationsToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this.PreviouslyUsedToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this.HypervisorMountsToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
            this._cmsPath.SuspendLayout();
            this.cmsLocations.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtLocationDomain
            // 
            this.txtLocationDomain.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.txtLocationDomain.Location = new global::System.Drawing.Point(99, 240);
            this.txtLocationDomain.Name = "txtLocationDomain";
            this.txtLocationDomain.Size = new global::System.Drawing.Size(403, 23);
            this.txtLocationDomain.TabIndex = 2;
            // 
            // KryptonLabel7
            // 
            this.KryptonLabel7.LabelStyle = global::Krypton.Toolkit.LabelStyle.BoldControl;
            this.KryptonLabel7.Location = new global::System.Drawing.Point(0, 241);
            this.KryptonLabel7.Name = "KryptonLabel7";
            this.KryptonLabel7.Size = new global::System.Drawing.Size(56, 20);
            this.KryptonLabel7.TabIndex = 96;
            this.KryptonLabel7.Values.Text = "Domain";
            // 
            // KryptonWrapLabel2
            // 
            this.KryptonWrapLabel2.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.KryptonWrapLabel2.AutoSize = false;
            this.KryptonWrapLabel2.Font = new global::System.Drawing.Font("Segoe UI", 9f, global::System.Drawing.FontStyle.Italic);
            this.KryptonWrapLabel2.ForeColor = global::System.Drawing.Color.FromArgb(30, 57, 91);
            this.KryptonWrapLabel2.LabelStyle = global::Krypton.Toolkit.LabelStyle.ItalicControl;
            this.KryptonWrapLabel2.Location = new global::System.Drawing.Point(99, 204);
            this.KryptonWrapLabel2.Name = "KryptonWrapLabel2";
            this.KryptonWrapLabel2.Size = new global::System.Drawing.Size(476, 26);
            this.KryptonWrapLabel2.Text = "Right click in the box above for Location Append options.";
            // 
            // txtRootPath
            // 
            this.txtRootPath.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.txtRootPath.ButtonSpecs.AddRange(new global::Krypton.Toolkit.ButtonSpecAny[] { this._btnRemoteBrowse, this._btnPresets });
            this.txtRootPath.Location = new global::System.Drawing.Point(99, 3);
            this.txtRootPath.Name = "txtRootPath";
            this.txtRootPath.Size = new global::System.Drawing.Size(503, 26);
            this.txtRootPath.TabIndex = 0;
            // 
            // _btnRemoteBrowse
            // 
            this._btnRemoteBrowse.Image = global::Obmeno.Resources.folder_explore;
            this._btnRemoteBrowse.Text = "Browse";
            this._btnRemoteBrowse.UniqueName = "D199FCF3B0A0421AF29EE08966AF4429";
            this._btnRemoteBrowse.Click += this.btnRemoteBrowse_Click;
            // 
            // _btnPresets
            // 
            this._btnPresets.Image = global::Obmeno.Resources.light_bulb;
            this._btnPresets.Text = "Presets";
            this._btnPresets.UniqueName = "7351CCFBED30435B6C9D6313E753B58E";
            this._btnPresets.Click += this.btnRemoreBrowse_ClickAsync;
            // 
            // txtLocationSubDir
            // 
            this.txtLocationSubDir.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.txtLocationSubDir.ContextMenuStrip = this._cmsPath;
            this.txtLocationSubDir.Location = new global::System.Drawing.Point(99, 178);
            this.txtLocationSubDir.Name = "txtLocationSubDir";
            this.txtLocationSubDir.Size = new global::System.Drawing.Size(503, 23);
            this.txtLocationSubDir.TabIndex = 1;
            // 
            // _cmsPath
            // 
            this._cmsPath.Font = new global::System.Drawing.Font("Segoe UI", 9f);
            this._cmsPath.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] { this._AddMachineNameToolStripMenuItem, this._AddVMMachineToolStripMenuItem, this._AddPathSeparatorToolStripMenuItem, this._AddJobNameToolStripMenuItem, this._AddGroupNameToolStripMenuItem, this.AddDateToolStripMenuItem });
            this._cmsPath.Name = "_cmsPath";
            this._cmsPath.Size = new global::System.Drawing.Size(218, 158);
            this._cmsPath.Opening += this.cmsPath_Opening;
            // 
            // _AddMachineNameToolStripMenuItem
            // 
            this._AddMachineNameToolStripMenuItem.Name = "_AddMachineNameToolStripMenuItem";
            this._AddMachineNameToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this._AddMachineNameToolStripMenuItem.Text = "Add Machine Name";
            this._AddMachineNameToolStripMenuItem.Click += this.AddMachineNameToolStripMenuItem_Click;
            // 
            // _AddVMMachineToolStripMenuItem
            // 
            this._AddVMMachineToolStripMenuItem.Name = "_AddVMMachineToolStripMenuItem";
            this._AddVMMachineToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this._AddVMMachineToolStripMenuItem.Text = "Add Virtual Machine Name";
            this._AddVMMachineToolStripMenuItem.Click += this.AddMachineToolStripMenuItem_Click;
            // 
            // _AddPathSeparatorToolStripMenuItem
            // 
            this._AddPathSeparatorToolStripMenuItem.Name = "_AddPathSeparatorToolStripMenuItem";
            this._AddPathSeparatorToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this._AddPathSeparatorToolStripMenuItem.Text = "Add Path Separator";
            this._AddPathSeparatorToolStripMenuItem.Click += this.AddPathSeparatorToolStripMenuItem_Click;
            // 
            // _AddJobNameToolStripMenuItem
            // 
            this._AddJobNameToolStripMenuItem.Name = "_AddJobNameToolStripMenuItem";
            this._AddJobNameToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this._AddJobNameToolStripMenuItem.Text = "Add Job Name";
            this._AddJobNameToolStripMenuItem.Click += this.AddJobNameToolStripMenuItem_Click;
            // 
            // _AddGroupNameToolStripMenuItem
            // 
            this._AddGroupNameToolStripMenuItem.Name = "_AddGroupNameToolStripMenuItem";
            this._AddGroupNameToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this._AddGroupNameToolStripMenuItem.Text = "Add Group Name";
            this._AddGroupNameToolStripMenuItem.Click += this.AddGroupNameToolStripMenuItemToolStripMenuItem_Click;
            // 
            // AddDateToolStripMenuItem
            // 
            this.AddDateToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] { this._YearToolStripMenuItem, this._MonthToolStripMenuItem, this._DayToolStripMenuItem, this.DayOfWeekToolStripMenuItem, this._DayOfWeekToolStripMenuItem1, this._DayOfYearToolStripMenuItem, this._CustomDateMenuItem });
            this.AddDateToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("AddDateToolStripMenuItem.Image");
            this.AddDateToolStripMenuItem.Name = "AddDateToolStripMenuItem";
            this.AddDateToolStripMenuItem.Size = new global::System.Drawing.Size(217, 22);
            this.AddDateToolStripMenuItem.Text = "Add Date";
            // 
            // _YearToolStripMenuItem
            // 
            this._YearToolStripMenuItem.Name = "_YearToolStripMenuItem";
            this._YearToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this._YearToolStripMenuItem.Text = "Year";
            this._YearToolStripMenuItem.Click += this.YearToolStripMenuItem_Click;
            // 
            // _MonthToolStripMenuItem
            // 
            this._MonthToolStripMenuItem.Name = "_MonthToolStripMenuItem";
            this._MonthToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this._MonthToolStripMenuItem.Text = "Month";
            this._MonthToolStripMenuItem.Click += this.MonthToolStripMenuItem_Click;
            // 
            // _DayToolStripMenuItem
            // 
            this._DayToolStripMenuItem.Name = "_DayToolStripMenuItem";
            this._DayToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this._DayToolStripMenuItem.Text = "Day (Name)";
            this._DayToolStripMenuItem.Click += this.DayToolStripMenuItem_Click;
            // 
            // DayOfWeekToolStripMenuItem
            // 
            this.DayOfWeekToolStripMenuItem.Name = "DayOfWeekToolStripMenuItem";
            this.DayOfWeekToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this.DayOfWeekToolStripMenuItem.Text = "Day (Number)";
            // 
            // _DayOfWeekToolStripMenuItem1
            // 
            this._DayOfWeekToolStripMenuItem1.Name = "_DayOfWeekToolStripMenuItem1";
            this._DayOfWeekToolStripMenuItem1.Size = new global::System.Drawing.Size(283, 22);
            this._DayOfWeekToolStripMenuItem1.Text = "Day of Week";
            this._DayOfWeekToolStripMenuItem1.Click += this.DayOfWeekToolStripMenuItem1_Click;
            // 
            // _DayOfYearToolStripMenuItem
            // 
            this._DayOfYearToolStripMenuItem.Name = "_DayOfYearToolStripMenuItem";
            this._DayOfYearToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this._DayOfYearToolStripMenuItem.Text = "Day of Year";
            this._DayOfYearToolStripMenuItem.Click += this.DayOfYearToolStripMenuItem_Click;
            // 
            // _CustomDateMenuItem
            // 
            this._CustomDateMenuItem.Name = "_CustomDateMenuItem";
            this._CustomDateMenuItem.Size = new global::System.Drawing.Size(283, 22);
            this._CustomDateMenuItem.Text = "Custom (%dd-MMM-yyyy hh:mm:ss%)";
            this._CustomDateMenuItem.Click += this.CustomDateMenuItem_Click;
            // 
            // Label6
            // 
            this.Label6.LabelStyle = global::Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label6.Location = new global::System.Drawing.Point(0, 178);
            this.Label6.Name = "Label6";
            this.Label6.Size = new global::System.Drawing.Size(86, 20);
            this.Label6.TabIndex = 94;
            this.Label6.Values.Text = "Sub Location";
            // 
            // _cmdMountTest
            // 
            this._cmdMountTest.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right;
            this._cmdMountTest.Location = new global::System.Drawing.Point(508, 240);
            this._cmdMountTest.Name = "_cmdMountTest";
            this._cmdMountTest.Size = new global::System.Drawing.Size(94, 50);
            this._cmdMountTest.TabIndex = 5;
            this._cmdMountTest.Values.Image = (global::System.Drawing.Image)resources.GetObject("_cmdMountTest.Values.Image");
            this._cmdMountTest.Values.Text = "Test";
            this._cmdMountTest.Click += this.cmdMountTest_ClickAsync;
            // 
            // txtLocationUserName
            // 
            this.txtLocationUserName.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.txtLocationUserName.Location = new global::System.Drawing.Point(99, 269);
            this.txtLocationUserName.Name = "txtLocationUserName";
            this.txtLocationUserName.Size = new global::System.Drawing.Size(403, 23);
            this.txtLocationUserName.TabIndex = 3;
            // 
            // txtLocationPassword
            // 
            this.txtLocationPassword.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.txtLocationPassword.Location = new global::System.Drawing.Point(99, 298);
            this.txtLocationPassword.Name = "txtLocationPassword";
            this.txtLocationPassword.PasswordChar = '●';
            this.txtLocationPassword.Size = new global::System.Drawing.Size(403, 23);
            this.txtLocationPassword.TabIndex = 4;
            this.txtLocationPassword.UseSystemPasswordChar = true;
            // 
            // Label24
            // 
            this.Label24.LabelStyle = global::Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label24.Location = new global::System.Drawing.Point(0, 299);
            this.Label24.Name = "Label24";
            this.Label24.Size = new global::System.Drawing.Size(66, 20);
            this.Label24.TabIndex = 91;
            this.Label24.Values.Text = "Password";
            // 
            // Label25
            // 
            this.Label25.LabelStyle = global::Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label25.Location = new global::System.Drawing.Point(0, 269);
            this.Label25.Name = "Label25";
            this.Label25.Size = new global::System.Drawing.Size(36, 20);
            this.Label25.TabIndex = 89;
            this.Label25.Values.Text = "User";
            // 
            // Label23
            // 
            this.Label23.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
            this.Label23.AutoSize = false;
            this.Label23.Font = new global::System.Drawing.Font("Segoe UI", 9f, global::System.Drawing.FontStyle.Italic);
            this.Label23.ForeColor = global::System.Drawing.Color.FromArgb(30, 57, 91);
            this.Label23.LabelStyle = global::Krypton.Toolkit.LabelStyle.ItalicControl;
            this.Label23.Location = new global::System.Drawing.Point(99, 30);
            this.Label23.Name = "Label23";
            this.Label23.Size = new global::System.Drawing.Size(503, 126);
            this.Label23.Text = resources.GetString("Label23.Text");
            // 
            // Label21
            // 
            this.Label21.LabelStyle = global::Krypton.Toolkit.LabelStyle.BoldControl;
            this.Label21.Location = new global::System.Drawing.Point(0, 3);
            this.Label21.Name = "Label21";
            this.Label21.Size = new global::System.Drawing.Size(68, 20);
            this.Label21.TabIndex = 86;
            this.Label21.Values.Text = "Root Path";
            // 
            // cmsLocations
            // 
            this.cmsLocations.Font = new global::System.Drawing.Font("Segoe UI", 9f);
            this.cmsLocations.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] { this.SavedLocationsToolStripMenuItem, this.PreviouslyUsedToolStripMenuItem, this.HypervisorMountsToolStripMenuItem });
            this.cmsLocations.Name = "cmsLocations";
            this.cmsLocations.Size = new global::System.Drawing.Size(176, 70);
            // 
            // SavedLocationsToolStripMenuItem
            // 
            this.SavedLocationsToolStripMenuItem.Name = "SavedLocationsToolStripMenuItem";
            this.SavedLocationsToolStripMenuItem.Size = new global::System.Drawing.Size(175, 22);
            this.SavedLocationsToolStripMenuItem.Text = "Saved Locations";
            // 
            // PreviouslyUsedToolStripMenuItem
            // 
            this.PreviouslyUsedToolStripMenuItem.Name = "PreviouslyUsedToolStripMenuItem";
            this.PreviouslyUsedToolStripMenuItem.Size = new global::System.Drawing.Size(175, 22);
            this.PreviouslyUsedToolStripMenuItem.Text = "Previously Used";
            // 
            // HypervisorMountsToolStripMenuItem
            // 
            this.HypervisorMountsToolStripMenuItem.Name = "HypervisorMountsToolStripMenuItem";
            this.HypervisorMountsToolStripMenuItem.Size = new global::System.Drawing.Size(175, 22);
            this.HypervisorMountsToolStripMenuItem.Text = "Hypervisor Mounts";
            // 
            // ServerLocationConfiguration
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.txtLocationDomain);
            this.Controls.Add(this.KryptonLabel7);
            this.Controls.Add(this.KryptonWrapLabel2);
            this.Controls.Add(this.txtRootPath);
            this.Controls.Add(this.txtLocationSubDir);
            this.Controls.Add(this.Label6);
            this.Controls.Add(this._cmdMountTest);
            this.Controls.Add(this.txtLocationUserName);
            this.Controls.Add(this.txtLocationPassword);
            this.Controls.Add(this.Label24);
            this.Controls.Add(this.Label25);
            this.Controls.Add(this.Label23);
            this.Controls.Add(this.Label21);
            this.Name = "ServerLocationConfiguration";
            this.Size = new global::System.Drawing.Size(617, 326);
            this._cmsPath.ResumeLayout(false);
            this.cmsLocations.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
