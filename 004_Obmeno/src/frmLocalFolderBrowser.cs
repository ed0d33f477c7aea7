/*
 * A modal browse dialog wrapping a ucFileBrowser. A caller calls Initialize to store a path,
 * sub-path and folders-only flag, then shows the form. The Shown handler passes those stored
 * values to the browser, so Initialize must come before showing. OK and Cancel set DialogResult
 * and close, after which the Selected properties return the browser's base path, relative path and
 * file.
 */
using System;
using System.Windows.Forms;
using Net = System.Net;
using Obmeno.Core;
using Krypton.Toolkit;

namespace Obmeno
{
    public partial class frmLocalFolderBrowser : System.Windows.Forms.Form
    {
        public frmLocalFolderBrowser()
        {
            InitializeComponent();
        }

        private void OK_Button_Click(System.Object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void Cancel_Button_Click(System.Object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Runs once the form is visible. Without a prior Initialize call, the browser gets null
        /// paths and false.
        /// </summary>
        private async void frmSFTPBrowser_ShownAsync(object sender, System.EventArgs e)
        {
            await this.ucSSHBrowser.InitializeAsync(this._path, this._subPath, this._foldersOnly);
        }

        private string _subPath;
        private string _path;
        private bool _foldersOnly;

        public void Initialize(string sPath, string subPath, bool bFoldersOnly)
        {
            this._subPath = subPath;
            this._path = sPath;
            this._foldersOnly = bFoldersOnly;
        }

        private void ucSSHBrowser_AfterPopulate()
        {
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// DoEvents lets the wait cursor paint before population blocks the UI thread;
        /// AfterPopulate restores it.
        /// </summary>
        private void ucSSHBrowser_BeforePopulate()
        {
            this.Cursor = Cursors.WaitCursor;
            Application.DoEvents();
        }

        public string SelectedBasePath
        {
            get
            {
                return this.ucSSHBrowser.BasePath;
            }
        }
        public string SelectedSubPath
        {
            get
            {
                return this.ucSSHBrowser.RelativePath;
            }
        }
        public string SelectedFile
        {
            get
            {
                return this.ucSSHBrowser.SelectedFile;
            }
        }

    }
}
