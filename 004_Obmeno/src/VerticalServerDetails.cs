/*
 * Gives the inherited server-details control a narrow vertical layout. InitializeComponent creates
 * no controls; it moves, resizes and relabels controls inherited from BaseServerDetails, such as
 * the login tabs, port boxes and credential fields, and fixes the control at 310 by 415.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Krypton.Toolkit;
using Obmeno.Core;
using XenAPI;
using Hyper = XenAPI.Host;



namespace Obmeno
{
    public class VerticalServerDetails : BaseServerDetails
    {
        private IContainer components = null;

        public VerticalServerDetails()
        {
            InitializeComponent();
        }

        [System.Diagnostics.DebuggerNonUserCode()]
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

        /// <summary>
        /// Layout is suspended on the tab controls and on the control itself before any changes,
        /// and resumed only at the end, so the new positions are applied in one pass.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.tbLogins.SuspendLayout();
            this.tbStandard.SuspendLayout();
            this.tpSSH.SuspendLayout();
            this.tpSSHKey.SuspendLayout();
            this.SuspendLayout();
            // 
            // Label19
            // 
            this.Label19.Values.Text = "Saved Servers";
            // 
            // nudPort
            // 
            this.nudPort.Location = new System.Drawing.Point(6, 141);
            this.nudPort.StateCommon.Content.TextH = PaletteRelativeAlign.Center;
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(6, 85);
            this.txtPassword.Size = new System.Drawing.Size(284, 23);
            // 
            // Label3
            // 
            this.Label3.Location = new System.Drawing.Point(6, 60);
            this.Label3.Values.Text = "Password";
            // 
            // Label2
            // 
            this.Label2.Location = new System.Drawing.Point(6, 6);
            this.Label2.Values.Text = "User";
            // 
            // Label1
            // 
            this.Label1.Location = new System.Drawing.Point(3, 93);
            this.Label1.Values.Text = "Server";
            // 
            // txtUserName
            // 
            this.txtUserName.Location = new System.Drawing.Point(6, 31);
            this.txtUserName.Size = new System.Drawing.Size(284, 23);
            // 
            // nudSSHPort
            // 
            this.nudSSHPort.Location = new System.Drawing.Point(6, 139);
            this.nudSSHPort.StateCommon.Content.TextH = PaletteRelativeAlign.Center;
            // 
            // Label8
            // 
            this.Label8.Location = new System.Drawing.Point(6, 114);
            this.Label8.Values.Text = "Port";
            // 
            // Label7
            // 
            this.Label7.Location = new System.Drawing.Point(6, 114);
            this.Label7.Values.Text = "Port";
            // 
            // txtSSHUserName
            // 
            this.txtSSHUserName.Location = new System.Drawing.Point(6, 31);
            this.txtSSHUserName.Size = new System.Drawing.Size(284, 23);
            // 
            // Label9
            // 
            this.Label9.Location = new System.Drawing.Point(6, 6);
            this.Label9.Values.Text = "User";
            // 
            // txtSSHPassword
            // 
            this.txtSSHPassword.Location = new System.Drawing.Point(6, 85);
            this.txtSSHPassword.Size = new System.Drawing.Size(284, 23);
            // 
            // Label10
            // 
            this.Label10.Location = new System.Drawing.Point(6, 60);
            this.Label10.Values.Text = "Password";
            // 
            // Label11
            // 
            this.Label11.Values.Text = "Enter if different from API Login";
            // 
            // tbLogins
            // 
            this.tbLogins.Location = new System.Drawing.Point(3, 174);
            this.tbLogins.Size = new System.Drawing.Size(304, 199);
            // 
            // tbStandard
            // 
            this.tbStandard.Size = new System.Drawing.Size(296, 173);
            // 
            // tpSSH
            // 
            this.tpSSH.Size = new System.Drawing.Size(296, 173);
            // 
            // KryptonLabel5
            // 
            this.KryptonLabel5.Location = new System.Drawing.Point(9, 6);
            this.KryptonLabel5.Values.Text = "Key File";
            // 
            // ktxtPassphrase
            // 
            this.ktxtPassphrase.Location = new System.Drawing.Point(9, 86);
            this.ktxtPassphrase.Size = new System.Drawing.Size(281, 23);
            // 
            // KryptonLabel6
            // 
            this.KryptonLabel6.Values.Text = "Passphrase";
            // 
            // KryptonLabel4
            // 
            this.KryptonLabel4.Location = new System.Drawing.Point(9, 115);
            this.KryptonLabel4.Size = new System.Drawing.Size(220, 38);
            this.KryptonLabel4.Values.Text = "When set, the Key will be used in place \r\nof a Password";
            // 
            // KryptonLabel2
            // 
            this.KryptonLabel2.Location = new System.Drawing.Point(3, 148);
            this.KryptonLabel2.Values.Text = "IP address or Name of Pool Master or Stand Alone Server";
            // 
            // KryptonLabel3
            // 
            this.KryptonLabel3.Location = new System.Drawing.Point(3, 56);
            this.KryptonLabel3.Values.Text = "Load settings from a pre-configured Saved Server";
            // 
            // KryptonLabel1
            // 
            this.KryptonLabel1.Location = new System.Drawing.Point(49, 117);
            this.KryptonLabel1.Values.Text = "Generally 443 for HTTPS or 80 for HTTP";
            // 
            // tpSSHKey
            // 
            this.tpSSHKey.Size = new System.Drawing.Size(296, 173);
            // 
            // ktxtKeyFile
            // 
            this.ktxtKeyFile.Location = new System.Drawing.Point(9, 31);
            this.ktxtKeyFile.Size = new System.Drawing.Size(281, 26);
            // 
            // VerticalServerDetails
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.MinimumSize = new System.Drawing.Size(310, 415);
            this.Name = "VerticalServerDetails";
            this.Size = new System.Drawing.Size(310, 415);
            this.tbLogins.ResumeLayout(false);
            this.tbStandard.ResumeLayout(false);
            this.tbStandard.PerformLayout();
            this.tpSSH.ResumeLayout(false);
            this.tpSSH.PerformLayout();
            this.tpSSHKey.ResumeLayout(false);
            this.tpSSHKey.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
