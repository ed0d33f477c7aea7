/*
 * Builds the multi-location browser dialog's designed layout, and closes the dialog with an OK or
 * Cancel result.
 */
using System.Windows.Forms;
using Krypton.Toolkit;
using Melvevan.Libraries.VelviTia;
using Obmeno.Core;
using Obmeno.Core.Models;

namespace Obmeno
{
    public partial class frmMultiBrowser : KryptonForm
    {
        public frmMultiBrowser()
        {
            InitializeComponent();
        }

        private void dlgControl_OKClicked()
        {
            // Set before Close so that ShowDialog returns OK to the caller.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void dlgControl_CancelClicked()
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        public void Initialize()
        {
        }
    }
}
