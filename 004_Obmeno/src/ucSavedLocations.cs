/*
 * A user control that lists the saved locations from ObmenoCoreSettings in a virtual-mode
 * FastObjectListView and lets the user add, edit or remove them. The list stays empty until
 * Initialize is called. Initialize chooses which buttons show, styles the header and calls
 * BuildList, which binds the list and counts how many backup jobs refer to each location. Add,
 * edit and remove save the settings singleton immediately, and add and remove also rebuild the
 * list. Selection changes raise SelectedLocationChanged and toggle the Edit and Remove buttons.
 * Callers read SelectedLocation or preselect a row by id or by root path.
 */
using BrightIdeasSoftware;
using Melvevan.Libraries.VelviTia;
using Melvevan.Libraries.VelviTia.CustomSettings;
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Obmeno.Core;
using Obmeno.Core.Jobs;
using Obmeno.Core.Settings;

namespace Obmeno;

/// <summary>
/// Display all Saved locations
/// </summary>
public class ucSavedLocations : UserControl
{
    #region Events

    /// <summary>
    /// Raised when the selection has changed
    /// </summary>
    public event EventHandler SelectedLocationChanged;

    #endregion

    #region Constructor

    public ucSavedLocations()
    {
        InitializeComponent();
    }

    #endregion

    private BrightIdeasSoftware.FastObjectListView olvSavedLocations;
    internal BrightIdeasSoftware.OLVColumn olvcRootPath;
    internal BrightIdeasSoftware.OLVColumn olvcType;
    internal BrightIdeasSoftware.OLVColumn olvcDomain;
    internal Panel pnl;
    private Krypton.Toolkit.KryptonButton kbtnRemove;
    private Krypton.Toolkit.KryptonButton kbtnAdd;
    /// <summary>
    /// Images used by the ImageGetters, by index: 0 folder, 1 XenServer, 2 unselected circle, 3
    /// selected circle, as keyed in InitializeComponent.
    /// </summary>
    internal ImageList il16;
    private Krypton.Toolkit.KryptonButton kbtnEdit;
    internal OLVColumn olvcUserName;
    internal OLVColumn olvcPassword;
    internal OLVColumn olvcDisplayName;
    private Krypton.Toolkit.KryptonButton kbtnInlineTest;
    private OLVColumn olvcUsage;
    private System.ComponentModel.IContainer components = null;
    
    #region Public Methods

    /// <summary>
    /// Initialize the control
    /// </summary>
    public void Initialize(bool showEdit = true, bool showRemove = true)
    {
        kbtnEdit.Visible = showEdit;
        kbtnRemove.Visible = showRemove;
        olvSavedLocations.ConfigureStandardOptions(null, null);
        // Every column is held to at least 50 pixels, and then the path column is raised to 100.
        this.olvSavedLocations.SetMinimumColumnWidths(50);
        this.olvcRootPath.MinimumWidth = 100;

        olvSavedLocations.HeaderFormatStyle = new HeaderFormatStyle();
        olvSavedLocations.HeaderFormatStyle.SetBackColor(Color.FromArgb(246, 248, 252));  // light blue

        // The list is bound before its columns are sized to fit the content.
        BuildList();
        olvSavedLocations.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
    }

    #endregion

    #region Private methods

    /// <summary>
    /// Build the list of all saved locations
    /// </summary>
    private void BuildList()
    {
        // Remove starts disabled after each rebuild; the selection handler enables it again once
        // exactly one row is selected.
        kbtnRemove.Enabled = false;

        // Shows a filled circle (image 3) on the selected row and an empty circle (image 2) on
        // every other row.
        olvcDisplayName.ImageGetter = delegate (object row)
        {
            if (olvSavedLocations.SelectedObject == row)
                return 3;
            return 2;
        };

        // Local file-system locations get the folder icon (0); every other location gets the
        // XenServer icon (1).
        olvcType.ImageGetter = delegate (object row)
        {
            SavedLocation location = (SavedLocation)row;
            if (location.IsLocalFileSystem)
                return 0;
            return 1; // xenserver
        };


        // Binds the settings collection itself, sorted descending by root path; the Usage column
        // reads the UsageCount values set just below.
        this.olvSavedLocations.PopulateObjects(ObmenoCoreSettings.Instance.SavedLocations, olvcRootPath, SortOrder.Descending, ColumnHeaderAutoResizeStyle.None);

        // First, get all the backup jobs that use a Saved Location
        var savedServerJobs = JobManager.GetJobs(ObmenoJob.JobTypeEnum.Backup).Where(x => x.Backup.SavedLocationId != null);

        // Now count them....                   
        foreach (var savedLocation in ObmenoCoreSettings.Instance.SavedLocations)
        {
            // Counts backup jobs whose SavedLocationId equals this location's id. For example,
            // three such jobs give a UsageCount of 3, which later blocks removal. The deferred job
            // query is re-enumerated for each location.
            var usage = savedServerJobs.Select(x => x.Backup.SavedLocationId);
            savedLocation.UsageCount = usage.Count(x => x == savedLocation.Id);
        }

        olvSavedLocations.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);

    }

    #endregion


    #region Properties


    public SavedLocation SelectedLocation
    {
        get
        {
            // Returns null for zero or several selected rows, so callers only ever get one
            // location or none.
            if (olvSavedLocations.SelectedIndices.Count != 1)
                return null;

            return (SavedLocation)olvSavedLocations.SelectedObject;
        }
    }


    #endregion

    #region Gui events

    private void olvSavedServers_SelectionChanged(object sender, EventArgs e)
    {
        // Subscribers are notified before the buttons update, on every selection change, including
        // when the selection is cleared.
        SelectedLocationChanged?.Invoke(this, new EventArgs());

        if (SelectedLocation != null)
        {
            kbtnRemove.Enabled = true;
            kbtnEdit.Enabled = true;
        }
        else
        {
            kbtnEdit.Enabled = false;
            kbtnRemove.Enabled = false;
        }
    }

    /// <summary>
    /// Edit the selected saved location
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void kbtnEdit_Click(object sender, EventArgs e)
    {
        using (frmSavedLocationEdit f = new frmSavedLocationEdit(this.SelectedLocation))
        {
            // On OK the row is redrawn, reselected and saved at once; Cancel leaves both the list
            // and the settings untouched.
            if (f.ShowDialog() == DialogResult.OK)
            {
                olvSavedLocations.UpdateObject(f.SelectedLocation);
                olvSavedLocations.SelectedObject = f.SelectedLocation;
                olvSavedLocations.AutoResizeColumns();
                ObmenoCoreSettings.Instance.Save();
            }
        }
    }

    /// <summary>
    /// Add a new saved location
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void kbtnAdd_Click(object sender, EventArgs e)
    {
        using (frmSavedLocationEdit f = new frmSavedLocationEdit(null))
        {
            // Null asks the dialog for a new location. On OK it is appended and saved, and the
            // list is rebuilt so the new object exists in the view before it is selected.
            f.SelectedLocation = null;
            if (f.ShowDialog() == DialogResult.OK)
            {
                ObmenoCoreSettings.Instance.SavedLocations.Add(f.SelectedLocation);
                ObmenoCoreSettings.Instance.Save();
                BuildList();
                olvSavedLocations.SelectedObject = f.SelectedLocation;
            }
        }
    }

    private void kbtnInlineTest_Click_1(object sender, EventArgs e)
    {

    }

    /// <summary>
    /// Remove a saved location
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void kbtnRemove_Click(object sender, EventArgs e)
    {
        // Acts on the selected row; removal is refused while any job still uses the location, as
        // counted by the last BuildList.
        if (olvSavedLocations.SelectedIndices.Count > 0)
        {
            SavedLocation savedLocation = (SavedLocation)olvSavedLocations.SelectedObject;
            if (savedLocation.UsageCount > 0)
            {
                DialogProxy.ShowOK("In Use", "Error", $"The Saved Location cannot be removed. It is being used in {savedLocation.UsageCount} Jobs.", MessageBoxIcon.Error);
                return;
            }

            // Removal needs an explicit Yes; the rebuild that follows also recomputes usage counts
            // and disables Remove.
            if (DialogProxy.ShowYesNo("Remove '" + savedLocation.RootPath + "'", "Confirm Remove", "Are you sure you wish to remove the selected Location.", MessageBoxIcon.Question) == DialogResult.Yes)
            {
                ObmenoCoreSettings.Instance.SavedLocations.Remove(savedLocation);
                ObmenoCoreSettings.Instance.Save();
                BuildList();
            }
        }
        else
        {
            DialogProxy.ShowOK("Nothing Selected", "Error", "Please select a Location before continuing.", MessageBoxIcon.Error);
        }

    }

    #endregion

    /// <summary>
    /// Pre-select a given location
    /// </summary>
    /// <param name="savedLocationId"></param>
    internal void SetSelection(string savedLocationId)
    {
        // An id with no match passes null on to SetSelection.
        var location = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.Id == savedLocationId);
        SetSelection(location);
    }

    /// <summary>
    /// Set the selection based on the root path
    /// </summary>
    /// <param name="rootPath"></param>
    internal void SetSelectionFromPath(string rootPath)
    {
        // The first location whose RootPath matches exactly is chosen; any later duplicate is
        // never picked.
        var location = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.RootPath == rootPath);
        SetSelection(location);
    }

    /// <summary>
    /// Set the given selection
    /// </summary>
    /// <param name="selection"></param>
    private void SetSelection(SavedLocation selection)
    {
        // Selects, focuses and scrolls to the model, then gives the list keyboard focus so the
        // choice is visible.
        olvSavedLocations.SelectedObject = selection;
        olvSavedLocations.FocusedObject = selection;
        olvSavedLocations.EnsureModelVisible(selection);
        olvSavedLocations.Focus();
    }

    #region Designer Generated

    /// <summary>
    /// Disposes the designer container, with the base dispose placed in finally so it runs even if
    /// that throws.
    /// </summary>
    [System.Diagnostics.DebuggerNonUserCode]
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

    /// <summary>
    /// Builds a top-docked button panel over a fill-docked virtual list. Edit, Remove and Test
    /// start disabled, and Test is hidden. The list's SelectionChanged event is wired to the
    /// handler that toggles the buttons.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucSavedLocations));
        this.olvSavedLocations = new BrightIdeasSoftware.FastObjectListView();
        this.olvcDisplayName = new BrightIdeasSoftware.OLVColumn();
        this.olvcType = new BrightIdeasSoftware.OLVColumn();
        this.olvcRootPath = new BrightIdeasSoftware.OLVColumn();
        this.olvcDomain = new BrightIdeasSoftware.OLVColumn();
        this.olvcUserName = new BrightIdeasSoftware.OLVColumn();
        this.olvcPassword = new BrightIdeasSoftware.OLVColumn();
        this.olvcUsage = new BrightIdeasSoftware.OLVColumn();
        this.il16 = new System.Windows.Forms.ImageList(this.components);
        this.pnl = new System.Windows.Forms.Panel();
        this.kbtnRemove = new Krypton.Toolkit.KryptonButton();
        this.kbtnInlineTest = new Krypton.Toolkit.KryptonButton();
        this.kbtnEdit = new Krypton.Toolkit.KryptonButton();
        this.kbtnAdd = new Krypton.Toolkit.KryptonButton();
        ((System.ComponentModel.ISupportInitialize)(this.olvSavedLocations)).BeginInit();
        this.pnl.SuspendLayout();
        this.SuspendLayout();
        // 
        // olvSavedLocations
        // 
        this.olvSavedLocations.AllColumns.Add(this.olvcDisplayName);
        this.olvSavedLocations.AllColumns.Add(this.olvcType);
        this.olvSavedLocations.AllColumns.Add(this.olvcRootPath);
        this.olvSavedLocations.AllColumns.Add(this.olvcDomain);
        this.olvSavedLocations.AllColumns.Add(this.olvcUserName);
        this.olvSavedLocations.AllColumns.Add(this.olvcPassword);
        this.olvSavedLocations.BorderStyle = System.Windows.Forms.BorderStyle.None;
        this.olvSavedLocations.CellEditUseWholeCell = false;
        this.olvSavedLocations.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.olvcDisplayName,
            this.olvcUsage,
            this.olvcType,
            this.olvcRootPath,
            this.olvcDomain,
            this.olvcUserName,
            this.olvcPassword});
        this.olvSavedLocations.Dock = System.Windows.Forms.DockStyle.Fill;
        this.olvSavedLocations.EmptyListMsg = "There are no Saved Servers defined.";
        this.olvSavedLocations.EmptyListMsgFont = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
        this.olvSavedLocations.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
        this.olvSavedLocations.FullRowSelect = true;
        this.olvSavedLocations.HeaderMaximumHeight = 24;
        this.olvSavedLocations.HeaderMinimumHeight = 24;
        this.olvSavedLocations.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
        this.olvSavedLocations.Location = new System.Drawing.Point(0, 42);
        this.olvSavedLocations.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.olvSavedLocations.Name = "olvSavedLocations";
        this.olvSavedLocations.RowHeight = 24;
        this.olvSavedLocations.ShowGroups = false;
        this.olvSavedLocations.ShowItemCountOnGroups = true;
        this.olvSavedLocations.Size = new System.Drawing.Size(652, 386);
        this.olvSavedLocations.SmallImageList = this.il16;
        this.olvSavedLocations.TabIndex = 16;
        this.olvSavedLocations.UseCompatibleStateImageBehavior = false;
        this.olvSavedLocations.View = System.Windows.Forms.View.Details;
        this.olvSavedLocations.VirtualMode = true;
        this.olvSavedLocations.SelectionChanged += new System.EventHandler(this.olvSavedServers_SelectionChanged);
        // 
        // olvcDisplayName
        // 
        this.olvcDisplayName.AspectName = "DisplayName";
        this.olvcDisplayName.Text = "Name";
        // 
        // olvcType
        // 
        this.olvcType.AspectName = "PathTypeString";
        this.olvcType.ImageAspectName = "";
        this.olvcType.IsEditable = false;
        this.olvcType.Text = "Type";
        this.olvcType.Width = 117;
        // 
        // olvcRootPath
        // 
        this.olvcRootPath.AspectName = "RootPath";
        this.olvcRootPath.Text = "Path";
        this.olvcRootPath.Width = 108;
        // 
        // olvcDomain
        // 
        this.olvcDomain.AspectName = "Domain";
        this.olvcDomain.Groupable = false;
        this.olvcDomain.Sortable = false;
        this.olvcDomain.Text = "Domain";
        // 
        // olvcUserName
        // 
        this.olvcUserName.AspectName = "Username";
        this.olvcUserName.Text = "User";
        // 
        // olvcPassword
        // 
        this.olvcPassword.AspectName = "PasswordString";
        this.olvcPassword.Text = "Password";
        // 
        // olvcUsage
        // 
        this.olvcUsage.AspectName = "UsageCount";
        this.olvcUsage.Text = "Usage";
        this.olvcUsage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        // 
        // il16
        // 
        this.il16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
        this.il16.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("il16.ImageStream")));
        this.il16.TransparentColor = System.Drawing.Color.Transparent;
        this.il16.Images.SetKeyName(0, "folder_explore.png");
        this.il16.Images.SetKeyName(1, "xen16.png");
        this.il16.Images.SetKeyName(2, "notselectedcircle-2-16.png");
        this.il16.Images.SetKeyName(3, "selectedcircle16.png");
        // 
        // pnl
        // 
        this.pnl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        this.pnl.Controls.Add(this.kbtnRemove);
        this.pnl.Controls.Add(this.kbtnInlineTest);
        this.pnl.Controls.Add(this.kbtnEdit);
        this.pnl.Controls.Add(this.kbtnAdd);
        this.pnl.Dock = System.Windows.Forms.DockStyle.Top;
        this.pnl.Location = new System.Drawing.Point(0, 0);
        this.pnl.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.pnl.Name = "pnl";
        this.pnl.Padding = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.pnl.Size = new System.Drawing.Size(652, 42);
        this.pnl.TabIndex = 18;
        // 
        // kbtnRemove
        // 
        this.kbtnRemove.ButtonStyle = Krypton.Toolkit.ButtonStyle.InputControl;
        this.kbtnRemove.Dock = System.Windows.Forms.DockStyle.Left;
        this.kbtnRemove.Enabled = false;
        this.kbtnRemove.Location = new System.Drawing.Point(236, 3);
        this.kbtnRemove.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kbtnRemove.Name = "kbtnRemove";
        this.kbtnRemove.Size = new System.Drawing.Size(110, 34);
        this.kbtnRemove.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
        this.kbtnRemove.StateCommon.Border.Rounding = 2F;
        this.kbtnRemove.TabIndex = 20;
        this.kbtnRemove.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnRemove.Values.Image")));
        this.kbtnRemove.Values.Text = "Remove";
        this.kbtnRemove.Click += new System.EventHandler(this.kbtnRemove_Click);
        // 
        // kbtnInlineTest
        // 
        this.kbtnInlineTest.ButtonStyle = Krypton.Toolkit.ButtonStyle.InputControl;
        this.kbtnInlineTest.Dock = System.Windows.Forms.DockStyle.Left;
        this.kbtnInlineTest.Enabled = false;
        this.kbtnInlineTest.Location = new System.Drawing.Point(148, 3);
        this.kbtnInlineTest.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kbtnInlineTest.Name = "kbtnInlineTest";
        this.kbtnInlineTest.Size = new System.Drawing.Size(88, 34);
        this.kbtnInlineTest.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
        this.kbtnInlineTest.StateCommon.Border.Rounding = 2F;
        this.kbtnInlineTest.TabIndex = 22;
        this.kbtnInlineTest.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnInlineTest.Values.Image")));
        this.kbtnInlineTest.Values.Text = "Test";
        this.kbtnInlineTest.Visible = false;
        this.kbtnInlineTest.Click += new System.EventHandler(this.kbtnInlineTest_Click_1);
        // 
        // kbtnEdit
        // 
        this.kbtnEdit.ButtonStyle = Krypton.Toolkit.ButtonStyle.InputControl;
        this.kbtnEdit.Dock = System.Windows.Forms.DockStyle.Left;
        this.kbtnEdit.Enabled = false;
        this.kbtnEdit.Location = new System.Drawing.Point(76, 3);
        this.kbtnEdit.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kbtnEdit.Name = "kbtnEdit";
        this.kbtnEdit.Size = new System.Drawing.Size(72, 34);
        this.kbtnEdit.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
        this.kbtnEdit.StateCommon.Border.Rounding = 2F;
        this.kbtnEdit.TabIndex = 21;
        this.kbtnEdit.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnEdit.Values.Image")));
        this.kbtnEdit.Values.Text = "Edit";
        this.kbtnEdit.Click += new System.EventHandler(this.kbtnEdit_Click);
        // 
        // kbtnAdd
        // 
        this.kbtnAdd.ButtonStyle = Krypton.Toolkit.ButtonStyle.InputControl;
        this.kbtnAdd.Dock = System.Windows.Forms.DockStyle.Left;
        this.kbtnAdd.Location = new System.Drawing.Point(4, 3);
        this.kbtnAdd.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kbtnAdd.Name = "kbtnAdd";
        this.kbtnAdd.Size = new System.Drawing.Size(72, 34);
        this.kbtnAdd.StateCommon.Border.DrawBorders = Krypton.Toolkit.PaletteDrawBorders.All;
        this.kbtnAdd.StateCommon.Border.Rounding = 2F;
        this.kbtnAdd.TabIndex = 17;
        this.kbtnAdd.Values.Image = ((System.Drawing.Image)(resources.GetObject("kbtnAdd.Values.Image")));
        this.kbtnAdd.Values.Text = "Add";
        this.kbtnAdd.Click += new System.EventHandler(this.kbtnAdd_Click);
        // 
        // ucSavedLocations
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.BackColor = System.Drawing.SystemColors.Control;
        this.Controls.Add(this.olvSavedLocations);
        this.Controls.Add(this.pnl);
        this.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.Name = "ucSavedLocations";
        this.Size = new System.Drawing.Size(652, 428);
        ((System.ComponentModel.ISupportInitialize)(this.olvSavedLocations)).EndInit();
        this.pnl.ResumeLayout(false);
        this.ResumeLayout(false);
    }

    #endregion
}
