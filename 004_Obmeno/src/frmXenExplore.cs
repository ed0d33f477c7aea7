/*
 * Lets the user enter hypervisor server details, test the connection and browse the server's
 * objects in a tree list. Populate runs a connection test and, on success, builds an explorer tree
 * whose preparation runs off the UI thread, then hands its roots to the tree list. Children are
 * fetched only when a branch expands, through getters attached to the tree list, and each scan or
 * fetch is bracketed by StartWork and EndWork. A context menu offers copying the clicked cell's
 * text and refreshing the selected node, and the toolbar buttons reuse those handlers.
 */
using Obmeno.Core.Explorer;
using Obmeno.Core.Settings;

namespace Obmeno;

public partial class frmXenExplore : frmBaseWorkForm
{
    /// <summary>
    /// Created on first row formatting and disposed with the form.
    /// </summary>
    private Font _fontBold;
    private Font _fontItalic;
    public frmXenExplore()
    {
        InitializeComponent();
        
        // Resets designer names to the field names; cmsMain, for example, is named _cmsMain by the
        // designer.
        CloseToolStripMenuItem.Name = nameof(CloseToolStripMenuItem);
        tlv.Name = nameof(tlv);
        cmsMain.Name = nameof(cmsMain);
        CopyValueToolStripMenuItem.Name = nameof(CopyValueToolStripMenuItem);
        RefreshToolStripMenuItem.Name = nameof(RefreshToolStripMenuItem);
    }

    private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
    {
        Close();
    }

    private async void kbtnPopulate_Click(object sender, EventArgs e)
    {
        Obmeno.Core.Models.XenServerTestResult result = await ucXenServerDetails.PerformTestAsync(true);

        // Any status other than Success leaves the tree unchanged.
        if (result.Status == Obmeno.Core.Models.XenServerTestResult.ResultStatus.Success)
        {
            await PopulateAsync(ucXenServerDetails.Server, ucXenServerDetails.Port, ucXenServerDetails.Username,
                ucXenServerDetails.Password);
        }
    }
    public async Task PopulateAsync(string sServer, int iPort, string sUserName, string sPassword)
    {
        XenExplorerTree xenTree = new XenExplorerTree(sServer,
            iPort, sUserName, sPassword);

        // The scan events can be raised from the worker thread running Prepare, so they are
        // marshalled to the UI thread before touching the form.
        xenTree.StartScan += (s, e) => Invoke(() => StartWork());
        xenTree.EndScan += (s, e) => Invoke(() => EndWork());

        await Task.Run(xenTree.Prepare);
        // Both getters must be set before SetObjects so the tree list can ask each root whether it
        // is expandable and load its children on demand.
        tlv.CanExpandGetter = delegate (object model) { return ((BaseBinder)model).HasChildren; };
        tlv.ChildrenGetter = delegate (object model)
        {
            Invoke(() => StartWork());
            var firstOrDefault = ((BaseBinder)model).GetChildren;
            Invoke(() => EndWork());

            return firstOrDefault;
        };
        tlv.SetObjects(xenTree.Roots);

        tlv.AutoResizeColumns();
    }

    private void tlv_Expanded(object sender, BrightIdeasSoftware.TreeBranchExpandedEventArgs e)
    {
        tlv.AutoResizeColumns();
    }

    private void tlv_Collapsed(object sender, BrightIdeasSoftware.TreeBranchCollapsedEventArgs e)
    {
        tlv.AutoResizeColumns();
    }

    private void tlv_FormatRow(object sender, BrightIdeasSoftware.FormatRowEventArgs e)
    {
        BaseBinder binder = (BaseBinder) e.Model;

        _fontItalic ??= new Font(tlv.Font, FontStyle.Italic);
        _fontBold ??= new Font(tlv.Font, FontStyle.Bold);
                
        // Rows whose image index is 0 are drawn in italics; all others keep the list's font.
        if (binder.ImageIndex == 0)
        {
            e.Item.Font = _fontItalic;
        }
    }

    private void frmXenExplore_Load(object sender, EventArgs e)
    {
        ucXenServerDetails.Initialize(ObmenoCoreSettings.Instance.SavedServers);
    }

        private void cmsMain_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            var item = (BaseBinder) tlv.SelectedObject;
            var accessibleItems = 0;

            // Hit-tests the current mouse position, so the copied text is that of the cell under
            // the cursor, not necessarily the Name column.
            ListViewHitTestInfo clickInfo = tlv.HitTest(tlv.PointToClient(System.Windows.Forms.Control.MousePosition));

            if (item != null)
            {

                var sValue = clickInfo.SubItem?.Text;

                if (!string.IsNullOrEmpty(sValue))
                {
                    // Clicking a cell showing vm1 gives the item text Copy 'vm1' to Clipboard; the
                    // Tag keeps the raw value for the click handler.
                    CopyValueToolStripMenuItem.Text = "Copy '" + sValue + "' to Clipboard";
                    CopyValueToolStripMenuItem.Visible = true;
                    CopyValueToolStripMenuItem.Tag = sValue;
                    
                    accessibleItems++;
                }
                else
                {
                    CopyValueToolStripMenuItem.Visible = false;
                }

                if (item.CanRefresh())
                {
                    RefreshToolStripMenuItem.Visible = true;
                    accessibleItems++;
                }
                else
                {
                    RefreshToolStripMenuItem.Visible = false;
                }
            }
            else
            {
                CopyValueToolStripMenuItem.Visible = false;
            }

            // When no item was made visible, for example nothing selected, the menu does not open
            // at all.
            e.Cancel = accessibleItems == 0;
        }

    private void CopyValueToolStripMenuItem_Click(object sender, EventArgs e)
    {
        Clipboard.SetText((string) CopyValueToolStripMenuItem.Tag);
    }

    private void RefreshToolStripMenuItem_Click(object sender, EventArgs e)
    {
        var item = (BaseBinder) tlv.SelectedObject;
            
        if (item != null)
        {
            item.Refresh();
        }
            
        // Redraws the selected row so refreshed values appear.
        tlv.UpdateObject(tlv.SelectedObject);
    }

    private async void tsbTest_Click(object sender, EventArgs e)
    {
        _ = await ucXenServerDetails.PerformTestAsync(false);
    }

    private void tsbPopulate_Click(object sender, EventArgs e)
    {
        // Shares the panel button's test-then-populate path.
        kbtnPopulate.PerformClick();
    }

    private void tsbRefresh_Click(object sender, EventArgs e)
    {
        RefreshToolStripMenuItem.PerformClick();
    }
}
