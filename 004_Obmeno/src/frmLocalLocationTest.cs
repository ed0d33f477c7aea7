/*
 * A modal dialog that shows a PathTestResult. The constructor hands the result to the embedded
 * LocationTest control, and the bar's OK button closes the form with DialogResult.OK.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Krypton.Toolkit;
using Obmeno.Controls.Locations;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno
{
    public class frmLocalLocationTest : KryptonForm
    {
        private DialogControlBar dlgControl;
        private LocationTest ucLocationTest;
        private IContainer components = null;

        public frmLocalLocationTest(PathTestResult result)
        {
            InitializeComponent();
            // This must come after InitializeComponent, which creates ucLocationTest.
            ucLocationTest.Initialize(result);
        }

        private void dlgControl_OKClicked()
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmLocalLocationTest));
            dlgControl = new DialogControlBar();
            ucLocationTest = new LocationTest();
            SuspendLayout();
            // 
            // dlgControl
            // 
            dlgControl.BackColor = SystemColors.Control;
            dlgControl.CancelEnabled = true;
            dlgControl.CancelVisible = false;
            dlgControl.CloseEnabled = true;
            dlgControl.CloseVisible = false;
            dlgControl.Dock = DockStyle.Bottom;
            dlgControl.Location = new Point(0, 352);
            dlgControl.Margin = new Padding(5, 3, 5, 3);
            dlgControl.Name = "dlgControl";
            dlgControl.OKEnabled = true;
            dlgControl.OKVisible = true;
            dlgControl.Padding = new Padding(0, 5, 12, 6);
            dlgControl.Size = new Size(629, 38);
            dlgControl.TabIndex = 69;
            dlgControl.OKClicked += new DialogControlBar.OKClickedEventHandler(dlgControl_OKClicked);
            // 
            // ucLocationTest
            // 
            ucLocationTest.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ucLocationTest.Location = new Point(7, 5);
            ucLocationTest.Name = "ucLocationTest";
            ucLocationTest.Size = new Size(610, 342);
            ucLocationTest.TabIndex = 70;
            // 
            // frmLocalLocationTest
            // 
            AutoScaleDimensions = new SizeF(7F, 15F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(629, 390);
            Controls.Add(ucLocationTest);
            Controls.Add(dlgControl);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Icon = (Icon)resources.GetObject("$this.Icon");
            Margin = new Padding(4, 3, 4, 3);
            MaximizeBox = false;
            MinimumSize = new Size(550, 426);
            Name = "frmLocalLocationTest";
            StartPosition = FormStartPosition.CenterParent;
            Text = "Location Test";
            ResumeLayout(false);
        }
    }
}
