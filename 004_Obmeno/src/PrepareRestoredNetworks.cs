/*
 * Shows a network mapping list for a restored VM and hands back the user's choices. The
 * constructor stores the VM reference and server details, and the Shown handler uses them to fill
 * the list with default mappings asynchronously. OK sets the dialog result and closes the form,
 * and FormClosed then copies the list's mappings into Mappings.
 */
using Krypton.Toolkit;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Obmeno.Core.Jobs;

namespace Obmeno
{
    public partial class PrepareRestoredNetworks : KryptonForm
    {
        private string _restoredVMRef;
        private ServerDetails _xenServerDetails;



        /// <summary>
        /// Filled in FormClosed however the form closes, so callers should check DialogResult to
        /// see whether OK was pressed.
        /// </summary>
        public List<NetworkMapping> Mappings { get; set; }

        public PrepareRestoredNetworks(string sRestoredVMRef, ServerDetails sourceServer)
        {
            InitializeComponent();
            _restoredVMRef = sRestoredVMRef;
            _xenServerDetails = sourceServer;

            dlgControl.Name = "dlgControl";
        }

        private void PrepareRestoredNetworks_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Get the mapping list
            Mappings = ucNetworkMappingList.GetMappings();
        }

        private async void PrepareRestoredNetworks_ShownAsync(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;
            // Lets the wait cursor paint before the awaited mapping work begins.
            Application.DoEvents();

            try
            {
                // Get networks
                await ucNetworkMappingList.BuildDefaultMappingAsync(_xenServerDetails, _restoredVMRef);
            }
            catch (Exception ex)
            {
                // The error is shown but not rethrown, so the dialog stays open.
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Restored whether or not the mapping load throws.
                Cursor = Cursors.Default;
            }
        }

        private void dlgControl_OKClicked()
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        private void PrepareRestoredNetworks_Load(object sender, EventArgs e)
        {
        }
    }
}
