// Stand-in for ObjectListView (namespace BrightIdeasSoftware): a ListView that shows model objects
// through its OLVColumns (AspectName/AspectGetter), with selection, check boxes, filtering, sorting,
// hyperlink cells, cell tool tips and the events the callers handle. Images show in the first column.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware;

/// <summary>
/// Shows model objects as rows of a plain ListView. SetObjects copies the collection, and BuildList
/// clears the items and refills each row through Fill. Fill asks every OLVColumn for its text
/// (AspectGetter, or else the dotted AspectName path that Aspect reads as a property, field or
/// parameterless method) and asks the first column for the image. Filtering applies only when
/// UseFiltering is set and a ModelFilter exists, and a click on a sortable header sorts ascending,
/// then descending on a second click, and rebuilds. While Building is set, check events and
/// SelectionChanged are not raised for changes the code makes as it fills rows.
/// </summary>
public delegate object AspectGetterDelegate(object rowObject);
public delegate object ImageGetterDelegate(object rowObject);
public delegate string AspectToStringConverterDelegate(object value);

public interface IModelFilter { bool Filter(object modelObject); }

public class ModelFilter : IModelFilter
{
    readonly Predicate<object> _predicate;
    public ModelFilter(Predicate<object> predicate) { _predicate = predicate; }
    public bool Filter(object modelObject) => _predicate == null || _predicate(modelObject);
}

public class OLVListItem : ListViewItem
{
    public OLVListItem(object model) { RowObject = model; Tag = model; }
    public object RowObject { get; set; }
    public int Depth { get; set; }
}

public class OLVColumn : ColumnHeader
{
    Font _headerFont;
    public string AspectName { get; set; }
    public AspectGetterDelegate AspectGetter { get; set; }
    public AspectToStringConverterDelegate AspectToStringConverter { get; set; }
    public ImageGetterDelegate ImageGetter { get; set; }
    public string ImageAspectName { get; set; }
    public bool Hyperlink { get; set; }
    public bool IsEditable { get; set; } = true;
    public bool IsVisible { get; set; } = true;
    public bool Groupable { get; set; } = true;
    public bool Hideable { get; set; } = true;
    public bool Sortable { get; set; } = true;
    public bool CheckBoxes { get; set; }
    public int MinimumWidth { get; set; } = -1;
    public Font HeaderFont { get => _headerFont ?? ListView?.Font ?? Control.DefaultFont; set => _headerFont = value; }
    public BaseRenderer Renderer { get; set; }

    public object GetValue(object model) => AspectGetter != null ? AspectGetter(model) : Aspect.Get(model, AspectName);

    public string GetStringValue(object model)
    {
        var v = GetValue(model);
        if (AspectToStringConverter != null) return AspectToStringConverter(v) ?? "";
        return v?.ToString() ?? "";
    }

    public object GetImage(object model) => ImageGetter != null ? ImageGetter(model) : Aspect.Get(model, ImageAspectName);
}

/// <summary>Reads and writes a dotted property/field path on a model.</summary>
static class Aspect
{
    public static object Get(object model, string path)
    {
        if (model == null || string.IsNullOrEmpty(path)) return null;
        foreach (var name in path.Split('.'))
        {
            if (model == null) return null;
            var t = model.GetType();
            var p = t.GetProperty(name);
            if (p != null && p.GetIndexParameters().Length == 0) { model = p.GetValue(model, null); continue; }
            var f = t.GetField(name);
            if (f != null) { model = f.GetValue(model); continue; }
            var m = t.GetMethod(name, Type.EmptyTypes);
            if (m == null) return null;
            model = m.Invoke(model, null);
        }
        return model;
    }

    public static void Set(object model, string name, object value)
    {
        var p = model?.GetType().GetProperty(name);
        if (p != null && p.CanWrite) p.SetValue(model, value, null);
    }
}

public class HeaderFormatStyle
{
    public Color BackColor { get; private set; }
    public void SetBackColor(Color c) => BackColor = c;
}

public class ObjectListView : ListView, ISupportInitialize
{
    public enum ColumnSelectBehaviour { None }

    protected ArrayList _objects = new ArrayList();
    readonly HashSet<object> _checked = new HashSet<object>();
    readonly Label _emptyMsg = new Label { Dock = DockStyle.Top, Height = 40, TextAlign = ContentAlignment.MiddleCenter, ForeColor = Color.Gray, Visible = false };
    readonly ToolTip _tip = new ToolTip();
    protected bool Building;
    IModelFilter _modelFilter;
    bool _selectionPending;
    ListViewItem.ListViewSubItem _tipCell;
    Font _linkFont;

    public ObjectListView()
    {
        View = View.Details;
        FullRowSelect = true;
        Controls.Add(_emptyMsg);
    }

    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public List<OLVColumn> AllColumns { get; } = new List<OLVColumn>();
    public string CheckedAspectName { get; set; }
    public IModelFilter ModelFilter { get => _modelFilter; set { _modelFilter = value; BuildList(true); } }
    public bool UseFiltering { get; set; }
    public bool UseFilterIndicator { get; set; }
    public OLVColumn PrimarySortColumn { get; set; }
    public SortOrder PrimarySortOrder { get; set; }
    public bool SortGroupItemsByPrimaryColumn { get; set; }
    public HeaderFormatStyle HeaderFormatStyle { get; set; }
    public string EmptyListMsg { get => _emptyMsg.Text; set { _emptyMsg.Text = value; UpdateEmptyMsg(); } }
    public Font EmptyListMsgFont { get => _emptyMsg.Font; set => _emptyMsg.Font = value; }
    public bool UseAlternatingBackColors { get; set; }
    public Color AlternateRowBackColor { get; set; } = Color.FromArgb(246, 248, 252);
    public Color HighlightBackgroundColor { get; set; }
    public Color HighlightForegroundColor { get; set; }
    public bool UseHyperlinks { get; set; }
    public bool UseCellFormatEvents { get; set; }
    /// <summary>
    /// Kept only, like TintSortColumn, whereas ObjectListView uses them to highlight the row under
    /// the mouse and to tint the sorted column.
    /// </summary>
    public bool UseHotItem { get; set; }
    public bool TintSortColumn { get; set; }
    /// <summary>
    /// Kept only: ObjectListView draws images on sub-items when this is set, but here they stay in
    /// the first column.
    /// </summary>
    public bool ShowImagesOnSubItems { get; set; }
    public bool ShowItemCountOnGroups { get; set; }
    public bool SelectColumnsOnRightClick { get; set; }
    public ColumnSelectBehaviour SelectColumnsOnRightClickBehaviour { get; set; }
    public bool ShowFilterMenuOnRightClick { get; set; }
    public bool CellEditUseWholeCell { get; set; }
    /// <summary>
    /// Kept only: ObjectListView gives every row this height when it is positive, but here rows
    /// keep the ListView's own height.
    /// </summary>
    public int RowHeight { get; set; } = -1;
    public int HeaderMinimumHeight { get; set; } = -1;
    public int HeaderMaximumHeight { get; set; } = -1;
    /// <summary>Kept only: the rows are always real ListView items here.</summary>
    public new bool VirtualMode { get; set; }
    /// <summary>
    /// Hides the ListView property, so rows are never grouped here, whereas ObjectListView groups
    /// its rows when ShowGroups is set.
    /// </summary>
    public new bool ShowGroups { get; set; }

    public event EventHandler SelectionChanged;
    public event EventHandler<HyperlinkClickedEventArgs> HyperlinkClicked;
    public event EventHandler<CellRightClickEventArgs> CellRightClick;
    public event EventHandler<ToolTipShowingEventArgs> CellToolTipShowing;
    public event EventHandler<FormatRowEventArgs> FormatRow;

    public void BeginInit() { }
    public void EndInit() { }

    // ---- the model objects ----
    public virtual IEnumerable Objects { get => _objects; set => SetObjects(value); }
    bool Passes(object m) => !UseFiltering || _modelFilter == null || _modelFilter.Filter(m);

    public virtual void SetObjects(IEnumerable collection) => SetObjects(collection, false);
    public virtual void SetObjects(IEnumerable collection, bool preserveState)
    {
        _objects = collection == null ? new ArrayList() : new ArrayList(collection.Cast<object>().ToList());
        BuildList(preserveState);
    }
    public void ClearObjects() => SetObjects(null);

    /// <summary>Redraws the model's row; a model not in the list is added.</summary>
    public virtual void UpdateObject(object model)
    {
        var item = ModelToItem(model);
        if (item != null) Fill(item, model);
        else if (model != null && !_objects.Contains(model)) { _objects.Add(model); BuildList(true); }
    }

    public void BuildList() => BuildList(true);
    public virtual void BuildList(bool preserveState)
    {
        var selected = preserveState ? SelectedObjects : new ArrayList();
        BeginUpdate();
        Building = true;
        try
        {
            Items.Clear();
            int row = 0;
            foreach (var (model, depth) in Rows())
            {
                var item = new OLVListItem(model) { Depth = depth };
                Fill(item, model, row++);
                Items.Add(item);
            }
        }
        finally { Building = false; EndUpdate(); }
        if (selected.Count > 0) SelectedObjects = selected;
        UpdateEmptyMsg();
    }

    protected virtual IEnumerable<(object, int)> Rows() => Sorted(_objects.Cast<object>().Where(Passes)).Select(m => (m, 0));

    protected IEnumerable<object> Sorted(IEnumerable<object> models)
    {
        if (PrimarySortColumn == null || PrimarySortOrder == SortOrder.None) return models;
        var list = models.ToList();
        var col = PrimarySortColumn;
        list.Sort((a, b) => Compare(col.GetValue(a), col.GetValue(b)) * (PrimarySortOrder == SortOrder.Descending ? -1 : 1));
        return list;
    }
    static int Compare(object a, object b)
    {
        if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
        if (a is string sa) return string.Compare(sa, b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        return a is IComparable ca && a.GetType() == b.GetType() ? ca.CompareTo(b) : string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
    }

    protected virtual string Prefix(OLVListItem item) => "";

    void Fill(OLVListItem item, object model, int row = -1)
    {
        bool was = Building;
        Building = true;
        try
        {
            if (row < 0) row = item.Index;
            item.UseItemStyleForSubItems = false;
            while (item.SubItems.Count < Math.Max(1, Columns.Count)) item.SubItems.Add("");
            for (int i = 0; i < Columns.Count; i++)
            {
                var col = Columns[i] as OLVColumn;
                var sub = item.SubItems[i];
                sub.Text = (i == 0 ? Prefix(item) : "") + (col?.GetStringValue(model) ?? "");
                if (col != null && col.Hyperlink && UseHyperlinks)
                {
                    sub.ForeColor = Color.Blue;
                    sub.Font = _linkFont ??= new Font(Font, FontStyle.Underline);
                }
            }
            var image = (Columns.Count > 0 ? Columns[0] as OLVColumn : null)?.GetImage(model);
            if (image is int index) item.ImageIndex = index;
            else if (image is string key) item.ImageKey = key;
            if (UseAlternatingBackColors && row % 2 == 1) item.BackColor = AlternateRowBackColor;
            if (CheckBoxes)
                item.Checked = string.IsNullOrEmpty(CheckedAspectName) ? _checked.Contains(model) : Aspect.Get(model, CheckedAspectName) is true;
            FormatRow?.Invoke(this, new FormatRowEventArgs { ListView = this, Model = model, Item = item, RowIndex = row });
        }
        finally { Building = was; }
    }

    // ---- lookups and selection ----
    public OLVListItem ModelToItem(object model) => model == null ? null : Items.Cast<OLVListItem>().FirstOrDefault(i => Equals(i.RowObject, model));
    public object GetModelObject(int index) => index >= 0 && index < Items.Count ? ((OLVListItem)Items[index]).RowObject : null;
    public OLVColumn GetColumn(int index) => (OLVColumn)Columns[index];
    public OLVColumn GetColumn(string name) => AllColumns.FirstOrDefault(c => c.Text == name || c.AspectName == name);

    public object SelectedObject
    {
        get => SelectedIndices.Count == 1 ? GetModelObject(SelectedIndices[0]) : null;
        set => SelectedObjects = value == null ? new ArrayList() : new ArrayList { value };
    }

    public IList SelectedObjects
    {
        get => new ArrayList(SelectedItems.Cast<OLVListItem>().Select(i => i.RowObject).ToList());
        set
        {
            foreach (ListViewItem i in Items) i.Selected = value != null && value.Contains(((OLVListItem)i).RowObject);
            var first = value != null && value.Count > 0 ? ModelToItem(value[0]) : null;
            if (first != null) { first.Focused = true; first.EnsureVisible(); }
        }
    }

    public object FocusedObject { get => (FocusedItem as OLVListItem)?.RowObject; set { var i = ModelToItem(value); if (i != null) i.Focused = true; } }
    public void EnsureModelVisible(object model) => ModelToItem(model)?.EnsureVisible();

    public IList CheckedObjects
    {
        get => new ArrayList(Items.Cast<OLVListItem>().Where(i => i.Checked).Select(i => i.RowObject).ToList());
        set
        {
            foreach (OLVListItem i in Items)
            {
                bool c = value != null && value.Contains(i.RowObject);
                if (i.Checked != c) i.Checked = c;
            }
        }
    }

    protected override void OnItemCheck(ItemCheckEventArgs e) { if (!Building) base.OnItemCheck(e); }
    protected override void OnItemChecked(ItemCheckedEventArgs e)
    {
        if (Building) return;
        var model = (e.Item as OLVListItem)?.RowObject;
        if (model != null)
        {
            if (e.Item.Checked) _checked.Add(model); else _checked.Remove(model);
            if (!string.IsNullOrEmpty(CheckedAspectName)) Aspect.Set(model, CheckedAspectName, e.Item.Checked);
        }
        base.OnItemChecked(e);
    }

    /// <summary>One SelectionChanged for a burst of selection changes.</summary>
    protected override void OnSelectedIndexChanged(EventArgs e)
    {
        base.OnSelectedIndexChanged(e);
        if (Building) return;
        if (!IsHandleCreated) { SelectionChanged?.Invoke(this, EventArgs.Empty); return; }
        if (_selectionPending) return;
        _selectionPending = true;
        BeginInvoke((Action)(() => { _selectionPending = false; SelectionChanged?.Invoke(this, EventArgs.Empty); }));
    }

    // ---- columns ----
    public void AutoResizeColumns() => AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
    public new void AutoResizeColumns(ColumnHeaderAutoResizeStyle style)
    {
        if (style == ColumnHeaderAutoResizeStyle.None) return;
        base.AutoResizeColumns(style);
        foreach (var c in Columns.OfType<OLVColumn>())
        {
            if (c.MinimumWidth > 0 && c.Width < c.MinimumWidth) c.Width = c.MinimumWidth;
        }
    }

    protected override void OnColumnClick(ColumnClickEventArgs e)
    {
        base.OnColumnClick(e);
        if (!(Columns[e.Column] is OLVColumn col) || !col.Sortable) return;
        PrimarySortOrder = PrimarySortColumn == col && PrimarySortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
        PrimarySortColumn = col;
        BuildList(true);
    }

    // ---- cells: clicks, hyperlinks, menus, tool tips ----
    T Cell<T>(Point p, T args) where T : CellEventArgs
    {
        var hit = HitTest(p);
        args.ListView = this;
        args.Location = p;
        args.Item = hit.Item as OLVListItem;
        args.Model = args.Item?.RowObject;
        args.RowIndex = hit.Item?.Index ?? -1;
        args.SubItem = hit.SubItem;
        args.ColumnIndex = hit.Item != null && hit.SubItem != null ? hit.Item.SubItems.IndexOf(hit.SubItem) : -1;
        args.Column = args.ColumnIndex >= 0 && args.ColumnIndex < Columns.Count ? Columns[args.ColumnIndex] as OLVColumn : null;
        return args;
    }

    protected override void OnMouseClick(MouseEventArgs e)
    {
        base.OnMouseClick(e);
        if (e.Button != MouseButtons.Left) return;
        var args = Cell(e.Location, new CellEventArgs());
        if (UseHyperlinks && args.Column?.Hyperlink == true && args.Model != null)
            HyperlinkClicked?.Invoke(this, new HyperlinkClickedEventArgs { ListView = this, Model = args.Model, Item = args.Item, SubItem = args.SubItem,
                Column = args.Column, RowIndex = args.RowIndex, ColumnIndex = args.ColumnIndex, Location = args.Location, Url = args.SubItem?.Text });
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
        base.OnMouseUp(e);
        if (e.Button != MouseButtons.Right) return;
        var args = Cell(e.Location, new CellRightClickEventArgs());
        CellRightClick?.Invoke(this, args);
        args.MenuStrip?.Show(this, e.Location);
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
        base.OnMouseMove(e);
        if (CellToolTipShowing == null) return;
        var args = Cell(e.Location, new ToolTipShowingEventArgs());
        if (args.SubItem == _tipCell) return;
        _tipCell = args.SubItem;
        _tip.Hide(this);
        if (args.Model == null) return;
        args.Text = args.SubItem?.Text;
        CellToolTipShowing(this, args);
        if (string.IsNullOrEmpty(args.Text)) return;
        _tip.ToolTipTitle = args.Title ?? "";
        _tip.ToolTipIcon = args.StandardIcon switch
        {
            ToolTipControl.StandardIcons.Error => ToolTipIcon.Error,
            ToolTipControl.StandardIcons.Info => ToolTipIcon.Info,
            _ => ToolTipIcon.None,
        };
        _tip.Show(args.Text, this, e.X + 12, e.Y + 18, 5000);
    }

    protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); _tipCell = null; _tip.Hide(this); }

    void UpdateEmptyMsg() => _emptyMsg.Visible = Items.Count == 0 && !string.IsNullOrEmpty(_emptyMsg.Text);

    protected override void Dispose(bool disposing) { if (disposing) _tip.Dispose(); base.Dispose(disposing); }
}

/// <summary>
/// Behaves as a plain ObjectListView with real items here, whereas the library's FastObjectListView
/// runs in virtual mode.
/// </summary>
public class FastObjectListView : ObjectListView { }
