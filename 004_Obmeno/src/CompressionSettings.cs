/*
 * Lets the user pick one of four compression modes (none, client, server, or client and server)
 * and a ZStandard option, and keeps a client compression level edited through a separate dialog.
 * Callers limit the modes with SetAllowedCompression, load a state with SetCompressionScenario or
 * the boolean properties, and read it back through the same properties. ResolvedInvalidSettings
 * moves a checked but disabled mode to no compression, and each option's change event re-enables
 * only the advanced link of the checked, enabled mode.
 */
using System;
using System.Windows.Forms;

namespace Obmeno
{
    public partial class CompressionSettings : UserControl
    {
        public CompressionSettings()
        {
            InitializeComponent();
        }

        /// <summary>
        /// No control shows this value. SetCompressionScenario seeds it, and the advanced dialog
        /// replaces it when that dialog closes with OK.
        /// </summary>
        public int CompressionLevel { get; set; }

        public bool AllowZStandard
        {
            get { return kchkAllowZSTD.Checked; }
            set { kchkAllowZSTD.Checked = value; }
        }

        public bool NoCompression
        {
            get { return optNoCompression.Checked; }
            set { optNoCompression.Checked = value; }
        }

        public bool ServerCompression
        {
            get { return optServerCompression.Checked; }
            set { optServerCompression.Checked = value; }
        }

        public bool ClientCompression
        {
            get { return optClientCompression.Checked; }
            set { optClientCompression.Checked = value; }
        }

        public bool ClientAndServerCompression
        {
            get { return optClientAndServerCompression.Checked; }
            set { optClientAndServerCompression.Checked = value; }
        }

        /// <summary>
        /// Maps the two flags onto one option: (false,false) is none, (false,true) is client,
        /// (true,false) is server and (true,true) is both. For example, (true, false, 5, false)
        /// checks the server option, stores level 5 and clears the ZStandard box.
        /// </summary>
        public void SetCompressionScenario (bool server, bool client, int clientLevel, bool allowZStandard)
        {
            CompressionLevel = clientLevel;
            kchkAllowZSTD.Checked = allowZStandard;

            if (!server && !client)
            {
                optNoCompression.Checked = true;
            }
            else if (!server && client)
            {
                optClientCompression.Checked = true;
            }
            else if (server && !client)
            {
                optServerCompression.Checked = true;
            }
            else if (server && client)
            {
                optClientAndServerCompression.Checked = true;
            }
        }

        private void AdvancedCompression_LinkClicked(object sender, EventArgs e)
        {
            using (frmCompressionLevel frm = new frmCompressionLevel())
            {
                frm.CompressionLevel = CompressionLevel;

                // Any result other than OK leaves the stored level unchanged.
                if (frm.ShowDialog() == DialogResult.OK)
                {
                    CompressionLevel = frm.CompressionLevel;
                }
            }
        }

        /// <summary>
        /// Reads the Enabled flags that SetAllowedCompression sets, so it reflects the allowed
        /// modes only when it is called after that method.
        /// </summary>
        internal void ResolvedInvalidSettings()
        {
            // Bump out invalid layout schemes to no compression
            if (optClientCompression.Checked && optClientCompression.Enabled == false)
                optNoCompression.Checked = true;

            if (optServerCompression.Checked && optServerCompression.Enabled == false)
                optNoCompression.Checked = true;

            if (optClientAndServerCompression.Checked && optClientAndServerCompression.Enabled == false)
                optNoCompression.Checked = true;

            // Enable advanced link only when the compression type supports it.
            lnkClientAdvCompr.Enabled = optClientCompression.Enabled && optClientCompression.Checked;
            lnkCLientServerAdvCompr.Enabled = optClientAndServerCompression.Enabled && optClientAndServerCompression.Checked;
        }

        internal void SetAllowedCompression(bool allowServer, bool allowClient, bool allowBoth)
        {
            optClientCompression.Enabled = allowClient;
            optServerCompression.Enabled = allowServer;
            optClientAndServerCompression.Enabled = allowBoth;
        }

        /// <summary>
        /// The designer wires this to the CheckedChanged event of all four options, so the links
        /// follow every change.
        /// </summary>
        private void optNoCompression_CheckedChanged(object sender, EventArgs e)
        {
            // Enable advanced link only when the compression type supports it.
            lnkClientAdvCompr.Enabled = optClientCompression.Enabled && optClientCompression.Checked;
            lnkCLientServerAdvCompr.Enabled = optClientAndServerCompression.Enabled && optClientAndServerCompression.Checked;
        }
    }
}
