using System;
using System.Windows.Forms;

namespace Obmeno
{
    public partial class DialogControlBar : UserControl
    {
        /// <summary>
        /// Handlers take no arguments, so subscribers cannot tell which control raised the click.
        /// </summary>
        public delegate void CloseClickedEventHandler();

        /// <summary>
        /// Raised whenever the Close button of this control is clicked.
        /// </summary>
        public event CloseClickedEventHandler CloseClicked;
        public delegate void OKClickedEventHandler();

        /// <summary>
        /// Raised whenever the OK button of this control is clicked.
        /// </summary>
        public event OKClickedEventHandler OKClicked;
        public delegate void CancelClickedEventHandler();

        /// <summary>
        /// Raised whenever the Cancel button of this control is clicked.
        /// </summary>
        public event CancelClickedEventHandler CancelClicked;

        /// <summary>
        /// Close is hidden by default; dialogs that want it must set CloseVisible.
        /// </summary>
        public DialogControlBar()
        {
            InitializeComponent();
        }

        /// <summary>
        /// With no subscriber the click is silently ignored.
        /// </summary>
        private void kbtnClose_Click(object sender, EventArgs e)
        {
            // If a CloseClicked delegate has been set
            if (CloseClicked != null)
            {
                // Pass event onto the user
                CloseClicked();
            }
        }

        /// <summary>
        /// With no subscriber the click is silently ignored; the bar does not set any DialogResult
        /// itself.
        /// </summary>
        private void kbtnOK_Click(object sender, EventArgs e)
        {
            // If a OKClicked delegate has been set
            if (OKClicked != null)
            {
                // Pass event onto the user
                OKClicked();
            }
        }

        /// <summary>
        /// With no subscriber the click is silently ignored; closing the dialog is left to the
        /// subscriber.
        /// </summary>
        private void kbtnCancel_Click(object sender, EventArgs e)
        {
            // If a CancelClicked delegate has been set
            if (CancelClicked != null)
            {
                // Pass event onto the user
                CancelClicked();
            }
        }

        /// <summary>
        /// These properties only proxy the buttons' Enabled state and hold no value of their own.
        /// </summary>
        public bool CloseEnabled
        {
            get => kbtnClose.Enabled;
            set => kbtnClose.Enabled = value;
        }

        public bool OKEnabled
        {
            get => kbtnOK.Enabled;
            set => kbtnOK.Enabled = value;
        }

        public bool CancelEnabled
        {
            get => kbtnCancel.Enabled;
            set => kbtnCancel.Enabled = value;
        }

        /// <summary>
        /// Visibility is passed straight to the button; as the buttons dock right, hiding one
        /// shifts the others.
        /// </summary>
        public bool OKVisible
        {
            get => kbtnOK.Visible;
            set => kbtnOK.Visible = value;
        }

        public bool CancelVisible
        {
            get => kbtnCancel.Visible;
            set => kbtnCancel.Visible = value;
        }

        public bool CloseVisible
        {
            get => kbtnClose.Visible;
            set => kbtnClose.Visible = value;
        }
    }
}
