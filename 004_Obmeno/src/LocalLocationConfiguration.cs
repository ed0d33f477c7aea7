/*
 * A WinForms user control for entering a location's root path, domain, user name and password, and
 * for testing or browsing that location through the server API. Populate fills the boxes, and
 * UpdateServerDetails stores SSH settings that both CheckPathAsync and the browse dialog read.
 * CheckPathAsync posts the current values to api/fs/testpath and can show the result in
 * frmLocalLocationTest. Each change to the root path text re-evaluates the Test button, refreshes
 * the detection label and raises LocationRootChanged.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Net.Http.Json;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows.Forms;
using Krypton.Toolkit;
using Obmeno.APIInteraction;
using Obmeno.Core.Jobs;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.MultiFSBrowser;
using Obmeno.Core.Settings;

namespace Obmeno
{
    public class LocalLocationConfiguration : UserControl
    {
        public delegate void LocationRootChangedEventHandler();
        /// <summary>
        /// Raised from txtRootPath_TextChanged on every root path change, including changes made
        /// through RootPath, Populate or the browse dialog.
        /// </summary>
        public event LocationRootChangedEventHandler LocationRootChanged;

        #region Fields
        private List<SavedLocation> _savedPaths;
        private List<string> _commonPaths;
        /// <summary>
        /// Stays null until UpdateServerDetails is called; while null, CheckPathAsync sends no SSH
        /// fields and the browse dialog receives null.
        /// </summary>
        private ServerDetails _serverDetails;
        #endregion                           // Private Fields
        #region Controls
        protected KryptonTextBox txtLocationDomain;
        protected KryptonLabel KryptonLabel1;
        private KryptonButton _cmdUNCCredTest;
        protected KryptonTextBox txtLocationUserName;
        protected KryptonTextBox txtLocationPassword;
        protected KryptonLabel KryptonLabel4;
        protected KryptonLabel KryptonLabel5;
        internal KryptonLabel Label5;
        internal KryptonTextBox txtRootPath;
        private ButtonSpecAny _btnBrowse;
        protected KryptonLabel klblDetection;
        private IContainer components = null;

        /// <summary>
        /// The setter moves the Click handler from the old button to the new one, so only the
        /// current button runs the path test.
        /// </summary>
        protected KryptonButton cmdUNCCredTest
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _cmdUNCCredTest;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_cmdUNCCredTest != null)
                {
                    _cmdUNCCredTest.Click -= cmdUNCCredTest_ClickAsync;
                }
                _cmdUNCCredTest = value;
                if (_cmdUNCCredTest != null)
                {
                    _cmdUNCCredTest.Click += cmdUNCCredTest_ClickAsync;
                }
            }
        }

        internal ButtonSpecAny btnBrowse
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnBrowse;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnBrowse != null)
                {
                    _btnBrowse.Click -= btnRemoteBrowse_Click;
                }
                _btnBrowse = value;
                if (_btnBrowse != null)
                {
                    _btnBrowse.Click += btnRemoteBrowse_Click;
                }
            }
        }
        #endregion
        #region Ctor
        public LocalLocationConfiguration()
        {
            InitializeComponent();
            SetUIState();
        }

        /// <summary>
        /// Keeps the references that are passed in; nothing else shown here reads them.
        /// </summary>
        public void SetSavedLocations(List<SavedLocation> savedPaths, List<string> commonPaths)
        {
            _savedPaths = savedPaths;
            _commonPaths = commonPaths;
        }
        #endregion
        #region Methods
        public void Populate(SavedLocation SavedLocation)
        {
            // A null argument throws here, before any text box changes.
            Populate(SavedLocation.RootPath, SavedLocation.Domain, SavedLocation.Username, SavedLocation.Password);
        }
        /// <summary>
        /// The final SetUIState call also covers the case where the root path text is unchanged, so
        /// no TextChanged event fires.
        /// </summary>
        public void Populate(string rootPath, string domain, string username, string password)
        {
            txtRootPath.Text = rootPath;
            txtLocationDomain.Text = domain;
            txtLocationUserName.Text = username;
            txtLocationPassword.Text = password;
            SetUIState();
        }

        public void UpdateServerDetails(ServerDetails serverDetails)
        {
            _serverDetails = serverDetails;
        }

        /// <summary>
        /// If the request fails, the error is shown and the empty PathTestResult created below is
        /// returned. On success, the callback replaces it with the server's result. Pass noDialog
        /// true to get only the result without the modal dialog.
        /// </summary>
        public async Task<PathTestResult> CheckPathAsync(bool noDialog)
        {
            string user = txtLocationUserName.Text;
            string domain = txtLocationDomain.Text;
            string password = txtLocationPassword.Text;
            string location = txtRootPath.Text;


            PathTestResult testResult = new();
            try
            {

                // Shows a busy cursor while the request runs; the finally block restores it on
                // success and on error.
                Cursor.Current = Cursors.AppStarting;

                // The credentials go as JSON in the request body.
                BrowseCredentials creds = new BrowseCredentials { Path = location, UNCDomain = domain, UNCUserName = user, UNCPassword = password };
                // SSH fields are added only when server details are known, using the effective SSH
                // credentials.
                if (_serverDetails != null)
                {
                    creds.SSHHost = _serverDetails.ServerAddress;
                    creds.SSHPort = _serverDetails.SSHPort;
                    creds.SSHUserName = _serverDetails.EffectiveSSHUsername;
                    creds.SSHPassword = _serverDetails.EffectiveSSHPassword;
                }

                // The error callback throws ApplicationException, which the catch below turns into
                // the "Server Error" message box.
                await RESTHelpers.ExecutePost<PathTestResult>(ObmenoAPIConnection.Instance.HTTPClient, "api/fs/testpath", (s, o) =>
                  {
                      testResult = o;
                      return;
                  }, e => throw new ApplicationException(e),
                  JsonContent.Create(creds)
                  );
                // The dialog is modal and owned by this control, and the using declaration
                // disposes it after it closes.
                if (!noDialog)
                {
                    using frmLocalLocationTest f = new frmLocalLocationTest(testResult);

                    f.ShowDialog(this);
                }
            }

            catch (Exception ex)
            {
                DialogProxy.ShowOK("Server Error", "Error", ex.Message, MessageBoxIcon.Error);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return await Task.FromResult(testResult);
        }

        private void SetUIState()
        {
            // IsNullOrEmpty does not trim, so "" or null disables Test, while a single space " "
            // enables it.
            cmdUNCCredTest.Enabled = !string.IsNullOrEmpty(RootPath);
        }

        #endregion
        #region Properties
        public string RootPath
        {
            get => txtRootPath.Text;
            set => txtRootPath.Text = value;
        }

        public string Domain => txtLocationDomain.Text;

        public string UserName => txtLocationUserName.Text;

        public string Password => txtLocationPassword.Text;

        /// <summary>
        /// Computed again on each read from the current RootPath text.
        /// </summary>
        public AccessibilityTypeEnum LocationType => PathInfo.GetAccessibilityType(RootPath);

        #endregion
        #region Events
        /// <summary>
        /// An async void event handler; CheckPathAsync catches its own exceptions, so none reach
        /// the UI thread from here.
        /// </summary>
        private async void cmdUNCCredTest_ClickAsync(object sender, EventArgs e)
        {
            await CheckPathAsync(noDialog: false);
        }

        private void cboLocation_TextChanged(object sender, EventArgs e)
        {
            SetUIState();
        }

        private void btnRemoteBrowse_Click(object sender, EventArgs e)
        {
            using frmSFTPBrowser f = new();
            // Hands the current box values to the browser as its starting point.
            f.Initialize(_serverDetails, txtRootPath.Text, txtLocationDomain.Text, txtLocationUserName.Text, txtLocationPassword.Text, false, true);

            if (f.ShowDialog() == DialogResult.OK)
            {
                // The two parts are joined with no separator added; for example, base
                // "\\srv\share\" and sub "data" give "\\srv\share\data". Setting the text raises
                // txtRootPath_TextChanged.
                txtRootPath.Text = f.SelectedBasePath + f.SelectedSubPath;
                txtLocationDomain.Text = f.SelectedDomain;
                txtLocationUserName.Text = f.SelectedUserName;
                txtLocationPassword.Text = f.SelectedPassword;
            }
        }

        private void txtRootPath_TextChanged(object sender, EventArgs e)
        {
            // Runs on every keystroke so the detection label updates while typing. It also calls
            // SetUIState, so the Test button's enabled state follows the typed path.
            SetUIState();
            // The label reads "<accessibility type> with <protocol>", using the names that
            // Browser.PathInfo returns for the typed text.
            var info = Browser.PathInfo(txtRootPath.Text);
            klblDetection.Text = $"{info.AccessibilityTypeName} with {info.ProtocolName}";
            LocationRootChanged?.Invoke();
        }

        private void KryptonWrapLabel1_Click(object sender, EventArgs e)
        {
        }
        #endregion
        #region Designer
        /// <summary>
        /// The try/finally makes sure base.Dispose runs even if disposing the components throws.
        /// </summary>
        [DebuggerNonUserCode]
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
        /// Creates the controls straight into the backing fields and attaches their Click and
        /// TextChanged handlers itself, without going through the property setters.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(LocalLocationConfiguration));
            txtLocationDomain = new KryptonTextBox();
            KryptonLabel1 = new KryptonLabel();
            _cmdUNCCredTest = new KryptonButton();
            txtLocationUserName = new KryptonTextBox();
            txtLocationPassword = new KryptonTextBox();
            KryptonLabel4 = new KryptonLabel();
            KryptonLabel5 = new KryptonLabel();
            Label5 = new KryptonLabel();
            txtRootPath = new KryptonTextBox();
            _btnBrowse = new ButtonSpecAny();
            klblDetection = new KryptonLabel();
            SuspendLayout();
            // 
            // txtLocationDomain
            // 
            txtLocationDomain.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtLocationDomain.Location = new Point(115, 64);
            txtLocationDomain.Margin = new Padding(4, 3, 4, 3);
            txtLocationDomain.Name = "txtLocationDomain";
            txtLocationDomain.Size = new Size(188, 23);
            txtLocationDomain.TabIndex = 2;
            // 
            // KryptonLabel1
            // 
            KryptonLabel1.LabelStyle = LabelStyle.NormalPanel;
            KryptonLabel1.Location = new Point(4, 67);
            KryptonLabel1.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel1.Name = "KryptonLabel1";
            KryptonLabel1.Size = new Size(56, 20);
            KryptonLabel1.TabIndex = 4;
            KryptonLabel1.Values.Text = "Domain";
            // 
            // _cmdUNCCredTest
            // 
            _cmdUNCCredTest.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            _cmdUNCCredTest.CornerRoundingRadius = -1F;
            _cmdUNCCredTest.Location = new Point(336, 129);
            _cmdUNCCredTest.Margin = new Padding(4, 3, 4, 3);
            _cmdUNCCredTest.Name = "_cmdUNCCredTest";
            _cmdUNCCredTest.Size = new Size(90, 25);
            _cmdUNCCredTest.TabIndex = 5;
            _cmdUNCCredTest.Values.Image = (Image)resources.GetObject("_cmdUNCCredTest.Values.Image");
            _cmdUNCCredTest.Values.Text = "Test";
            _cmdUNCCredTest.Click += new EventHandler(cmdUNCCredTest_ClickAsync);
            // 
            // txtLocationUserName
            // 
            txtLocationUserName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtLocationUserName.Location = new Point(115, 98);
            txtLocationUserName.Margin = new Padding(4, 3, 4, 3);
            txtLocationUserName.Name = "txtLocationUserName";
            txtLocationUserName.Size = new Size(188, 23);
            txtLocationUserName.TabIndex = 3;
            // 
            // txtLocationPassword
            // 
            txtLocationPassword.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtLocationPassword.Location = new Point(115, 131);
            txtLocationPassword.Margin = new Padding(4, 3, 4, 3);
            txtLocationPassword.Name = "txtLocationPassword";
            txtLocationPassword.PasswordChar = '●';
            txtLocationPassword.Size = new Size(188, 23);
            txtLocationPassword.TabIndex = 4;
            txtLocationPassword.UseSystemPasswordChar = true;
            // 
            // KryptonLabel4
            // 
            KryptonLabel4.LabelStyle = LabelStyle.NormalPanel;
            KryptonLabel4.Location = new Point(4, 132);
            KryptonLabel4.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel4.Name = "KryptonLabel4";
            KryptonLabel4.Size = new Size(66, 20);
            KryptonLabel4.TabIndex = 8;
            KryptonLabel4.Values.Text = "Password";
            // 
            // KryptonLabel5
            // 
            KryptonLabel5.LabelStyle = LabelStyle.NormalPanel;
            KryptonLabel5.Location = new Point(4, 99);
            KryptonLabel5.Margin = new Padding(4, 3, 4, 3);
            KryptonLabel5.Name = "KryptonLabel5";
            KryptonLabel5.Size = new Size(36, 20);
            KryptonLabel5.TabIndex = 6;
            KryptonLabel5.Values.Text = "User";
            // 
            // Label5
            // 
            Label5.LabelStyle = LabelStyle.NormalPanel;
            Label5.Location = new Point(4, 6);
            Label5.Margin = new Padding(4, 3, 4, 3);
            Label5.Name = "Label5";
            Label5.Size = new Size(68, 20);
            Label5.TabIndex = 0;
            Label5.Values.Text = "Root Path";
            // 
            // txtRootPath
            // 
            txtRootPath.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            txtRootPath.ButtonSpecs.AddRange(new ButtonSpecAny[] { _btnBrowse });
            txtRootPath.Location = new Point(115, 5);
            txtRootPath.Margin = new Padding(4, 3, 4, 3);
            txtRootPath.Name = "txtRootPath";
            txtRootPath.Size = new Size(311, 26);
            txtRootPath.TabIndex = 0;
            txtRootPath.TextChanged += new EventHandler(txtRootPath_TextChanged);
            // 
            // _btnBrowse
            // 
            _btnBrowse.Image = (Image)resources.GetObject("_btnBrowse.Image");
            _btnBrowse.Style = PaletteButtonStyle.LowProfile;
            _btnBrowse.Text = "Browse";
            _btnBrowse.UniqueName = "D199FCF3B0A0421AF29EE08966AF4429";
            _btnBrowse.Click += new EventHandler(btnRemoteBrowse_Click);
            // 
            // klblDetection
            // 
            klblDetection.LabelStyle = LabelStyle.BoldControl;
            klblDetection.Location = new Point(115, 33);
            klblDetection.Margin = new Padding(4, 3, 4, 3);
            klblDetection.Name = "klblDetection";
            klblDetection.Size = new Size(70, 20);
            klblDetection.TabIndex = 9;
            klblDetection.Values.Text = "DetectedAs";
            // 
            // LocalLocationConfiguration
            // 
            AutoScaleDimensions = new SizeF(7F, 15F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            Controls.Add(klblDetection);
            Controls.Add(txtRootPath);
            Controls.Add(txtLocationDomain);
            Controls.Add(KryptonLabel1);
            Controls.Add(_cmdUNCCredTest);
            Controls.Add(txtLocationUserName);
            Controls.Add(txtLocationPassword);
            Controls.Add(KryptonLabel4);
            Controls.Add(KryptonLabel5);
            Controls.Add(Label5);
            Margin = new Padding(4, 3, 4, 3);
            Name = "LocalLocationConfiguration";
            Size = new Size(430, 161);
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
    }
}
