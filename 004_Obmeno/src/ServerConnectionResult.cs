/*
 * Lists a connection test's outcome as two-column rows in a header-less details list. Populate
 * clears earlier rows first, so a repeated test replaces the list rather than adding to it. Add
 * drops any field whose value is null or empty.
 */
using Obmeno.Core.Models;

namespace Obmeno
{
    /// <summary>
    /// Shows the outcome of a server connection test: the status and message, and what the host
    /// reported about itself.
    /// </summary>
    public class ServerConnectionResult : UserControl
    {
        private readonly ListView lvResult = new ListView { Dock = DockStyle.Fill, View = View.Details, HeaderStyle = ColumnHeaderStyle.None, FullRowSelect = true };

        public ServerConnectionResult()
        {
            lvResult.Columns.Add("Item", 140);
            lvResult.Columns.Add("Value", 400);
            Controls.Add(lvResult);
        }

        public void Populate(XenServerTestResult result)
        {
            Reset();
            Add("Status", result.Status.ToString());
            Add("Message", result.Message);
            Add("Pool Master", result.PoolMaster);
            Add("Edition", result.Edition);
            Add("Version", result.ProductVersion);
            // A default DateTime counts as no date and gets no row; any other value is shown in
            // its short date form.
            if (result.BuildDate != default) Add("Build Date", result.BuildDate.ToShortDateString());
        }

        public void Reset()
        {
            lvResult.Items.Clear();
        }

        private void Add(string item, string value)
        {
            if (!string.IsNullOrEmpty(value)) lvResult.Items.Add(new ListViewItem(new[] { item, value }));
        }
    }
}
