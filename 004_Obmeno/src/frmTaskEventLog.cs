/*
 * Read-only dialog that lists scheduled-task events, newest first, with a context menu that copies
 * one row to the clipboard. The constructor sorts the events into its own list, the Shown handler
 * fills the list view from that list, and the OK button closes the dialog. The Copy item is
 * enabled only when exactly one row is selected.
 */
using static Obmeno.Core.ScheduleTaskManager;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Krypton.Toolkit;

namespace Obmeno
{
    public class frmTaskEventLog : KryptonForm
    {
        private List<BasicTaskEvents> _eventLogs;

        internal ImageList il16;
        internal ListView lvEvents;
        internal ColumnHeader colDate;
        internal ColumnHeader colLevel;
        internal ColumnHeader colDescription;
        internal ColumnHeader colEventIdMessage;
        private ContextMenuStrip _cmsCopy;
        private ToolStripMenuItem _CopyToolStripMenuItem;
        private DialogControlBar dlgControl;
        private IContainer components = null;

        public frmTaskEventLog(List<BasicTaskEvents> eventLogs)
        {
            InitializeComponent();
            // The events are sorted by EventDate, descending, into a new list, so the newest event
            // appears at the top when rows are added in order on Shown.
            _eventLogs = eventLogs.OrderByDescending(x => x.EventDate).ToList();
        }

        internal ContextMenuStrip cmsCopy
        {
            get { return _cmsCopy; }
            // The handler is removed from the old menu before it is attached to the new one, so a
            // replaced menu keeps no Opening subscription.
            set
            {
                if (_cmsCopy != null)
                    _cmsCopy.Opening -= cmsCopy_Opening;

                _cmsCopy = value;

                if (_cmsCopy != null)
                    _cmsCopy.Opening += cmsCopy_Opening;
            }
        }

        internal ToolStripMenuItem CopyToolStripMenuItem
        {
            get { return _CopyToolStripMenuItem; }
            set
            {
                if (_CopyToolStripMenuItem != null)
                    _CopyToolStripMenuItem.Click -= CopyToolStripMenuItem_Click;

                _CopyToolStripMenuItem = value;

                if (_CopyToolStripMenuItem != null)
                    _CopyToolStripMenuItem.Click += CopyToolStripMenuItem_Click;
            }
        }

        private void frmTaskEventLog_Shown(object sender, EventArgs e)
        {
            ListViewItem lvi;

            foreach (BasicTaskEvents logEvent in _eventLogs)
            {
                lvi = lvEvents.Items.Add(logEvent.EventDate.ToString());
                // Sub-items follow the column order set in InitializeComponent: Date, Level,
                // Standard Message, Description.
                lvi.SubItems.Add(logEvent.Level);
                lvi.SubItems.Add(logEvent.StandardEventIdMessage);
                lvi.SubItems.Add(logEvent.Message);

                // A case-insensitive substring match picks the il16 icon. Error is tested first,
                // so a level such as "Error, Warning" gets index 3 (error circle), a level
                // containing only "warning" gets 2, and anything else gets 0 (info).
                if (logEvent.Level.ToLower().Contains("error"))
                {
                    lvi.ImageIndex = 3;
                }
                else if (logEvent.Level.ToLower().Contains("warning"))
                {
                    lvi.ImageIndex = 2;
                }
                else
                {
                    lvi.ImageIndex = 0;
                }
            }

            // Every column is resized to fit its content after all rows exist, which replaces the
            // widths set in InitializeComponent.
            lvEvents.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
        }

        private void cmsCopy_Opening(object sender, CancelEventArgs e)
        {
            CopyToolStripMenuItem.Enabled = lvEvents.SelectedItems.Count == 1;
        }

        private void CopyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (lvEvents.SelectedItems.Count == 1)
            {
                var lvi = lvEvents.SelectedItems[0];
                string clipText = "";

                // The first sub-item is the item text (the date), so the copied text holds all
                // four columns with a tab after each field, trailing tab included; a row of date,
                // Error, message, description becomes those four values each followed by a tab.
                foreach (ListViewItem.ListViewSubItem si in lvi.SubItems.Cast<ListViewItem.ListViewSubItem>())
                    clipText += si.Text + "\t";

                Clipboard.SetText(clipText);
            }
        }

        /// <summary>
        /// Handles the OKClicked event of the dlgControl control.
        /// </summary>
        private void dlgControl_OKClicked()
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmTaskEventLog));
            il16 = new ImageList(components);
            lvEvents = new ListView();
            colDate = new ColumnHeader();
            colLevel = new ColumnHeader();
            colEventIdMessage = new ColumnHeader();
            colDescription = new ColumnHeader();
            _cmsCopy = new ContextMenuStrip(components);
            _CopyToolStripMenuItem = new ToolStripMenuItem();
            dlgControl = new DialogControlBar();
            _cmsCopy.SuspendLayout();
            SuspendLayout();
            // 
            // il16
            // 
            il16.ImageStream = (ImageListStreamer)resources.GetObject("il16.ImageStream");
            il16.TransparentColor = Color.Transparent;
            il16.Images.SetKeyName(0, "info16.png");
            il16.Images.SetKeyName(1, "success16.png");
            il16.Images.SetKeyName(2, "warningcircle16.png");
            il16.Images.SetKeyName(3, "errorcircle16.png");
            il16.Images.SetKeyName(4, "fail16.png");
            // 
            // lvEvents
            // 
            lvEvents.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvEvents.BorderStyle = BorderStyle.FixedSingle;
            lvEvents.Columns.AddRange(new ColumnHeader[] { colDate, colLevel, colEventIdMessage, colDescription });
            lvEvents.ContextMenuStrip = _cmsCopy;
            lvEvents.FullRowSelect = true;
            lvEvents.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            lvEvents.HideSelection = false;
            lvEvents.Location = new Point(10, 10);
            lvEvents.Name = "lvEvents";
            lvEvents.Size = new Size(791, 305);
            lvEvents.SmallImageList = il16;
            lvEvents.TabIndex = 1;
            lvEvents.UseCompatibleStateImageBehavior = false;
            lvEvents.View = View.Details;
            // 
            // colDate
            // 
            colDate.Text = "Date";
            colDate.Width = 117;
            // 
            // colLevel
            // 
            colLevel.Text = "Level";
            colLevel.Width = 88;
            // 
            // colEventIdMessage
            // 
            colEventIdMessage.Text = "Standard Message";
            colEventIdMessage.Width = 270;
            // 
            // colDescription
            // 
            colDescription.Text = "Description";
            colDescription.Width = 442;
            // 
            // _cmsCopy
            // 
            _cmsCopy.Font = new Font("Segoe UI", 9F);
            _cmsCopy.Items.AddRange(new ToolStripItem[] { _CopyToolStripMenuItem });
            _cmsCopy.Name = "_cmsCopy";
            _cmsCopy.Size = new Size(103, 26);
            _cmsCopy.Opening += cmsCopy_Opening;
            // 
            // _CopyToolStripMenuItem
            // 
            _CopyToolStripMenuItem.Name = "_CopyToolStripMenuItem";
            _CopyToolStripMenuItem.Size = new Size(102, 22);
            _CopyToolStripMenuItem.Text = "Copy";
            _CopyToolStripMenuItem.Click += CopyToolStripMenuItem_Click;
            // 
            // dlgControl
            // 
            dlgControl.CancelEnabled = true;
            dlgControl.CancelVisible = false;
            dlgControl.CloseEnabled = true;
            dlgControl.CloseVisible = false;
            dlgControl.Dock = DockStyle.Bottom;
            dlgControl.Location = new Point(0, 321);
            dlgControl.Name = "dlgControl";
            dlgControl.OKEnabled = true;
            dlgControl.OKVisible = true;
            dlgControl.Padding = new Padding(0, 4, 10, 5);
            dlgControl.Size = new Size(813, 33);
            dlgControl.TabIndex = 68;
            dlgControl.OKClicked += new DialogControlBar.OKClickedEventHandler(dlgControl_OKClicked);
            // 
            // frmTaskEventLog
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(813, 354);
            Controls.Add(dlgControl);
            Controls.Add(lvEvents);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmTaskEventLog";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Scheduled Task Event Log";
            Shown += frmTaskEventLog_Shown;
            _cmsCopy.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
