// Stand-in for the Krypton Toolkit (Krypton.Toolkit / ComponentFactory.Krypton.Toolkit): button specs,
// context menus and the bread crumb, built on plain Windows Forms buttons and menus.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
#if COMPONENTFACTORY
namespace ComponentFactory.Krypton.Toolkit;
#else
namespace Krypton.Toolkit;
#endif

/// <summary>A small button shown at the right edge of the control that owns it.</summary>
public class ButtonSpecAny : Component
{
    internal SpecButton Button;
    Image _image; string _text; bool _enabled = true, _visible = true;
    public Image Image { get => _image; set { _image = value; Sync(); } }
    public string Text { get => _text; set { _text = value; Sync(); } }
    public string ExtraText { get; set; }
    public string UniqueName { get; set; }
    public PaletteRelativeEdgeAlign Edge { get; set; }
    public PaletteButtonStyle Style { get; set; }
    public string ToolTipTitle { get; set; }
    public string ToolTipBody { get; set; }
    public LabelStyle ToolTipStyle { get; set; }
    public object Tag { get; set; }
    public bool Enabled { get => _enabled; set { _enabled = value; Sync(); } }
    public bool Visible { get => _visible; set { _visible = value; Sync(); } }
    public event EventHandler Click;
    public void PerformClick() => Click?.Invoke(this, EventArgs.Empty);

    internal void Sync()
    {
        if (Button == null) return;
        Button.Image = _image;
        Button.Invalidate();
        Button.Text = _image == null ? (_text ?? "...") : "";
        Button.Enabled = _enabled;
        Button.Visible = _visible;
        Button.Width = _image == null ? Math.Max(24, TextRenderer.MeasureText(Button.Text, Button.Font).Width + 10) : _image.Width + 8;
    }
}

/// <summary>Draws a button spec's image or text; a click performs the spec.</summary>
class SpecButton : Control
{
    public Image Image;
    public SpecButton() { BackColor = SystemColors.Control; Cursor = Cursors.Hand; SetStyle(ControlStyles.OptimizedDoubleBuffer, true); }
    protected override void OnPaint(PaintEventArgs e)
    {
        if (Image != null) e.Graphics.DrawImage(Image, (Width - Image.Width) / 2, (Height - Image.Height) / 2, Image.Width, Image.Height);
        else TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
    }
}

/// <summary>Button specs of a control. A text box or combo box cannot show child controls on every
/// platform, so there the buttons sit over its right edge in its parent and follow it.</summary>
public class ButtonSpecAnyCollection : Collection<ButtonSpecAny>
{
    readonly Control _owner;
    public ButtonSpecAnyCollection(Control owner)
    {
        _owner = owner;
        if (!Overlay) return;
        foreach (var ev in new Action<EventHandler>[] { h => owner.ParentChanged += h, h => owner.LocationChanged += h, h => owner.SizeChanged += h, h => owner.VisibleChanged += h })
            ev((s, e) => Place());
    }
    bool Overlay => _owner is TextBoxBase || _owner is ComboBox;
    public void AddRange(ButtonSpecAny[] specs) { foreach (var s in specs) Add(s); }
    protected override void InsertItem(int index, ButtonSpecAny spec)
    {
        base.InsertItem(index, spec);
        if (_owner == null) return;
        spec.Button = new SpecButton { Dock = Overlay ? DockStyle.None : DockStyle.Right };
        spec.Button.Click += (s, e) => spec.PerformClick();
        spec.Sync();
        if (Overlay) Place(); else _owner.Controls.Add(spec.Button);
    }

    void Place()
    {
        int right = _owner.Right - 2 - (_owner is ComboBox ? SystemInformation.VerticalScrollBarWidth : 0);
        foreach (var spec in this)
        {
            var b = spec.Button;
            if (b == null) continue;
            if (b.Parent != _owner.Parent) { b.Parent?.Controls.Remove(b); _owner.Parent?.Controls.Add(b); }
            b.SetBounds(right - b.Width, _owner.Top + 2, b.Width, Math.Max(10, _owner.Height - 4));
            right -= b.Width;
            b.Visible = spec.Visible && _owner.Visible;
            b.BringToFront();
        }
    }
}

public abstract class KryptonContextMenuItemBase : Component
{
    internal abstract ToolStripItem CreateItem(KryptonContextMenu menu);
}

public class KryptonContextMenuCheckBox : KryptonContextMenuItemBase
{
    bool _checked;
    public string Text { get; set; }
    public string ExtraText { get; set; }
    public Image Image { get; set; }
    public object Tag { get; set; }
    public bool AutoCheck { get; set; } = true;
    public bool AutoClose { get; set; } = true;
    public bool Enabled { get; set; } = true;
    public bool Checked { get => _checked; set { if (_checked == value) return; _checked = value; CheckedChanged?.Invoke(this, EventArgs.Empty); } }
    public CheckState CheckState { get => _checked ? CheckState.Checked : CheckState.Unchecked; set => Checked = value != CheckState.Unchecked; }
    public event EventHandler CheckedChanged;
    public event EventHandler Click;

    internal override ToolStripItem CreateItem(KryptonContextMenu menu)
    {
        var item = new ToolStripMenuItem(Text, Image) { Checked = Checked, Enabled = Enabled };
        item.Click += (s, e) =>
        {
            if (AutoCheck) Checked = !Checked;
            item.Checked = Checked;
            Click?.Invoke(this, EventArgs.Empty);
            if (!AutoClose) menu.KeepOpen = true;
        };
        return item;
    }
}

public class KryptonContextMenuSeparator : KryptonContextMenuItemBase
{
    public bool Horizontal { get; set; } = true;
    internal override ToolStripItem CreateItem(KryptonContextMenu menu) => new ToolStripSeparator();
}

public class KryptonContextMenuCollection : Collection<KryptonContextMenuItemBase>
{
    public void AddRange(KryptonContextMenuItemBase[] items) { foreach (var i in items) Add(i); }
}

/// <summary>A menu built afresh from Items each time it is shown.</summary>
public class KryptonContextMenu : Component
{
    internal bool KeepOpen;
    public KryptonContextMenu() { }
    public KryptonContextMenu(IContainer container) { container?.Add(this); }
    public KryptonContextMenuCollection Items { get; } = new KryptonContextMenuCollection();
    public PaletteMode PaletteMode { get; set; }
    public event CancelEventHandler Opening;
    public event EventHandler Closed;

    public bool Show(Control owner, Point location)
    {
        var args = new CancelEventArgs();
        Opening?.Invoke(this, args);
        if (args.Cancel) return false;
        var strip = new ContextMenuStrip();
        // A separator that is not Horizontal splits columns in Krypton; here the items stay in one column.
        foreach (var i in Items)
            if (!(i is KryptonContextMenuSeparator sep && !sep.Horizontal)) strip.Items.Add(i.CreateItem(this));
        strip.Closing += (s, e) => { if (KeepOpen && e.CloseReason == ToolStripDropDownCloseReason.ItemClicked) e.Cancel = true; KeepOpen = false; };
        strip.Closed += (s, e) => { Closed?.Invoke(this, EventArgs.Empty); strip.BeginInvoke((Action)strip.Dispose); };
        strip.Show(owner, location);
        return true;
    }
}

public class KryptonBreadCrumbItem : Component
{
    public KryptonBreadCrumbItem() { Items = new KryptonBreadCrumbItems(this); }
    public KryptonBreadCrumbItem(string shortText) : this() { ShortText = shortText; }
    public KryptonBreadCrumbItem(string shortText, string longText, Image image) : this(shortText) { LongText = longText; Image = image; }
    public string ShortText { get; set; }
    public string LongText { get; set; }
    public Image Image { get; set; }
    public object Tag { get; set; }
    public KryptonBreadCrumbItem Parent { get; internal set; }
    public KryptonBreadCrumbItems Items { get; }
    public override string ToString() => ShortText;
}

public class KryptonBreadCrumbItems : Collection<KryptonBreadCrumbItem>
{
    readonly KryptonBreadCrumbItem _owner;
    public KryptonBreadCrumbItems(KryptonBreadCrumbItem owner) { _owner = owner; }
    public void AddRange(KryptonBreadCrumbItem[] items) { foreach (var i in items) Add(i); }
    protected override void InsertItem(int index, KryptonBreadCrumbItem item) { item.Parent = _owner; base.InsertItem(index, item); }
    protected override void ClearItems() { foreach (var i in this) i.Parent = null; base.ClearItems(); }
}

/// <summary>The path from RootItem to SelectedItem as a row of buttons; a click selects that item.</summary>
public class KryptonBreadCrumb : Panel, ISupportInitialize
{
    KryptonBreadCrumbItem _selected;
    readonly FlowLayoutPanel _row = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, Margin = Padding.Empty };
    public KryptonBreadCrumb()
    {
        RootItem = new KryptonBreadCrumbItem("Root");
        ButtonSpecs = new ButtonSpecAnyCollection(this);
        StateCommon = new PaletteState(this);
        Controls.Add(_row);
        BorderStyle = BorderStyle.FixedSingle;
        Height = 26;
    }
    public KryptonBreadCrumbItem RootItem { get; }
    public ButtonSpecAnyCollection ButtonSpecs { get; }
    public PaletteState StateCommon { get; }
    public bool DropDownNavigation { get; set; }
    public PaletteBackStyle ControlBackStyle { get; set; }
    public PaletteMode PaletteMode { get; set; }
    public event EventHandler SelectedItemChanged;

    public KryptonBreadCrumbItem SelectedItem
    {
        get => _selected ?? RootItem;
        set
        {
            if (_selected == value) return;
            _selected = value;
            Rebuild();
            SelectedItemChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    void Rebuild()
    {
        _row.Controls.Clear();
        var path = new System.Collections.Generic.List<KryptonBreadCrumbItem>();
        for (var i = SelectedItem; i != null; i = i.Parent) path.Insert(0, i);
        foreach (var item in path)
        {
            var b = new Button { Text = item.ShortText + (item.Items.Count > 0 && item != SelectedItem ? " >" : ""), Image = item.Image, AutoSize = true,
                TextImageRelation = TextImageRelation.ImageBeforeText, FlatStyle = FlatStyle.Flat, Margin = new Padding(0), Tag = item };
            b.FlatAppearance.BorderSize = 0;
            b.Click += (s, e) => SelectedItem = (KryptonBreadCrumbItem)((Control)s).Tag;
            _row.Controls.Add(b);
        }
    }

    public void BeginInit() { }
    public void EndInit() { Rebuild(); }
}
