/*
 * Provides shared validation and warning helpers for wizard forms built on frmBaseWorkForm, plus a
 * WizardControlBar docked at the bottom. The Check methods turn a failed condition into a message
 * and pass it to WarnWithMessageAndRespond, which decides whether a dialog appears and what the
 * caller gets back: true means carry on, false means stop. An empty message skips the dialog and
 * returns true. A non-empty message returns true only when override is allowed and the user
 * answers Yes. WarnAboutLicense works apart from this path and returns false, after an error
 * dialog, whenever a reason is given.
 */
using System;
using System.Windows.Forms;
using Obmeno.Core.Models;

namespace Obmeno
{
    /// <summary>
    /// A base wizard class for the Obmeno wizard pages
    /// </summary>
    public class WizardBase : frmBaseWorkForm
    {

        /// <summary>
        /// Navigation bar created in InitializeComponent and docked at the bottom; protected so
        /// derived wizard pages can reach its buttons.
        /// </summary>
        protected WizardControlBar wizControlBar;

        private System.ComponentModel.IContainer components = null;

        #region Constructor

        public WizardBase() : base()
        {
            InitializeComponent();
        }

        #endregion






        #region protected methods

        /// <summary>
        /// Appended to a warning only when the user may override, so the Yes/No dialog ends with
        /// this question after two line breaks.
        /// </summary>
        readonly string _continueAnyway = $"{Environment.NewLine}{Environment.NewLine}Are you sure you wish to continue?";

        /// <summary>
        /// Warns the user about a result and continues if allowable
        /// </summary>
        /// <param name="caption"></param>
        /// <param name="result"></param>
        /// <param name="allowOverride"></param>
        /// <returns></returns>
        protected bool WarnAndRespond(string caption, XenServerTestResult result, bool allowOverride)
        {
            string message = string.Empty;
            // Only a non-success result produces a message. For example, Success leaves it empty,
            // so the call below returns true without any dialog.
            if (result.Status != XenServerTestResult.ResultStatus.Success)
                message = result.Message;

            return WarnWithMessageAndRespond(caption, message, allowOverride);
        }

        /// <summary>
        /// Warns the user with a message (if allowed)
        /// </summary>
        /// <param name="caption"></param>
        /// <param name="message"></param>
        /// <param name="allowOverride"></param>
        /// <returns></returns>
        protected bool WarnWithMessageAndRespond(string caption, string message, bool allowOverride)
        {
            // Starts as Yes so that an empty or null message falls straight through to a true
            // result.
            var result = DialogResult.Yes;

            if (!string.IsNullOrEmpty(message))
            {
                if (allowOverride)
                {
                    // For example, "Disk low" becomes "Disk low", a blank line, then the question;
                    // Yes returns true and No returns false.
                    message += _continueAnyway;
                    result = DialogProxy.ShowYesNo(caption, "Warning", message, MessageBoxIcon.Warning);
                }
                else
                {
                    // When no override is allowed, an OK-only dialog is shown and the result
                    // counts as false below.
                    DialogProxy.ShowOK(caption, "Warning", message, MessageBoxIcon.Warning);
                    result = DialogResult.No;
                }
            }

            // Both Yes and OK mean continue. A warning without override, once acknowledged,
            // returns false.
            return result == DialogResult.Yes || result == DialogResult.OK;
        }

        /// <summary>
        /// Show a message if the current operation is restricted
        /// </summary>
        /// <param name="reason"></param>
        /// <returns></returns>
        protected bool WarnAboutLicense(string reason)
        {
            if (!string.IsNullOrEmpty(reason))
            {
                // The reason is used as a format string, with {0} replaced by the product name;
                // literal braces in it would make string.Format throw a FormatException.
                reason = string.Format(reason, Melvevan.Libraries.VelviTia.General.ProductName);
                DialogProxy.ShowOK("License restriction encountered.", "Not Licensed", reason, MessageBoxIcon.Error);
                // Any non-empty reason blocks the step regardless of override, because the dialog
                // offers only OK.
                return false;
            }

            return true;
        }

        /// <summary>
        /// Check the schedule it see if it's valid
        /// </summary>
        /// <param name="schedule"></param>
        /// <param name="allowOverride"></param>
        /// <returns></returns>
        protected bool CheckSchedule(JobSchedule schedule, bool allowOverride)
        {
            // Validity is decided entirely by JobSchedule.IsSetupValid; on failure, the usual
            // override rules of WarnWithMessageAndRespond decide the result.
            if (!schedule.IsSetupValid())
            {
                return WarnWithMessageAndRespond("Location Check", "The Schedule settings do not appear to be correct. If you have selected 'Weekly' Backups, make sure at least one day is selected.", allowOverride);
            }

            return true;
        }

        /// <summary>
        /// Returns true whenever an item is selected. With nothing selected, silent mode returns
        /// false with no dialog; otherwise the result is true only if override is allowed and the
        /// user answers Yes.
        /// </summary>
        protected bool CheckSRSelection(SRList srList, bool allowOverride, bool silent = false)
        {
            bool ok = false;
            if (srList.SelectedItem == null)
            {
                if (!silent)
                    ok = WarnWithMessageAndRespond("Nothing Selected", "You have not selected a Storage Location to use.", allowOverride);
            }
            else
                ok = true;

            return ok;

        }

        protected bool CheckVMSelection(VMList vmList, bool allowOverride)
        {
            var defaultMessage = "You have not selected any Virtual Machines or Templates to backup.";
            string message = string.Empty;
            
            // In dynamic-filter mode only the filter text counts and checked VMs are not looked
            // at; in manual mode, zero checked VMs produces the warning.
            if (vmList.UseDynamicFilter)
            {
                if (string.IsNullOrEmpty(vmList.DynamicFilter))
                    message = defaultMessage;
            }
            else if (vmList.CheckedVMs.Count == 0)
                message = defaultMessage;

            // An empty message here means a valid selection and returns true with no dialog.
            return WarnWithMessageAndRespond("Nothing Selected", message, allowOverride);
        }

        #endregion

        #region Protected

        /// <summary>
        /// Disposes the designer container when disposing and one exists, then always lets the base
        /// form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        # region Designer Generated

        /// <summary>
        /// The 40-pixel control bar fills the bottom of the 933x519 client area. The SetChildIndex
        /// calls bring it and the inherited pnlWorking to the front of the z-order, with pnlWorking
        /// moved last so it sits on top.
        /// </summary>
        private void InitializeComponent()
        {
            this.wizControlBar = new WizardControlBar();
            this.pnlWorking.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblPleaseWait
            // 
            this.lblPleaseWait.Values.Text = "Please Wait";
            // 
            // pnlWorking
            // 
            this.pnlWorking.Location = new System.Drawing.Point(552, 395);
            this.pnlWorking.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            // 
            // wizControlBar
            // 
            this.wizControlBar.CancelEnabled = true;
            this.wizControlBar.CancelVisible = true;
            this.wizControlBar.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.wizControlBar.Location = new System.Drawing.Point(0, 479);
            this.wizControlBar.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.wizControlBar.Name = "wizControlBar";
            this.wizControlBar.NextEnabled = true;
            this.wizControlBar.OKEnabled = true;
            this.wizControlBar.OKVisible = true;
            this.wizControlBar.PreviousEnabled = false;
            this.wizControlBar.Size = new System.Drawing.Size(933, 40);
            this.wizControlBar.TabIndex = 26;
            // 
            // WizardBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(933, 519);
            this.Controls.Add(this.wizControlBar);
            this.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.Name = "WizardBase";
            this.Controls.SetChildIndex(this.wizControlBar, 0);
            this.Controls.SetChildIndex(this.pnlWorking, 0);
            this.pnlWorking.ResumeLayout(false);
            this.pnlWorking.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        #endregion


    }
}
