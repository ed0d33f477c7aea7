using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Obmeno
{
    partial class PrepareRestoredNetworks
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ucNetworkMappingList = new NetworkMappingList();
            _dlgControl = new DialogControlBar();
            SuspendLayout();
            // 
            // ucNetworkMappingList
            // 
            ucNetworkMappingList.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;
            ucNetworkMappingList.BackColor = Color.White;
            ucNetworkMappingList.Location = new Point(14, 12);
            ucNetworkMappingList.Margin = new Padding(5, 3, 5, 3);
            ucNetworkMappingList.Name = "ucNetworkMappingList";
            ucNetworkMappingList.Size = new Size(570, 359);
            ucNetworkMappingList.TabIndex = 4;
            // 
            // _dlgControl
            // 
            _dlgControl.BackColor = SystemColors.Control;
            _dlgControl.CancelEnabled = true;
            _dlgControl.CancelVisible = false;
            _dlgControl.CloseEnabled = true;
            _dlgControl.CloseVisible = false;
            _dlgControl.Dock = DockStyle.Bottom;
            _dlgControl.Location = new Point(0, 363);
            _dlgControl.Margin = new Padding(5, 3, 5, 3);
            _dlgControl.Name = "_dlgControl";
            _dlgControl.OKEnabled = true;
            _dlgControl.OKVisible = true;
            _dlgControl.Padding = new Padding(0, 5, 12, 6);
            _dlgControl.Size = new Size(595, 39);
            _dlgControl.TabIndex = 5;
            _dlgControl.OKClicked += dlgControl_OKClicked;
            // 
            // PrepareRestoredNetworks
            // 
            AutoScaleDimensions = new SizeF(7F, 15F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.White;
            ClientSize = new Size(595, 402);
            ControlBox = false;
            Controls.Add(_dlgControl);
            Controls.Add(ucNetworkMappingList);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Margin = new Padding(4, 3, 4, 3);
            MaximizeBox = false;
            MinimizeBox = false;
            MinimumSize = new Size(470, 380);
            Name = "PrepareRestoredNetworks";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Network Mapping";
            TopMost = true;
            FormClosed += PrepareRestoredNetworks_FormClosed;
            Load += PrepareRestoredNetworks_Load;
            Shown += PrepareRestoredNetworks_ShownAsync;
            ResumeLayout(false);
        }

        #endregion

        internal NetworkMappingList ucNetworkMappingList;
        private DialogControlBar _dlgControl;

        internal DialogControlBar dlgControl
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dlgControl;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_dlgControl != null)
                {
                    _dlgControl.OKClicked -= dlgControl_OKClicked;
                }

                _dlgControl = value;
                if (_dlgControl != null)
                {
                    _dlgControl.OKClicked += dlgControl_OKClicked;
                }
            }
        }
    }
}
