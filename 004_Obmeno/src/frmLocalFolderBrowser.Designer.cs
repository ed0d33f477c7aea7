using System.Drawing;
using System.Windows.Forms;
using Net = System.Net;
using Krypton.Toolkit;

namespace Obmeno
{
    public partial class frmLocalFolderBrowser
    {

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLocalFolderBrowser));
            this.TableLayoutPanel1 = new TableLayoutPanel();
            this.OK_Button = new KryptonButton();
            this.Cancel_Button = new KryptonButton();
            this.ucSSHBrowser = new ucFileBrowser();
            this.pnlFooter = new Panel();
            this.TableLayoutPanel1.SuspendLayout();
            this.pnlFooter.SuspendLayout();
            this.SuspendLayout();
            //
            // TableLayoutPanel1
            //
            this.TableLayoutPanel1.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            this.TableLayoutPanel1.ColumnCount = 2;
            this.TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50.0f));
            this.TableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50.0f));
            this.TableLayoutPanel1.Controls.Add(this.OK_Button, 0, 0);
            this.TableLayoutPanel1.Controls.Add(this.Cancel_Button, 1, 0);
            this.TableLayoutPanel1.Location = new System.Drawing.Point(744, 4);
            this.TableLayoutPanel1.Name = "TableLayoutPanel1";
            this.TableLayoutPanel1.RowCount = 1;
            this.TableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 50.0f));
            this.TableLayoutPanel1.Size = new System.Drawing.Size(146, 29);
            this.TableLayoutPanel1.TabIndex = 6;
            //
            // OK_Button
            //
            this.OK_Button.Anchor = AnchorStyles.None;
            this.OK_Button.Location = new System.Drawing.Point(3, 3);
            this.OK_Button.Name = "OK_Button";
            this.OK_Button.Size = new System.Drawing.Size(67, 23);
            this.OK_Button.TabIndex = 0;
            this.OK_Button.Values.Text = "OK";
            this.OK_Button.Click += new System.EventHandler(OK_Button_Click);
            //
            // Cancel_Button
            //
            this.Cancel_Button.Anchor = AnchorStyles.None;
            this.Cancel_Button.DialogResult = DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(76, 3);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(67, 23);
            this.Cancel_Button.TabIndex = 1;
            this.Cancel_Button.Values.Text = "Cancel";
            this.Cancel_Button.Click += new System.EventHandler(Cancel_Button_Click);
            //
            // ucSSHBrowser
            //
            this.ucSSHBrowser.AllowBrowseLocal = true;
            this.ucSSHBrowser.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            this.ucSSHBrowser.Location = new System.Drawing.Point(0, 0);
            this.ucSSHBrowser.Name = "ucSSHBrowser";
            this.ucSSHBrowser.Size = new System.Drawing.Size(900, 445);
            this.ucSSHBrowser.TabIndex = 5;
            //
            // pnlFooter
            //
            this.pnlFooter.BackColor = System.Drawing.Color.FromArgb(153, 180, 209);
            this.pnlFooter.Controls.Add(this.TableLayoutPanel1);
            this.pnlFooter.Dock = DockStyle.Bottom;
            this.pnlFooter.Location = new System.Drawing.Point(0, 449);
            this.pnlFooter.Name = "pnlFooter";
            this.pnlFooter.Padding = new Padding(3);
            this.pnlFooter.Size = new System.Drawing.Size(900, 36);
            this.pnlFooter.TabIndex = 18;
            //
            // frmLocalFolderBrowser
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(900, 485);
            this.Controls.Add(this.ucSSHBrowser);
            this.Controls.Add(this.pnlFooter);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(397, 369);
            this.Name = "frmLocalFolderBrowser";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Browse";
            this.Shown += this.frmSFTPBrowser_ShownAsync;
            this.TableLayoutPanel1.ResumeLayout(false);
            this.pnlFooter.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        internal TableLayoutPanel TableLayoutPanel1;
        private KryptonButton OK_Button;
        private KryptonButton Cancel_Button;
        private ucFileBrowser ucSSHBrowser;
        internal Panel pnlFooter;
    }
}
