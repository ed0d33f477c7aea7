// Stand-in for ObjectListView's TreeListView (namespace BrightIdeasSoftware): the roots and, under each
// expanded branch, its children (ChildrenGetter), indented with a [+]/[-] mark; a click on the mark, a
// double click or the arrow keys expand and collapse.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware;

public class TreeListView : ObjectListView
{
    public delegate bool CanExpandGetterDelegate(object model);
    public delegate IEnumerable ChildrenGetterDelegate(object model);

    readonly HashSet<object> _expanded = new HashSet<object>();
    readonly Dictionary<object, IList> _children = new Dictionary<object, IList>();
    const string Indent = "     ";

    public CanExpandGetterDelegate CanExpandGetter { get; set; }
    public ChildrenGetterDelegate ChildrenGetter { get; set; }
    public IEnumerable Roots { get => Objects; set => SetObjects(value); }

    public event EventHandler<TreeBranchExpandedEventArgs> Expanded;
    public event EventHandler<TreeBranchCollapsedEventArgs> Collapsed;

    public override void SetObjects(IEnumerable collection, bool preserveState)
    {
        if (!preserveState) _expanded.Clear();
        _children.Clear();
        base.SetObjects(collection, preserveState);
    }

    bool CanExpand(object model) => CanExpandGetter?.Invoke(model) ?? false;
    IList Children(object model)
    {
        if (!_children.TryGetValue(model, out var list))
            _children[model] = list = (ChildrenGetter?.Invoke(model) ?? new object[0]).Cast<object>().ToList();
        return list;
    }

    protected override IEnumerable<(object, int)> Rows() => Branch(base.Rows().Select(r => r.Item1), 0);
    IEnumerable<(object, int)> Branch(IEnumerable<object> models, int depth)
    {
        foreach (var m in models)
        {
            yield return (m, depth);
            if (_expanded.Contains(m) && CanExpand(m))
                foreach (var r in Branch(Sorted(Children(m).Cast<object>()), depth + 1)) yield return r;
        }
    }

    protected override string Prefix(OLVListItem item)
        => string.Concat(Enumerable.Repeat(Indent, item.Depth)) + (!CanExpand(item.RowObject) ? Indent : _expanded.Contains(item.RowObject) ? "[-] " : "[+] ");

    public bool IsExpanded(object model) => _expanded.Contains(model);
    public void Expand(object model)
    {
        if (model == null || !CanExpand(model) || !_expanded.Add(model)) return;
        BuildList(true);
        Expanded?.Invoke(this, new TreeBranchExpandedEventArgs(model, ModelToItem(model)));
    }
    public void Collapse(object model)
    {
        if (model == null || !_expanded.Remove(model)) return;
        BuildList(true);
        Collapsed?.Invoke(this, new TreeBranchCollapsedEventArgs(model, ModelToItem(model)));
    }
    public void ToggleExpansion(object model) { if (IsExpanded(model)) Collapse(model); else Expand(model); }
    public void ExpandAll() { foreach (var m in Objects.Cast<object>().ToList()) Expand(m); }
    public void CollapseAll() { _expanded.Clear(); BuildList(true); }

    /// <summary>Rows are refreshed in place; a model outside the shown rows is left alone.</summary>
    public override void UpdateObject(object model)
    {
        if (model != null) _children.Remove(model);
        var item = ModelToItem(model);
        if (item != null) BuildList(true);
    }

    protected override void OnMouseClick(MouseEventArgs e)
    {
        var item = HitTest(e.Location).Item as OLVListItem;
        if (item != null && e.Button == MouseButtons.Left && CanExpand(item.RowObject))
        {
            int markEnd = item.GetBounds(ItemBoundsPortion.Label).Left + TextRenderer.MeasureText(Prefix(item), Font).Width;
            if (e.X <= markEnd) { ToggleExpansion(item.RowObject); return; }
        }
        base.OnMouseClick(e);
    }

    protected override void OnMouseDoubleClick(MouseEventArgs e)
    {
        base.OnMouseDoubleClick(e);
        if (HitTest(e.Location).Item is OLVListItem item) ToggleExpansion(item.RowObject);
    }

    protected override void OnKeyDown(KeyEventArgs e)
    {
        base.OnKeyDown(e);
        var model = SelectedObject;
        if (model == null) return;
        // Right only expands and Left only collapses in this stub; in ObjectListView, Left on a
        // collapsed row selects its parent and Right on an expanded row moves to its first child.
        if (e.KeyCode == Keys.Right) { Expand(model); e.Handled = true; }
        else if (e.KeyCode == Keys.Left) { Collapse(model); e.Handled = true; }
    }
}

public class TreeBranchExpandedEventArgs : EventArgs
{
    public TreeBranchExpandedEventArgs(object model, OLVListItem item) { Model = model; Item = item; }
    public object Model { get; }
    public OLVListItem Item { get; }
}

public class TreeBranchCollapsedEventArgs : EventArgs
{
    public TreeBranchCollapsedEventArgs(object model, OLVListItem item) { Model = model; Item = item; }
    public object Model { get; }
    public OLVListItem Item { get; }
}
