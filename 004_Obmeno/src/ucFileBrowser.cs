/*
 * Shows a directory listing fetched from the API in a list view. An InitializeAsync overload
 * stores optional SSH details and a start path. Every navigation then posts the path plus
 * credentials to api/fs, keeps the reply in _lastResult and rebuilds the list from it. Folders are
 * always listed, while files appear only when they resolve to artifact properties, each with an
 * icon for its artifact type. Double-click, Parent and Refresh all repeat that fetch-then-build
 * pair, while SelectionChanged and Selected report paths and the selected name to the host.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System.Net.Http.Json;
using Obmeno.APIInteraction;
using Obmeno.Core.Artifacts;
using ObmenoStandardFile = Obmeno.Core.ObmenoFiles.ObmenoStandardFile;
using Obmeno.Core.Models.MultiFSBrowser;
namespace Obmeno
{

    public partial class ucFileBrowser
    {
        /// <summary>
        /// When set, artifact files are still listed but drawn in DimGray instead of being left
        /// out.
        /// </summary>
        private bool _foldersOnly;
        /// <summary>
        /// An empty host means no SSH fields are sent and RequestCIFSCredentials is not raised.
        /// </summary>
        private string _host;
        private int _port;
        private string _userName;
        private string _password;

        /// <summary>
        /// Regular-style copy of the list font, created during initialization and applied to every
        /// file row.
        /// </summary>
        Font _fileFont;
        /// <summary>
        /// Latest server reply, which BuildItemsList reads. The error callback leaves it unchanged,
        /// so after a failed fetch it still holds the previous listing.
        /// </summary>
        FileSystemEntries _lastResult;

        /// <summary>
        /// Chosen from the start path: any backslash selects a backslash, otherwise a forward
        /// slash. Used when comparing the start path with the current path to decide whether Parent
        /// may go up.
        /// </summary>
        string _sep;
        /// <summary>
        /// Root of browsing: Parent stops at it, and RelativePath strips it from the current path.
        /// </summary>
        string _initialPath;

        public ucFileBrowser()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Raised only when a host was given, so the handler can fill share credentials into the
        /// same object before it is posted.
        /// </summary>
        public delegate void RequestCIFSCredentialsEventHandler(ucFileBrowser sender, BrowseCredentials e);
        public event RequestCIFSCredentialsEventHandler RequestCIFSCredentials;

        /// <summary>
        /// Raised on every selection change; when the selection is not exactly one item, file is an
        /// empty string.
        /// </summary>
        public delegate void SelectionChangedEventHandler(string basePath, string relativePath, string file);
        public event SelectionChangedEventHandler SelectionChanged;

        /// <summary>
        /// Carries the folder currently shown, not the selected item.
        /// </summary>
        public delegate void SelectedEventHandler(string path);
        public event SelectedEventHandler? Selected;

        private async Task InternalInitializeAsync(string initialPath, bool foldersOnly)
        {
            _fileFont = new Font(lvBrowse.Font, FontStyle.Regular);
            _foldersOnly = foldersOnly;

            try
            {
                // check if path is UNC
                _sep = initialPath.Contains(@"\") == true ? @"\" : @"/";

                _initialPath = initialPath;
                if (_initialPath is null) _initialPath = @"c:\";

                // Fetch and build always go together, since BuildItemsList reads only _lastResult
                // and needs GetItemsAsync to have run first.
                await GetItemsAsync(initialPath);
                BuildItemsList();

            }
            catch (Exception ex)
            {
                // Exceptions raised outside the request's own error callback end up here, for
                // example while building the list.
                DialogProxy.ShowOK("Cannot browse " + initialPath, "Error", ex.Message, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// On success, stores the reply and shows the path the server returned, which may differ
        /// from the one requested. On failure, shows a dialog and writes the error text into the
        /// path label in crimson.
        /// </summary>
        private async Task GetItemsAsync(string path)
        {
            Cursor.Current = Cursors.WaitCursor;
            klblPath.StateCommon.ShortText.Color1 = Color.Empty;
            klblPath.Text = "Searching...";
            // Lets the cursor and the "Searching..." label repaint before the request starts.
            Application.DoEvents();

            // get the credentials that we'll pass on to the server to
            // browse a UNC path
            BrowseCredentials bc = GetCredentials();

            // The same credentials object also carries the path to browse.
            bc.Path = path;

            // The credentials go as JSON in the request body.
            var body = JsonContent.Create(bc);

            await RESTHelpers.ExecutePost<FileSystemEntries?>(ObmenoAPIConnection.Instance.HTTPClient! , "api/fs", (s, o) => 
            {
                _lastResult = o;
                Cursor.Current = Cursors.Default;
                klblPath.Text = _lastResult?.Path;
            }, (e) => 
            {
                DialogProxy.ShowOK("Cannot browse " + path, "Error", e, MessageBoxIcon.Error);
                klblPath.Text = e;
                klblPath.StateCommon.ShortText.Color1 = Color.Crimson;
            }, body);

            Application.DoEvents();
        }

        /// <summary>
        /// Rebuilds the whole list from _lastResult; with no result the list ends empty and Parent
        /// is disabled.
        /// </summary>
        private void BuildItemsList()
        {
            ListViewItem lvItem;
            List<ListViewItem> lvItemList = new List<ListViewItem>();

            lvBrowse.UseWaitCursor = true;
            lvBrowse.Items.Clear();

            if (_lastResult is not null)
            {
                foreach (FileSystemEntry fse in _lastResult.Items)
                {
                    lvItem = new ListViewItem(fse.Name);
                    // Folders get image 1 and one empty sub-item, so their Type column stays
                    // blank.
                    if (fse.IsFolder == true)
                    {
                        lvItem.ImageIndex = 1;
                        lvItem.Tag = fse;

                        lvItem.SubItems.Add("");

                        lvItemList.Add(lvItem);
                    }

                    else // it's file
                    {
                        // Files that resolve to no artifact properties are skipped and never
                        // shown.
                        IObmenoArtifactProperties? aFileProps = ObmenoFileInfo.GetObmenoArtifactProperties(fse.Name, fse.FullPath);
                        if (aFileProps != null)
                        {
                            // Falls back to image 0 for artifact types not matched below; both
                            // master types share image 4, and diff and delta share image 5.
                            int nImageIndex = 0;

                            if (aFileProps is ObmenoStandardFile)
                            {
                                nImageIndex = 2;
                            }
                            else if (aFileProps is ObmenoMasterFile)
                            {
                                nImageIndex = 4;
                            }
                            else if (aFileProps is ObmenoDiffFile)
                            {
                                nImageIndex = 5;
                            }
                            else if (aFileProps is TruDiffMasterFile)
                            {
                                nImageIndex = 4;
                            }
                            else if (aFileProps is TruDiffDeltaFile)
                            {
                                nImageIndex = 5;
                            }

                            AssginFileItem(lvItem, aFileProps, fse.Size, nImageIndex);

                            // Tag holds the entry for folders and files alike; double-click and
                            // SelectedFile read it back.
                            lvItem.Tag = fse;
                            lvItemList.Add(lvItem);

                            if (_foldersOnly == true)
                            {
                                // folders only, indicate a backup as a greyed item
                                // so the user knows there are backups here,
                                // but they can't be selected
                                lvItem.ForeColor = Color.DimGray;
                            }
                        }
                    }
                }
            }

            // add them all in one shot
            lvBrowse.Items.AddRange(lvItemList.ToArray());
            lvBrowse.UseWaitCursor = false;

            // Enabled only when a result exists and its path differs from the start path, both
            // first passed through EnsureEndsWith(_sep). For example, start /data with reply /data
            // disables it, while reply /data/sub enables it.
            btnParent.Enabled = _lastResult is not null && _initialPath.EnsureEndsWith(_sep) != _lastResult.Path.EnsureEndsWith(_sep);
        }

        /// <summary>
        /// Browses from the API host itself, with no SSH details.
        /// </summary>
        public async Task InitializeAsync(string path, bool foldersOnly)
        {
            _host = string.Empty;
            await InternalInitializeAsync(path, foldersOnly);
        }

        /// <summary>
        /// Browses this machine's file system from path joined with subPath.
        /// </summary>
        public Task InitializeAsync(string path, string subPath, bool foldersOnly)
        {
            // A null or empty subPath uses path as given; a null path with a subPath falls back to
            // the empty string, so the result is subPath alone.
            return InitializeAsync(string.IsNullOrEmpty(subPath) ? path : Path.Combine(path ?? "", subPath), foldersOnly);
        }

        public bool AllowBrowseLocal { get; set; }

        /// <summary>
        /// The SSH details apply to every later fetch until a local InitializeAsync overload clears
        /// the host.
        /// </summary>
        public async Task InitializeAsync(string host, int port, string userName, string password, string path, bool foldersOnly)
        {
            _host = host;
            _port = port;
            _userName = userName;
            _password = password;
            await InternalInitializeAsync(path, foldersOnly);
        }

        /// <summary>
        /// A new object is built for each request; without a host, only the path set by the caller
        /// is filled in.
        /// </summary>
        private BrowseCredentials GetCredentials()
        {
            BrowseCredentials loC = new BrowseCredentials();

            // are we accessing the UNC path from the config of a SSH server?
            if (string.IsNullOrEmpty(_host) is false)
            {
                loC.SSHHost = _host;
                loC.SSHPort = _port;
                loC.SSHUserName = _userName;
                loC.SSHPassword = _password;

                RequestCIFSCredentials?.Invoke(this, loC);
            }

            return loC;
        }

        /// <summary>
        /// Empties only the list; _lastResult and the start path are kept, so Refresh fetches the
        /// same folder again.
        /// </summary>
        public void Clear()
        {
            lvBrowse.Items.Clear();
        }

        /// <summary>
        /// Adds sub-items in column order Type, Ext, Date, Size. The row shows DisplayName rather
        /// than the raw file name, and the size is formatted by AsByteString with the pattern 0.00.
        /// </summary>
        private void AssginFileItem(ListViewItem lvItem, IObmenoArtifactProperties fileProps, long lLength, int iImageIndex)
        {
            lvItem.Text = fileProps.DisplayName;
            lvItem.SubItems.Add(fileProps.FileType);
            lvItem.SubItems.Add(fileProps.Extension);
            lvItem.SubItems.Add(fileProps.BackupDateString);
            lvItem.SubItems.Add(lLength.AsByteString("0.00"));
            lvItem.ImageIndex = iImageIndex;
            lvItem.Font = _fileFont;
        }

        private async void lvBrowse_MouseDoubleClickAsync(object sender, MouseEventArgs e)
        {
            // Only a single selected folder navigates; double-clicking a file or an item with no
            // entry does nothing.
            if (lvBrowse.SelectedItems.Count == 1)
            {
                // get the item that was double-clicked
                FileSystemEntry oItem = (FileSystemEntry)lvBrowse.SelectedItems[0].Tag;
                if (oItem is not null && oItem.IsFolder == true)
                {
                    // is it a folder, clear the list and
                    // populate items from new parent
                    await GetItemsAsync(oItem.FullPath);

                    BuildItemsList();
                }
            }
        }

        private void lvBrowse_SelectedIndexChanged(object sender, EventArgs e)
        {
            SelectionChanged?.Invoke(BasePath, RelativePath, SelectedFile);
        }

        public string BasePath { get { return _initialPath; } }

        /// <summary>
        /// String.Replace removes every occurrence of the start path, then leading backslashes are
        /// trimmed. For example, start c:\data and current c:\data\sub gives "\sub" and then "sub".
        /// </summary>
        public string RelativePath { get { return string.IsNullOrEmpty(_lastResult.Path) ? "" : _lastResult.Path.Replace(_initialPath, "").TrimStart('\\'); } }

        public string SelectedFile
        {
            get
            {
                // Returns an empty string unless exactly one item is selected. The value is the
                // entry's raw name, not the display name shown for artifact files.
                string sFileName = "";
                if (lvBrowse.SelectedItems.Count == 1)
                {
                    FileSystemEntry oItem = (FileSystemEntry)lvBrowse.SelectedItems[0].Tag;
                    sFileName = oItem?.Name;
                }

                return sFileName;
            }
        }

        private async void btnParent_Click(object sender, EventArgs e)
        {
            try
            {
                // Repeats the start-path check from BuildItemsList, so navigation never climbs
                // above the start path.
                if ((_initialPath.EnsureEndsWith(_sep) != _lastResult.Path.EnsureEndsWith(_sep)))
                {
                    //get the parent path
                    string parentPath = FileSystemEntry.GetParent(_lastResult.Path);

                    await GetItemsAsync(parentPath);
                    BuildItemsList();
                }
            }
            catch (Exception ex)
            {
                DialogProxy.ShowOK("Cannot browse to Parent", "Error", ex.Message, MessageBoxIcon.Error);
            }
        }

        private async void btnRefresh_Click(object sender, EventArgs e)
        {
            try
            {
                //clear and rebuild items list
                await GetItemsAsync(_lastResult?.Path ?? _initialPath);
                BuildItemsList();
            }
            catch (Exception ex)
            {
                DialogProxy.ShowOK("Cannot browse " + (_lastResult?.Path ?? _initialPath), "Error", ex.Message, MessageBoxIcon.Error);
            }
        }

        private void btnSelect_Click(object sender, EventArgs e)
        {
            // Reports the folder being shown, whatever item is selected.
            Selected?.Invoke(_lastResult.Path);
        }
    }
}
