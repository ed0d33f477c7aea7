/*
 * Gives derived forms a counted busy indicator. StartWork and EndWork move one counter up and
 * down, and UpdateWork relabels, repositions and shows or hides the panel after each change. The
 * panel is placed only at those moments, from the form's size at that time. Both methods touch
 * controls directly, so they belong on the UI thread.
 */
using Krypton.Toolkit;

namespace Obmeno
{
    /// <summary>
    /// A form that shows a "please wait" panel while it has work running: each StartWork is matched
    /// by one EndWork, and the panel stays near the bottom-right corner while the count is above zero.
    /// </summary>
    public class frmBaseWorkForm : KryptonForm
    {
        /// <summary>
        /// Count of StartWork calls not yet matched by EndWork; the panel is shown only while it is
        /// above zero.
        /// </summary>
        private int _workLoad;

        protected Panel pnlWorking;
        protected ProgressBar pb;
        protected KryptonLabel lblPleaseWait;

        public frmBaseWorkForm()
        {
            pnlWorking = new Panel();
            pb = new ProgressBar();
            lblPleaseWait = new KryptonLabel();
            pnlWorking.SuspendLayout();
            SuspendLayout();
            pb.BackColor = Color.White;
            pb.Location = new Point(3, 31);
            pb.Name = "pb";
            pb.Size = new Size(307, 23);
            pb.Style = ProgressBarStyle.Marquee;
            lblPleaseWait.LabelStyle = LabelStyle.GroupBoxCaption;
            lblPleaseWait.Location = new Point(3, 3);
            lblPleaseWait.Name = "lblPleaseWait";
            lblPleaseWait.Size = new Size(80, 26);
            lblPleaseWait.Values.Text = "Please Wait";
            pnlWorking.BackColor = Color.White;
            pnlWorking.BorderStyle = BorderStyle.FixedSingle;
            pnlWorking.Controls.Add(lblPleaseWait);
            pnlWorking.Controls.Add(pb);
            pnlWorking.Name = "pnlWorking";
            pnlWorking.Size = new Size(315, 64);
            pnlWorking.Visible = false;
            Controls.Add(pnlWorking);
            pnlWorking.ResumeLayout(false);
            ResumeLayout(false);
        }

        protected void StartWork()
        {
            _workLoad++;
            UpdateWork();
        }

        protected void EndWork()
        {
            _workLoad--;
            UpdateWork();
        }

        private void UpdateWork()
        {
            if (_workLoad > 0)
            {
                lblPleaseWait.Text = $"Waiting for {_workLoad} task(s) to complete...";
                // Offsets are taken from the form's outer Width and Height. On a 1000 by 650 form,
                // the 315 by 64 panel lands at left 1000-315-24=661 and top 650-64-90=496.
                pnlWorking.Left = Width - pnlWorking.Width - 24;
                pnlWorking.Top = Height - pnlWorking.Height - 90;
                pnlWorking.Visible = true;
                // Puts the panel above any sibling control that overlaps that corner.
                pnlWorking.BringToFront();
            }
            else
            {
                lblPleaseWait.Text = "Complete";
                pnlWorking.Visible = false;
            }
        }
    }
}
