/*
 * Tool window that only shows the filter help text set up by InitializeComponent.
 */
using System.Windows.Forms;

namespace Obmeno
{
    public partial class frmFilterTips : Krypton.Toolkit.KryptonForm
    {
        public frmFilterTips()
        {
            this.InitializeComponent();           
        }
    }
}
