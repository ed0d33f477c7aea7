/*
 * Edits or creates a saved location in a modal dialog. The constructor loads the saved servers
 * and, when given an existing location, fills the location control from it. Changing the location
 * type enables or disables the server-details section, and each server-detail change is pushed
 * into the location control. On OK the entered values are written to SelectedLocation and the form
 * closes with DialogResult.OK, while Cancel closes without touching it.
 */
using System.Windows.Forms;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.Settings;
using Krypton.Toolkit;

namespace Obmeno
{
    public class frmSavedLocationEdit : KryptonForm
    {
        internal LocalLocationConfiguration ucLocation;
        internal System.Windows.Forms.ImageList il32;
        private StandardServerDetails ucServerDetails;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label Label1;
        private KryptonHeader kryptonHeader3;
        private System.Windows.Forms.Panel panel1;
        private KryptonHeader khdrHypervisor;
        private WizardControlBar wizControl;
        private KryptonHeader kryptonHeader4;
        private System.ComponentModel.IContainer components = null;

        public frmSavedLocationEdit(SavedLocation existingLocation)
        {
            this.InitializeComponent();
            
            // Loads the saved servers before any existing location is applied, so the server
            // picker is filled even when creating a new location.
            ucServerDetails.Initialize(ObmenoCoreSettings.Instance.SavedServers);

            // Keeps the reference passed in, so OK writes its edits straight into the caller's
            // object rather than a copy.
            this.SelectedLocation = existingLocation;

            if (existingLocation != null)
            {
                if (existingLocation.IsLocalFileSystem)
                {
                    ucLocation.Populate(existingLocation.RootPath, existingLocation.Domain, existingLocation.Username, existingLocation.Password);
                }
                else
                {
                    if (existingLocation.ValidFromServer != null)
                        ucServerDetails.Initialize(existingLocation.ValidFromServer.AsServerDetails(), ObmenoCoreSettings.Instance.SavedServers); ;

                    ucLocation.Populate(existingLocation.RootPath, existingLocation.Domain, existingLocation.Username, existingLocation.Password);
                    // Runs after Populate so the location control is given the server currently
                    // shown in the server-details control.
                    ucLocation.UpdateServerDetails(ucServerDetails.GetServerDetails());
                }
            }
        }

        public SavedLocation? SelectedLocation { get; set; }

        private void wizControl_OKClicked()
        {
            // A new location gets a fresh Guid string as its Id; an existing one keeps its Id.
            if (SelectedLocation == null)
                SelectedLocation = new SavedLocation { Id = Guid.NewGuid().ToString() };
                
            SelectedLocation.DisplayName = "";
            SelectedLocation.RootPath = ucLocation.RootPath;
            SelectedLocation.Domain = ucLocation.Domain;
            SelectedLocation.Username = ucLocation.UserName;
            SelectedLocation.Password = ucLocation.Password;

            // A local location stores no server; any other location stores a new SavedServer built
            // from the current server-details values.
            if (SelectedLocation.IsLocalFileSystem)
            {
                SelectedLocation.ValidFromServer = null;
            }
            else
            {
                SelectedLocation.ValidFromServer = new SavedServer(ucServerDetails.GetServerDetails()!);
            }

            DialogResult = DialogResult.OK;
            this.Close();
        }

        private void wizControl_CancelClicked()
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void ucLocalLocation_LocationRootChanged()
        {
            // Only the remote-transfer type enables the server details; any other type disables
            // them and marks the header as not required.
            bool remoteTypeSelected = ucLocation.LocationType == AccessibilityTypeEnum.RemoteServerTransfer;

            ucServerDetails.Enabled = remoteTypeSelected;

            if (remoteTypeSelected)
            {
                khdrHypervisor.Values.Description = "Enter Hypervisor details.";
            }
            else
            {
                khdrHypervisor.Values.Description = "Not Required.";
            }

        }

        /// <summary>
        /// Keeps the location control in step with every edit made in the server-details control.
        /// </summary>
        private void ucServerDetails_ServerDetailsChanged()
        {
            ucLocation.UpdateServerDetails(ucServerDetails.GetServerDetails());
        }

        /// <summary>
        /// Answers the file browser's request for CIFS credentials with the domain, user name and
        /// password entered in the location control.
        /// </summary>
        private void ucSSHBrowser_RequestCIFSCredentials(ucFileBrowser sender, BrowseCredentials e)
        {
            e.UNCDomain = ucLocation.Domain;
            e.UNCUserName = ucLocation.UserName;
            e.UNCPassword = ucLocation.Password;
        }

        /// <summary>
        /// A path picked in the browser becomes the location's root path.
        /// </summary>
        private void ucSSHBrowser_Selected(string path)
        {
            ucLocation.RootPath = path;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes sure base disposal still runs if disposing the components
            // throws.
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSavedLocationEdit));
            ucLocation = new LocalLocationConfiguration();
            il32 = new System.Windows.Forms.ImageList(components);
            ucServerDetails = new StandardServerDetails();
            label2 = new System.Windows.Forms.Label();
            Label1 = new System.Windows.Forms.Label();
            kryptonHeader3 = new KryptonHeader();
            panel1 = new System.Windows.Forms.Panel();
            kryptonHeader4 = new KryptonHeader();
            khdrHypervisor = new KryptonHeader();
            wizControl = new WizardControlBar();
            panel1.SuspendLayout();
            SuspendLayout();
            // 
            // ucLocation
            // 
            ucLocation.BackColor = System.Drawing.Color.White;
            ucLocation.Dock = System.Windows.Forms.DockStyle.Top;
            ucLocation.Location = new System.Drawing.Point(220, 36);
            ucLocation.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            ucLocation.Name = "ucLocation";
            ucLocation.Padding = new System.Windows.Forms.Padding(0, 0, 12, 0);
            ucLocation.RootPath = "";
            ucLocation.Size = new System.Drawing.Size(595, 167);
            ucLocation.TabIndex = 1;
            ucLocation.LocationRootChanged += ucLocalLocation_LocationRootChanged;
            // 
            // il32
            // 
            il32.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            il32.ImageStream = (System.Windows.Forms.ImageListStreamer)resources.GetObject("il32.ImageStream");
            il32.TransparentColor = System.Drawing.Color.Transparent;
            il32.Images.SetKeyName(0, "backup-general.png");
            il32.Images.SetKeyName(1, "Xen_hypervisor_logo_black_32.png");
            il32.Images.SetKeyName(2, "backup-vm.png");
            il32.Images.SetKeyName(3, "backup-control.png");
            il32.Images.SetKeyName(4, "backup-localdest.png");
            il32.Images.SetKeyName(5, "backup-remotedestination.png");
            il32.Images.SetKeyName(6, "backup-diffret.png");
            il32.Images.SetKeyName(7, "backup-prebackupopts.png");
            il32.Images.SetKeyName(8, "restore-done.png");
            // 
            // ucServerDetails
            // 
            ucServerDetails.BackColor = System.Drawing.Color.White;
            ucServerDetails.Dock = System.Windows.Forms.DockStyle.Top;
            ucServerDetails.Location = new System.Drawing.Point(220, 239);
            ucServerDetails.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            ucServerDetails.Name = "ucServerDetails";
            ucServerDetails.Padding = new System.Windows.Forms.Padding(0, 0, 12, 0);
            ucServerDetails.Password = "";
            ucServerDetails.Port = 80;
            ucServerDetails.Server = "";
            ucServerDetails.Silent = false;
            ucServerDetails.Size = new System.Drawing.Size(595, 313);
            ucServerDetails.SSHKeyFile = "";
            ucServerDetails.SSHPassphrase = "";
            ucServerDetails.SSHPassword = "";
            ucServerDetails.SSHPort = 22;
            ucServerDetails.SSHUsername = "";
            ucServerDetails.TabIndex = 20;
            ucServerDetails.Username = "";
            ucServerDetails.ServerDetailsChanged += ucServerDetails_ServerDetailsChanged;
            // 
            // label2
            // 
            label2.BackColor = System.Drawing.SystemColors.Info;
            label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            label2.Image = (System.Drawing.Image)resources.GetObject("label2.Image");
            label2.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            label2.Location = new System.Drawing.Point(8, 250);
            label2.Name = "label2";
            label2.Padding = new System.Windows.Forms.Padding(2, 2, 2, 15);
            label2.Size = new System.Drawing.Size(203, 268);
            label2.TabIndex = 78;
            label2.Text = resources.GetString("label2.Text");
            label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // Label1
            // 
            Label1.BackColor = System.Drawing.SystemColors.Info;
            Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            Label1.Image = (System.Drawing.Image)resources.GetObject("Label1.Image");
            Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            Label1.Location = new System.Drawing.Point(8, 46);
            Label1.Name = "Label1";
            Label1.Padding = new System.Windows.Forms.Padding(2, 2, 2, 15);
            Label1.Size = new System.Drawing.Size(203, 193);
            Label1.TabIndex = 78;
            Label1.Text = resources.GetString("Label1.Text");
            Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // kryptonHeader3
            // 
            kryptonHeader3.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader3.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader3.Location = new System.Drawing.Point(220, 0);
            kryptonHeader3.Name = "kryptonHeader3";
            kryptonHeader3.Size = new System.Drawing.Size(595, 36);
            kryptonHeader3.TabIndex = 79;
            kryptonHeader3.Values.Description = "";
            kryptonHeader3.Values.Heading = "Location";
            kryptonHeader3.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader3.Values.Image");
            // 
            // panel1
            // 
            panel1.Controls.Add(kryptonHeader4);
            panel1.Controls.Add(Label1);
            panel1.Controls.Add(label2);
            panel1.Dock = System.Windows.Forms.DockStyle.Left;
            panel1.Location = new System.Drawing.Point(0, 0);
            panel1.Name = "panel1";
            panel1.Size = new System.Drawing.Size(220, 570);
            panel1.TabIndex = 80;
            // 
            // kryptonHeader4
            // 
            kryptonHeader4.Dock = System.Windows.Forms.DockStyle.Top;
            kryptonHeader4.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            kryptonHeader4.Location = new System.Drawing.Point(0, 0);
            kryptonHeader4.Name = "kryptonHeader4";
            kryptonHeader4.Size = new System.Drawing.Size(220, 36);
            kryptonHeader4.TabIndex = 81;
            kryptonHeader4.Values.Description = "";
            kryptonHeader4.Values.Heading = "How to Connect?";
            kryptonHeader4.Values.Image = (System.Drawing.Image)resources.GetObject("kryptonHeader4.Values.Image");
            // 
            // khdrHypervisor
            // 
            khdrHypervisor.Dock = System.Windows.Forms.DockStyle.Top;
            khdrHypervisor.HeaderStyle = Krypton.Toolkit.HeaderStyle.Secondary;
            khdrHypervisor.Location = new System.Drawing.Point(220, 203);
            khdrHypervisor.Name = "khdrHypervisor";
            khdrHypervisor.Size = new System.Drawing.Size(595, 36);
            khdrHypervisor.TabIndex = 81;
            khdrHypervisor.Values.Description = "Not Required";
            khdrHypervisor.Values.Heading = "Hypervisor Details";
            khdrHypervisor.Values.Image = (System.Drawing.Image)resources.GetObject("khdrHypervisor.Values.Image");
            // 
            // wizControl
            // 
            wizControl.BackColor = System.Drawing.SystemColors.Control;
            wizControl.CancelEnabled = true;
            wizControl.CancelVisible = true;
            wizControl.Dock = System.Windows.Forms.DockStyle.Bottom;
            wizControl.Location = new System.Drawing.Point(0, 570);
            wizControl.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            wizControl.MinimumSize = new System.Drawing.Size(0, 43);
            wizControl.Name = "wizControl";
            wizControl.NextEnabled = true;
            wizControl.NextVisible = false;
            wizControl.OKEnabled = true;
            wizControl.OKVisible = true;
            wizControl.PreviousEnabled = true;
            wizControl.PreviousVisible = false;
            wizControl.Size = new System.Drawing.Size(815, 43);
            wizControl.TabIndex = 15;
            wizControl.OKClicked += wizControl_OKClicked;
            wizControl.CancelClicked += wizControl_CancelClicked;
            // 
            // frmSavedLocationEdit
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.Color.White;
            ClientSize = new System.Drawing.Size(815, 613);
            Controls.Add(ucServerDetails);
            Controls.Add(khdrHypervisor);
            Controls.Add(ucLocation);
            Controls.Add(kryptonHeader3);
            Controls.Add(panel1);
            Controls.Add(wizControl);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmSavedLocationEdit";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            Text = "Saved Location";
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion
    }
}
