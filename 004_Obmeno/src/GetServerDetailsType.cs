/*
 * Modal dialog for editing server connection details, testing them, and accepting them only after
 * a successful test. The embedded details control raises three events. Test start disables input
 * and shows a busy cursor, test completion shows the result and enables OK only on success, and
 * any edit clears the result and disables OK again. The caller reads the entered values through
 * GetServerDetails once the dialog has closed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Obmeno.Core.Jobs;
using Obmeno.Core.Models;
using Obmeno.Core.Settings;
using Krypton.Toolkit;

namespace Obmeno
{
    public class GetServerDetailsType : KryptonForm
    {
        private StandardServerDetails serverDetails;
        private ServerConnectionResult ucResults;
        private DialogControlBar dlgControl;
        private IContainer components = null;

        public GetServerDetailsType(ServerDetails server)
        {
            InitializeComponent();
            // This runs after InitializeComponent so that the control already exists. The control
            // is filled from the given server and the saved server list, then given a new name.
            this.serverDetails.Initialize(server, ObmenoCoreSettings.Instance.SavedServers);
            this.serverDetails.Name = "ucServerDetails";
        }

        /// <summary>
        /// Handles the OKClicked event of the dlgControl control.
        /// </summary>
        private void dlgControl_OKClicked()
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Handles the CancelClicked event of the dlgControl control.
        /// </summary>
        private void dlgControl_CancelClicked()
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        internal ServerDetails GetServerDetails()
        {
            return serverDetails.GetServerDetails();
        }

        private void ucServerDetails_ServerTested(XenServerTestResult result)
        {
            ucResults.Populate(result);
            // OK stays disabled for every status other than Success, so an untested or failed
            // configuration cannot be accepted.
            dlgControl.OKEnabled = result.Status == XenServerTestResult.ResultStatus.Success;
            serverDetails.Enabled = true;
            ucResults.Enabled = true;
            Cursor.Current = Cursors.Default;
        }

        private void ucServerDetails_ServerDetailsChanged()
        {
            ucResults.Reset();
            // Any edit invalidates the earlier test, so the user must test again before OK becomes
            // enabled.
            dlgControl.OKEnabled = false;
        }

        private void GetServerDetails_Load(object sender, EventArgs e)
        {
            this.serverDetails.Silent = true;
        }

        private void ucServerDetails_ServerTestStarted()
        {
            serverDetails.Enabled = false;
            ucResults.Enabled = false;
            Cursor.Current = Cursors.AppStarting;
        }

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

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(GetServerDetailsType));
            serverDetails = new StandardServerDetails();
            ucResults = new ServerConnectionResult();
            dlgControl = new DialogControlBar();
            SuspendLayout();
            // 
            // serverDetails
            // 
            serverDetails.Dock = DockStyle.Top;
            serverDetails.Location = new Point(5, 5);
            serverDetails.Size = new Size(599, 330);
            serverDetails.Name = "serverDetails";
            serverDetails.TabIndex = 68;
            serverDetails.ServerTested += ucServerDetails_ServerTested;
            serverDetails.ServerDetailsChanged += ucServerDetails_ServerDetailsChanged;
            serverDetails.ServerTestStarted += ucServerDetails_ServerTestStarted;
            // 
            // ucResults
            // 
            ucResults.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ucResults.Location = new Point(5, 336);
            ucResults.Margin = new Padding(5, 3, 5, 3);
            ucResults.Name = "ucResults";
            ucResults.Size = new Size(580, 267);
            ucResults.TabIndex = 69;
            // 
            // dlgControl
            // 
            dlgControl.BackColor = SystemColors.Control;
            dlgControl.CancelEnabled = true;
            dlgControl.CancelVisible = true;
            dlgControl.CloseEnabled = true;
            dlgControl.CloseVisible = false;
            dlgControl.Dock = DockStyle.Bottom;
            dlgControl.Location = new Point(0, 609);
            dlgControl.Margin = new Padding(5, 3, 5, 3);
            dlgControl.Name = "dlgControl";
            dlgControl.OKEnabled = false;
            dlgControl.OKVisible = true;
            dlgControl.Padding = new Padding(0, 5, 12, 6);
            dlgControl.Size = new Size(599, 39);
            dlgControl.TabIndex = 70;
            dlgControl.OKClicked += new DialogControlBar.OKClickedEventHandler(dlgControl_OKClicked);
            dlgControl.CancelClicked += new DialogControlBar.CancelClickedEventHandler(dlgControl_CancelClicked);
            // 
            // GetServerDetailsType
            // 
            AutoScaleMode = AutoScaleMode.None;
            BackColor = Color.White;
            ClientSize = new Size(599, 648);
            Controls.Add(dlgControl);
            Controls.Add(ucResults);
            Controls.Add(serverDetails);
            Icon = (Icon)resources.GetObject("$this.Icon");
            Margin = new Padding(4, 3, 4, 3);
            Name = "GetServerDetailsType";
            Text = "Server Details";
            Load += GetServerDetails_Load;
            ResumeLayout(false);
        }
    }
}
