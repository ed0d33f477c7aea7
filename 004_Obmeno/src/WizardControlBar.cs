/*
 * Provides a bar of Previous, Next, OK and Cancel buttons that a wizard host drives only through
 * events and properties. Each button click raises a matching event with no arguments, and raises
 * nothing when no handler is attached. The host sets enabled and visible state through the
 * properties, which read and write the buttons directly. MoveNext and MovePrevious let the host
 * step the wizard from code through the same click path.
 */
using System;
using System.Windows.Forms;

namespace Obmeno
{
    public partial class WizardControlBar : UserControl
    {
        /// <summary>
        /// These delegates take no arguments, so a handler learns only which button was pressed.
        /// </summary>
        public delegate void PreviousClickedEventHandler();

        public delegate void NextClickedEventHandler();

        public delegate void OKClickedEventHandler();

        public delegate void CancelClickedEventHandler();

        public event PreviousClickedEventHandler PreviousClicked;
        public event NextClickedEventHandler NextClicked;
        public event OKClickedEventHandler OKClicked;
        public event CancelClickedEventHandler CancelClicked;

        public WizardControlBar()
        {
            InitializeComponent();
            this.kbtnPrevious.Name = "kbtnPrevious";
            this.kbtnNext.Name = "kbtnNext";
            this.kbtnOK.Name = "kbtnOK";
            this.kbtnCancel.Name = "kbtnCancel";
        }

        private void kbtnPrevious_Click(object sender, EventArgs e)
        {
            PreviousClicked?.Invoke();
        }

        private void kbtnNext_Click(object sender, EventArgs e)
        {
            NextClicked?.Invoke();
        }

        private void kbtnOK_Click(object sender, EventArgs e)
        {
            OKClicked?.Invoke();
        }

        private void kbtnCancel_Click(object sender, EventArgs e)
        {
            CancelClicked?.Invoke();
        }

        public void MoveNext()
        {
            // A disabled Next button also blocks navigation from code, so a host that disables it
            // to hold a page stops MoveNext as well.
            if (NextEnabled)
                kbtnNext.PerformClick();
        }

        public void MovePrevious()
        {
            if (PreviousEnabled)
                kbtnPrevious.PerformClick();
        }

        /// <summary>
        /// Reads the live button state rather than a stored flag, so it always matches the button
        /// on screen.
        /// </summary>
        public bool NextEnabled
        {
            get => kbtnNext.Enabled;
            set => kbtnNext.Enabled = value;
        }

        /// <summary>
        /// The designer starts Previous disabled, so a host has to enable it once a page can go
        /// back.
        /// </summary>
        public bool PreviousEnabled
        {
            get => kbtnPrevious.Enabled;
            set => kbtnPrevious.Enabled = value;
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

        public bool NextVisible
        {
            get => kbtnNext.Visible;
            set => kbtnNext.Visible = value;
        }

        public bool PreviousVisible
        {
            get => kbtnPrevious.Visible;
            set => kbtnPrevious.Visible = value;
        }
    }
}
