/*
 * Shows a log as read-only text and marks search hits in yellow. A host first calls one of the
 * InitializeLog overloads: the file overload reads and joins the lines, and the text overload
 * fills the box, scrolls to the end, stores the path and line mode, and enables the search panel,
 * which starts disabled. A search runs from the search button, from Return in the search box, or
 * from the public DoSearch. Each search first clears all earlier highlights, then marks the new
 * ones. The link opens the stored file through the shell.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Files;
using System;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Obmeno
{
    public partial class ObmenoLogViewer : UserControl
    {
        #region Constants & Delegates

        private const int WM_VSCROLL = 277;
        private const int SB_PAGEBOTTOM = 7;

        #endregion

        #region Variables and Properties

        /// <summary>
        /// Set by InitializeLog and passed to every search; when true, a hit highlights its whole
        /// line instead of only the matched text.
        /// </summary>
        private bool _useLineMode = false;

        #endregion

        #region Constructor

        public ObmenoLogViewer()
        {
            InitializeComponent();
            this.klnkOpenLogFile.Name = "klnkOpenLogFile";
            this.ktxtSearchText.Name = "ktxtSearchText";
        }

        #endregion

        #region Event Handlers

        #region ktxtSearchText_KeyUp

        private void ktxtSearchText_KeyUp(object sender, KeyEventArgs e)
        {
            // Return goes through the search button's click, so the result label is updated the
            // same way as for a mouse click.
            if (e.KeyCode == Keys.Return)
            {
                this.btnHistorySearch.PerformClick();
            }
        }

        #endregion

        #region btnHistorySearchClear_Click

        private void btnHistorySearchClear_Click(object sender, EventArgs e)
        {
            this.ktxtSearchText.Text = "";
            this.klblResults.Text = "No Search Terms.";
            ClearSearch();
        }

        #endregion

        #region btnHistorySearch_Click

        private void btnHistorySearch_Click(object sender, EventArgs e)
        {
            var count = DoSearch(this.ktxtSearchText.Text, _useLineMode);
            this.klblResults.Text = $"Found {count} matches.";
        }

        #endregion

        #region klnkOpenLogFile_LinkClicked

        private void klnkOpenLogFile_LinkClicked(object sender, EventArgs e)
        {
            ProcessStartInfo psi = new ProcessStartInfo();
            // Tag holds the path given to InitializeLog; the link is disabled when that path was
            // null or empty.
            psi.FileName = (string)this.klnkOpenLogFile.Tag;
            // Shell execute opens the file with the program the system associates with its type.
            psi.UseShellExecute = true;
            Process.Start(psi);
        }

        #endregion

        #endregion

        #region Methods

        #region InitializeLog

        public void InitializeLog(string logFile, bool lineMode)
        {
            var seenLines = new System.Collections.Generic.List<string>();

            // A missing file leaves the list empty, so the box shows no text but the path is still
            // stored for the link.
            if (System.IO.File.Exists(logFile))
            {
                var data = FileHelpers.ReadLines(logFile);
                seenLines = new System.Collections.Generic.List<string>(data);

            }
            
            InitializeLog(seenLines.AsCharacterSeparated("\n"), logFile, lineMode);
        }

        public void InitializeLog(string logData, string logFile, bool lineMode)
        {
            _useLineMode = lineMode;
            this.rtfLog.SuspendLayout();
            if (String.IsNullOrEmpty(logData))
            {
                this.rtfLog.Text = "";
            }
            else
            {
                // Windows line endings become single \n characters, one character per break, so
                // character positions match the text the box holds.
                this.rtfLog.Text = logData.Replace(System.Environment.NewLine, "\n");
            }
            // Scrolls the box to its last page so the newest log lines show first.
            this.rtfLog.SelectionStart = this.rtfLog.TextLength;
            this.rtfLog.ScrollToCaret();
            this.rtfLog.ResumeLayout();
            this.klnkOpenLogFile.Tag = logFile;
            // The designer starts the search panel disabled and only this line enables it, so
            // searching needs a loaded log.
            this.pnlSearch.Enabled = true;
            this.klnkOpenLogFile.Enabled = !string.IsNullOrEmpty(logFile);
        }

        #endregion

        #region DoSearch

        /// <summary>
        /// Sets the search box text and clicks the search button, so a caller gets the same count
        /// label as a user search.
        /// </summary>
        public void DoSearch(string searchText)
        {
            this.ktxtSearchText.Text = searchText;
            this.btnHistorySearch.PerformClick();

        }
        #region Private methods

        private int DoSearch(string serachString, bool lineMode)
        {
            // Commas separate terms, so "error,warn" runs two searches and the count adds up the
            // hits of both.
            var terms = serachString.Split(',');
            var matches = 0;
            this.rtfLog.SuspendLayout();
            ClearSearch();
            foreach (var term in terms)
            {
                // The loop index is the position to search from; after each hit it is moved past
                // the match.
                for (var found = 0; found < rtfLog.TextLength; found++)
                {
                    var start = this.rtfLog.Find(term, found, RichTextBoxFinds.None);

                    if (start == -1)
                    { //not found
                        break;
                    }
                    else
                    {
                        // In line mode each hit still counts once, so two hits on one line add two
                        // to the count while the same line is highlighted.
                        if (lineMode)
                        {
                            //Find line
                            var line = this.rtfLog.GetLineFromCharIndex(start);
                            var lineStart = this.rtfLog.GetFirstCharIndexFromLine(line);
                            var lineEnd = this.rtfLog.GetFirstCharIndexFromLine(line + 1);
                            if (lineEnd == -1) lineEnd = this.rtfLog.TextLength;
                            this.rtfLog.Select(lineStart, lineEnd - lineStart);
                        }
                        else
                        {
                            this.rtfLog.Select(start, term.Length);
                        }
                        // Only the first hit scrolls into view, so the view stays on the first
                        // match of the first term that has one.
                        if (matches == 0) this.rtfLog.ScrollToCaret();
                        this.rtfLog.SelectionBackColor = Color.Yellow;

                        matches++;
                    }
                    // With the loop's found++ the next search starts at start + term.Length; for
                    // "aa" in "aaa" the hit at 0 moves the search to 2, so overlapping hits are
                    // not counted.
                    found = start + Math.Max(term.Length - 1, 0);
                }
            }

            this.rtfLog.ResumeLayout();
            return matches;
        }

        /// <summary>
        /// Selects all the text and paints it white, the box's background colour, which removes
        /// every yellow highlight.
        /// </summary>
        private void ClearSearch()
        {
            this.rtfLog.SelectionStart = 0;
            this.rtfLog.SelectAll();
            this.rtfLog.SelectionBackColor = Color.White;
        }

        #endregion

        #endregion

        #endregion
    }
}
