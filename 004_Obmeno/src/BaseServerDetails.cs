/*
 * Lets the user edit how to reach a server: the address, an API port and login, and an SSH port
 * with its own login, key file and passphrase. The public properties read and write the designer's
 * controls directly. Initialize fills the controls and binds the saved-server list, and Gather
 * copies the values back out. m_bLoading starts true and only Initialize clears it, so the
 * handlers do nothing until then. Picking a saved server copies its fields into the controls. A
 * change to the server box then re-evaluates the Test and Save buttons and raises
 * ServerDetailsChanged. A test runs PerformTestAsync, then InternalTestServerConnectionAsync, then
 * Core.ServerTools.TestServer, then HandleTestResult, and raises ServerTestStarted before it and
 * ServerTested after it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Text;
using System.Threading.Tasks;

using Melvevan.Libraries.VelviTia.UI;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using WindowsFormsAero;
using Obmeno.Core.Settings;
using Obmeno.Core.Models;

using Math = System.Math;

namespace Obmeno
{
    public partial class BaseServerDetails
    {
        public BaseServerDetails() : base()
        {
            // This call is required by the designer.
            InitializeComponent();

            // Add any initialization after the InitializeComponent() call.
            cboSavedServers.Name = nameof(cboSavedServers);
            // The designer names these controls with a leading underscore, such as "_txtServer";
            // these lines give each control its property name instead.
            txtServer.Name = nameof(txtServer);
            kbtnTest.Name = nameof(kbtnTest);
            cmdAddServer.Name = nameof(cmdAddServer);
        }

        // Indicates we're initializing the control
        private bool m_bLoading = true;

        private bool m_bAllowSecureControls = true;

        public event ServerDetailsChangedEventHandler ServerDetailsChanged;
        public delegate void ServerDetailsChangedEventHandler();
        public event ServerTestStartedEventHandler ServerTestStarted;
        public delegate void ServerTestStartedEventHandler();
        public event ServerTestedEventHandler ServerTested;
        /// <summary>
        /// ServerTested hands listeners the same result object that PerformTestAsync returns.
        /// </summary>
        public delegate void ServerTestedEventHandler(XenServerTestResult result);
        /// <summary>
        /// Set while PerformTestAsync is waiting on a test, so a second call gets a message result
        /// instead of starting another test.
        /// </summary>
        private bool _alreadyTesting = false;

        #region " UI Events "

        private void cboSavedServers_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            // An index of -1 means nothing is selected, so the boxes keep what they hold.
            if (!m_bLoading && cboSavedServers.SelectedIndex != -1)
            {
                var cServer = (SavedServer)cboSavedServers.SelectedItem;
                txtUserName.Text = cServer.Username;
                txtPassword.Text = cServer.Password;
                // A saved port of 0 leaves the current value, which is 80 by designer default (22
                // for SSH), rather than writing 0 into the box.
                if (cServer.Port != 0)
                    nudPort.Value = cServer.Port;
                if (cServer.SSHPort != 0)
                    nudSSHPort.Value = cServer.SSHPort;
                txtSSHUserName.Text = cServer.SSHUsername;
                txtSSHPassword.Text = cServer.SSHPassword;
                ktxtKeyFile.Text = cServer.SSHKeyFile;
                ktxtPassphrase.Text = cServer.SSHPassphrase;
                // Last, so that ServerDetailsChanged (raised by the server box) hands on the whole
                // saved server.
                txtServer.Text = cServer.Server;
            }
        }

        private void DetailsChanged(System.Object sender, System.EventArgs e)
        {
            // Skipped until Initialize has cleared m_bLoading, so filling the controls beforehand
            // raises no ServerDetailsChanged.
            if (!m_bLoading)
            {
                {
                    kbtnTest.Enabled = !string.IsNullOrEmpty(txtServer.Text);
                    // Only the server box's TextChanged is wired to this handler, so the port and
                    // user read here are whatever those boxes hold when the server text changes.
                    // Save stays enabled only for a non-empty server whose server, port and user
                    // combination has no saved entry.
                    cmdAddServer.Enabled = !Core.Globals.Settings.SavedServerExists(txtServer.Text, (int)Math.Round(nudPort.Value), txtUserName.Text) && !string.IsNullOrEmpty(txtServer.Text);
                    ServerDetailsChanged?.Invoke();
                }
            }
        }

        #endregion

        #region " Properties "

        public void Initialize(IList<SavedServer> lstServers)
        {
            // The flag is raised around binding so that any selection made by the binding itself
            // does not copy fields over the current values.
            m_bLoading = true;
            cboSavedServers.DataSource = lstServers;
            m_bLoading = false;
            // Clears any selection left by binding before the default is chosen below.
            cboSavedServers.SelectedIndex = -1;
            // A default is applied only when the server box is empty. When the other overload has
            // already loaded an address, that address stays and no saved server is selected.
            if (string.IsNullOrEmpty(Server))
            {
                // With exactly one saved server it is used even if not marked default. Otherwise
                // the first IsDefault entry is used; with three servers where the second is
                // marked, index 1 is selected. That selection fires the handler above, which fills
                // every field.
                SavedServer cDefault = lstServers.Count == 1 ? lstServers.First() : lstServers.FirstOrDefault(x => x.IsDefault);
                if (cDefault is object)
                {
                    cboSavedServers.SelectedIndex = lstServers.IndexOf(cDefault);
                }
                else
                {
                    cboSavedServers.SelectedIndex = -1;
                }
            }
        }

        public void Initialize(Core.Jobs.ServerDetails oSrv, IList<SavedServer> lstServers)
        {
            // A null job leaves the controls as they are, and only the saved-server list is bound.
            if (oSrv is object)
            {
                Server = oSrv.ServerAddress;
                Port = oSrv.Port;
                SSHPort = oSrv.SSHPort;
                Username = oSrv.UserName;
                Password = oSrv.Password;
                SSHUsername = oSrv.SSHUserName;
                SSHPassword = oSrv.SSHPassword;
                SSHKeyFile = oSrv.SSHKeyFile;
                SSHPassphrase = oSrv.SSHPassphrase;
            }

            // This runs after the fields are set, so the non-empty Server it sees blocks the
            // saved-server default.
            Initialize(lstServers);
        }

        public void Gather(Core.Jobs.ServerDetails oSrv)
        {
            // A null target is ignored without error.
            if (oSrv is object)
            {
                oSrv.ServerAddress = Server;
                oSrv.Port = Port;
                oSrv.SSHPort = SSHPort;
                oSrv.UserName = Username;
                oSrv.Password = Password;
                oSrv.SSHUserName = SSHUsername;
                oSrv.SSHPassword = SSHPassword;
                oSrv.SSHUserName = SSHUsername;
                oSrv.SSHPassword = SSHPassword;
                oSrv.SSHKeyFile = SSHKeyFile;
                oSrv.SSHPassphrase = SSHPassphrase;
            }
        }

        public Core.Jobs.ServerDetails GetServerDetails()
        {
            // Returns a new object on each call, so callers can change it without affecting the
            // control.
            Core.Jobs.ServerDetails oSrv = new Core.Jobs.ServerDetails();
            Gather(oSrv);
            return oSrv;
        }

        public SavedServer XenServerDetails => new SavedServer(Server, Port, SSHPort, Username, Password, Server, SSHUsername, SSHPassword, SSHKeyFile, SSHPassphrase);

        public string Server
        {
            get => txtServer.Text;

            set => txtServer.Text = value;
        }
        public List<string> AlternateServersAsync()
        {
            // Calls GetPoolSlaves with the address, the rounded port and the API login, not the
            // SSH login. It returns only when that call has finished and runs on the calling
            // thread.
            return Core.ServerTools.GetPoolSlaves(txtServer.Text, (int)Math.Round(nudPort.Value), txtUserName.Text, txtPassword.Text);
        }
        public int Port
        {
            // NumericUpDown holds a decimal, so it is rounded to an int; the designer caps it at
            // 65535.
            get => (int)Math.Round(nudPort.Value);
            set => nudPort.Value = value;
        }

        public int SSHPort
        {
            get => (int)Math.Round(nudSSHPort.Value);
            set => nudSSHPort.Value = value;
        }

        public string Username
        {
            get => txtUserName.Text;
            set => txtUserName.Text = value;
        }

        public string SSHUsername
        {
            get => txtSSHUserName.Text;
            set => txtSSHUserName.Text = value;
        }

        public string Password
        {
            get => txtPassword.Text;
            set => txtPassword.Text = value;
        }

        public string SSHPassword
        {
            get => txtSSHPassword.Text;
            set => txtSSHPassword.Text = value;
        }

        public string SSHKeyFile
        {
            get => ktxtKeyFile.Text;
            set => ktxtKeyFile.Text = value;
        }

        public string SSHPassphrase
        {
            get => ktxtPassphrase.Text;
            set => ktxtPassphrase.Text = value;
        }

        public string EffectiveSSHUsername
        {
            get
            {
                // A blank SSH user falls back to the API user: with Username "root" and
                // SSHUsername "", the result is "root".
                if (string.IsNullOrEmpty(SSHUsername))
                {
                    return Username;
                }
                else
                {
                    return SSHUsername;
                }
            }
        }

        public string EffectiveSSHPassword
        {
            get
            {
                // Falls back the same way: a blank SSH password yields the API password.
                if (string.IsNullOrEmpty(SSHPassword))
                {
                    return Password;
                }
                else
                {
                    return SSHPassword;
                }
            }
        }

        /// <summary>
        /// When true, a Test button click shows no dialog on success; errors are still shown.
        /// </summary>
        public bool Silent { get; set; }

        #endregion

        #region " Test Connection "

        public async Task<XenServerTestResult> PerformTestAsync(bool silentSuccess, bool silentErrors = false)
        {
            XenServerTestResult testResult = new XenServerTestResult();
            try
            {
                // Returns a new result that carries only this message; no dialog is shown and no
                // events are raised.
                if (_alreadyTesting)
                {
                    testResult.Message = "A Test was already being performed on this Server.";
                    return testResult;
                }
                ServerTestStarted?.Invoke();
                _alreadyTesting = true;
                // Disabling the whole control blocks the Test button and edits to the fields until
                // the finally block re-enables it.
                this.Enabled = false;
                testResult = await InternalTestServerConnectionAsync();
                HandleTestResult(testResult, silentSuccess, silentErrors);
                ServerTested?.Invoke(testResult);
            }
            catch (Exception ex)
            {
                // An exception is reported here and is not rethrown. The method then returns
                // whatever testResult held at that point, which is the empty initial result if the
                // test itself threw.
                ExceptionHelper.HandleError(ex, null, true);
            }
            finally
            {
                this.Enabled = true;
                _alreadyTesting = false;
            }
            return testResult;
        }

        private async void kbtnTest_Click(object sender, EventArgs e)
        {
            // async void, so the caller of the click event does not wait for the test.
            await PerformTestAsync(Silent, false);
        }

        #endregion

        #region " Persistence "

        private void cmdAddServer_Click(object sender, EventArgs e)
        {
            // Checked again here because the button state is only refreshed on server-text
            // changes.
            if (!Core.Globals.Settings.SavedServerExists(txtServer.Text, (int)Math.Round(nudPort.Value), txtUserName.Text))
            {
                // NewSavedServerValidation cancels the box on an empty description, so an entry is
                // never added without one.
                InputBoxResult frm = InputBox.Show("Enter a name to describe this server configuration", "Configuration Description", "", NewSavedServerValidation);
                if (frm.OK)
                {
                    Core.Globals.Settings.SavedServers.Add(new SavedServer() {
                        Server = txtServer.Text,
                        Port = (int)Math.Round(nudPort.Value),
                        SSHPort = (int)Math.Round(nudSSHPort.Value),
                        Username = txtUserName.Text,
                        Password = txtPassword.Text,
                        SSHUsername = txtSSHUserName.Text,
                        SSHPassword = txtSSHPassword.Text,
                        SSHKeyFile = ktxtKeyFile.Text,
                        SSHPassphrase = ktxtPassphrase.Text,
                        Description = frm.Text
                    });
                    // for some reason, the only way to refresh cboServers.
                    cboSavedServers.DataSource = null;
                    // Setting DataSource to null first and then back to the list forces the combo
                    // box to show the added entry.
                    cboSavedServers.DataSource = Core.Globals.Settings.SavedServers;
                    // Selecting the last item fires the selection handler, which writes that
                    // entry's values back into the boxes and sets the server text last. That text
                    // change runs DetailsChanged again.
                    cboSavedServers.SelectedIndex = cboSavedServers.Items.Count - 1;
                }
            }
        }

        private void NewSavedServerValidation(object sender, InputBoxValidatingArgs e)
        {
            if (string.IsNullOrEmpty(e.Text))
                e.Cancel = true;
        }

        #endregion

        #region " Test helpers "
        // This is used when the process runs and we have to handle results
        private void HandleTestResult(XenServerTestResult result, bool silentSuccess, bool silentErrors)
        {
            // {0} is the heading, {1} the server address and {2} the message or log text from the
            // result.
            string strMsgFmt = "{0} to {1}" + Environment.NewLine + Environment.NewLine + "Log :" + Environment.NewLine + Environment.NewLine + "{2}";
            string strMsg;
            switch (result.Status)
            {
                case XenServerTestResult.ResultStatus.Success:
                    {
                        if (!silentSuccess)
                        {
                            strMsg = string.Format(strMsgFmt, "Test Success", txtServer.Text, result.Message);
                            DialogProxy.ShowDialogOK("Connection Successful", "Success", strMsg, WindowsFormsAero.TaskDialog.CommonIcon.ShieldOK);
                        }

                        break;
                    }

                case XenServerTestResult.ResultStatus.NotMaster:
                    {
                        if (!silentErrors)
                        {
                            var sb = new StringBuilder();
                            // PoolMaster comes from the test result and is the address offered as
                            // the replacement host.
                            sb.AppendLine("You have connected to a host that is not a Master, however the Master was found at " + result.PoolMaster);
                            sb.AppendLine();
                            sb.AppendLine("Would you like to set the host to " + result.PoolMaster + " ?");
                            var res = DialogProxy.ShowDialogYesNo("You've connected to a non-Master", "Pool connection warning", sb.ToString(), WindowsFormsAero.TaskDialog.CommonIcon.ShieldWarning);
                            if (res == WindowsFormsAero.TaskDialog.CommonButtonResult.Yes)
                            {
                                // Changing the server box fires DetailsChanged, so listeners see
                                // the new host at once.
                                txtServer.Text = result.PoolMaster;
                            }
                        }

                        break;
                    }

                case XenServerTestResult.ResultStatus.Failure:
                    {
                        if (!silentErrors)
                        {
                            strMsg = string.Format(strMsgFmt, "Test Error", txtServer.Text, result.Message);
                            DialogProxy.ShowDialogOK("Connection Error", "Error", strMsg, WindowsFormsAero.TaskDialog.CommonIcon.ShieldError);
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Unlike PerformTestAsync, this sets no busy flag, leaves the control enabled and raises
        /// no events. Success shows no dialog.
        /// </summary>
        public async Task<bool> IsServerConnectionOKAsync(bool silentError)
        {
            var result = await InternalTestServerConnectionAsync();
            bool allOk = false;
            switch (result.Status)
            {
                case XenServerTestResult.ResultStatus.Success:
                    {
                        allOk = true;
                        break;
                    }

                case XenServerTestResult.ResultStatus.Failure:
                // NotMaster counts as not OK even when the user accepts the suggested master in
                // the dialog. Any status not listed here also returns false.
                case XenServerTestResult.ResultStatus.NotMaster:
                    {
                        HandleTestResult(result, false, silentError);
                        allOk = false;
                        break;
                    }
            }

            return allOk;
        }

        private async Task<XenServerTestResult> InternalTestServerConnectionAsync()
        {
            XenServerTestResult oResult = new XenServerTestResult();
            // Checks the required fields before any connection is made; a blank password is still
            // passed to the test.
            if (string.IsNullOrEmpty(txtServer.Text))
            {
                oResult.Message = "No Server / Host name was provided.";
                return oResult;
            }
            if (string.IsNullOrEmpty(txtUserName.Text))
            {
                oResult.Message = "No User Name was provided.";
                return oResult;
            }
            var server = new Core.Jobs.ServerDetails();
            server.ServerAddress = txtServer.Text;
            server.Port = (int)Math.Round(nudPort.Value);
            server.UserName = txtUserName.Text;
            server.Password = txtPassword.Text;

            // The SSH fields are passed as typed; the Effective* fallbacks to the API login are
            // not applied here.
            server.SSHPort = (int)Math.Round(nudSSHPort.Value);
            server.SSHUserName = txtSSHUserName.Text;
            server.SSHPassword = txtSSHPassword.Text;
            server.SSHKeyFile = ktxtKeyFile.Text;
            server.SSHPassphrase = ktxtPassphrase.Text;

            oResult = await Core.ServerTools.TestServer(server, false);
            return oResult;
        }

        #endregion


        private void btnBrowseForFile_Click(object sender, EventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.Title = "Select SSH Key File";
            openFileDialog.Multiselect = false;
            openFileDialog.Filter = "All files|*.*";
            // A cancelled dialog leaves the current key path unchanged.
            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                ktxtKeyFile.Text = openFileDialog.FileName;
            }
        }

        private void kchkLinkedToSavedServer_CheckedChanged(object sender, EventArgs e)
        {

        }
    }
}
