// Stand-in for the Krypton Toolkit (Krypton.Toolkit / ComponentFactory.Krypton.Toolkit): thin Windows
// Forms controls with the Krypton members the designers and code use.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
#if COMPONENTFACTORY
namespace ComponentFactory.Krypton.Toolkit;
#else
namespace Krypton.Toolkit;
#endif

/// <summary>A label that draws Values.Image, Text and Values.ExtraText in the style's font.</summary>
public class KryptonLabelBase : Label
{
    LabelStyle _labelStyle;
    public KryptonLabelBase()
    {
        Values = new ContentValues(this, Relayout);
        StateCommon = new PaletteState(this);
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public PaletteMode PaletteMode { get; set; }
    public VisualOrientation Orientation { get; set; }
    public LabelStyle LabelStyle { get => _labelStyle; set { _labelStyle = value; _drawFont = null; Relayout(); } }
    public KryptonContextMenu KryptonContextMenu { get; set; }
    protected virtual bool Wrap => false;

    Font _drawFont;
    protected Font DrawFont
    {
        get
        {
            if (_drawFont != null) return _drawFont;
            var s = _labelStyle.ToString();
            var style = Font.Style | (s.StartsWith("Bold") || s.StartsWith("Title") || s == "GroupBoxCaption" ? FontStyle.Bold : 0)
                | (s.StartsWith("Italic") ? FontStyle.Italic : 0);
            return _drawFont = style == Font.Style ? Font : new Font(Font, style);
        }
    }
    string FullText => string.IsNullOrEmpty(Values.ExtraText) ? Text : Text + " " + Values.ExtraText;

    void Relayout()
    {
        Invalidate();
        if (AutoSize) Size = GetPreferredSize(Size.Empty);
    }

    public override Size GetPreferredSize(Size proposedSize)
    {
        var img = Values.Image;
        var t = TextRenderer.MeasureText(FullText.Length == 0 ? " " : FullText, DrawFont);
        return new Size(t.Width + (img != null ? img.Width + 3 : 0) + Padding.Horizontal,
            Math.Max(t.Height, img?.Height ?? 0) + Padding.Vertical);
    }

    protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Relayout(); }
    protected override void OnFontChanged(EventArgs e) { _drawFont = null; base.OnFontChanged(e); Relayout(); }

    protected override void OnPaint(PaintEventArgs e)
    {
        var r = new Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical);
        var img = Values.Image;
        if (img != null)
        {
            e.Graphics.DrawImage(img, r.Left, r.Top + Math.Max(0, (r.Height - img.Height) / 2), img.Width, img.Height);
            r = new Rectangle(r.Left + img.Width + 3, r.Top, Math.Max(0, r.Width - img.Width - 3), r.Height);
        }
        var flags = TextFormatFlags.Left | (Wrap ? TextFormatFlags.WordBreak : TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        var color = Enabled ? LinkColor ?? ForeColor : SystemColors.GrayText;
        TextRenderer.DrawText(e.Graphics, FullText, DrawFont, r, color, flags);
    }

    protected virtual Color? LinkColor => null;

    protected override void OnMouseUp(MouseEventArgs e)
    {
        base.OnMouseUp(e);
        if (e.Button == MouseButtons.Right) KryptonContextMenu?.Show(this, e.Location);
    }
}

public class KryptonLabel : KryptonLabelBase
{
    public KryptonLabel() { AutoSize = true; }
}

public class KryptonWrapLabel : KryptonLabelBase
{
    protected override bool Wrap => true;
}

public class KryptonLinkLabel : KryptonLabel
{
    public KryptonLinkLabel() { Cursor = Cursors.Hand; }
    public event EventHandler LinkClicked;
    protected override Color? LinkColor => Color.Blue;
    protected override void OnClick(EventArgs e) { base.OnClick(e); if (Enabled) LinkClicked?.Invoke(this, EventArgs.Empty); }
}

public class KryptonButton : Button
{
    public KryptonButton()
    {
        Values = new ContentValues(this, () => { Image = Values.Image; TextImageRelation = TextImageRelation.ImageBeforeText; });
        StateCommon = new PaletteState(this);
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public ButtonStyle ButtonStyle { get; set; }
    public PaletteMode PaletteMode { get; set; }
    public float CornerRoundingRadius { get; set; }
    public VisualOrientation Orientation { get; set; }
    public ToolTipValues ToolTipValues { get; } = new ToolTipValues();
}

public class KryptonDropButton : KryptonButton
{
    public KryptonContextMenu KryptonContextMenu { get; set; }
    public bool Splitter { get; set; }
    protected override void OnClick(EventArgs e) { base.OnClick(e); KryptonContextMenu?.Show(this, new Point(0, Height)); }
}

public class KryptonCheckBox : CheckBox
{
    VisualOrientation _checkPosition;
    public KryptonCheckBox() { AutoSize = true; Values = new ContentValues(this); StateCommon = new PaletteState(this); }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public LabelStyle LabelStyle { get; set; }
    public PaletteMode PaletteMode { get; set; }
    public VisualOrientation CheckPosition
    {
        get => _checkPosition;
        set { _checkPosition = value; CheckAlign = value == VisualOrientation.Right ? ContentAlignment.MiddleRight : ContentAlignment.MiddleLeft; }
    }
}

public class KryptonRadioButton : RadioButton
{
    public KryptonRadioButton() { AutoSize = true; Values = new ContentValues(this); StateCommon = new PaletteState(this); }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public LabelStyle LabelStyle { get; set; }
    public PaletteMode PaletteMode { get; set; }
}

public class KryptonCheckButton : CheckBox
{
    public KryptonCheckButton()
    {
        Appearance = Appearance.Button;
        TextAlign = ContentAlignment.MiddleCenter;
        Values = new ContentValues(this, () => { Image = Values.Image; TextImageRelation = TextImageRelation.ImageBeforeText; });
        StateCommon = new PaletteState(this);
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public ButtonStyle ButtonStyle { get; set; }
    public float CornerRoundingRadius { get; set; }
}

public class KryptonTextBox : TextBox
{
    public KryptonTextBox() { ButtonSpecs = new ButtonSpecAnyCollection(this); StateCommon = new PaletteState(this); }
    public ButtonSpecAnyCollection ButtonSpecs { get; }
    public PaletteState StateCommon { get; }
    public bool AllowButtonSpecToolTips { get; set; }
    public PaletteMode PaletteMode { get; set; }
}

public class KryptonComboBox : ComboBox, ISupportInitialize
{
    public KryptonComboBox() { ButtonSpecs = new ButtonSpecAnyCollection(this); StateCommon = new PaletteState(this); }
    public ButtonSpecAnyCollection ButtonSpecs { get; }
    public PaletteState StateCommon { get; }
    public bool AllowButtonSpecToolTips { get; set; }
    public PaletteMode PaletteMode { get; set; }
    /// <summary>The Krypton control draws its items whatever DrawMode is set, so the value is kept here and the base ComboBox draws as Normal.</summary>
    public new DrawMode DrawMode { get; set; }
    public void BeginInit() { }
    public void EndInit() { }
}

public class KryptonNumericUpDown : NumericUpDown
{
    public KryptonNumericUpDown() { StateCommon = new PaletteState(this); }
    public PaletteState StateCommon { get; }
    public PaletteMode PaletteMode { get; set; }
}

public class KryptonListBox : ListBox
{
    public KryptonListBox() { StateCommon = new PaletteState(this); }
    public PaletteState StateCommon { get; }
}

public class KryptonDateTimePicker : DateTimePicker
{
    public KryptonDateTimePicker() { StateCommon = new PaletteState(this); }
    public PaletteState StateCommon { get; }
}

public class KryptonTrackBar : TrackBar
{
    public PaletteBackStyle BackStyle { get; set; }
    public bool DrawBackground { get; set; }
}

public class KryptonPanel : Panel, ISupportInitialize
{
    public KryptonPanel() { StateCommon = new PaletteState(this); }
    public PaletteState StateCommon { get; }
    public PaletteMode PaletteMode { get; set; }
    public void BeginInit() { }
    public void EndInit() { }
}

public class KryptonSplitterPanel : KryptonPanel { }

/// <summary>A SplitContainer whose Panel1/Panel2 are Krypton panels filling the real ones.</summary>
public class KryptonSplitContainer : SplitContainer
{
    public KryptonSplitContainer()
    {
        Panel1 = new KryptonSplitterPanel { Dock = DockStyle.Fill };
        Panel2 = new KryptonSplitterPanel { Dock = DockStyle.Fill };
        base.Panel1.Controls.Add(Panel1);
        base.Panel2.Controls.Add(Panel2);
    }
    public new KryptonSplitterPanel Panel1 { get; }
    public new KryptonSplitterPanel Panel2 { get; }
    public PaletteMode PaletteMode { get; set; }
}

/// <summary>A thin line.</summary>
public class KryptonBorderEdge : Control
{
    Orientation _orientation;
    public KryptonBorderEdge() { Size = new Size(50, 1); }
    public Orientation Orientation { get => _orientation; set { _orientation = value; Invalidate(); } }
    public PaletteState StateCommon { get; } = new PaletteState(null);
    public override bool AutoSize { get; set; }
    protected override void OnPaint(PaintEventArgs e)
    {
        if (Orientation == Orientation.Horizontal) e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, Width, 0);
        else e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, 0, Height);
    }
}

/// <summary>A header strip: image, Values.Heading in bold, Values.Description after it.</summary>
public class KryptonHeader : Control
{
    public KryptonHeader()
    {
        Values = new ContentValues(this);
        StateCommon = new PaletteState(this);
        BackColor = Color.FromArgb(221, 230, 242);
        Size = new Size(200, 30);
        SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public ContentValues Values { get; }
    public PaletteState StateCommon { get; }
    public HeaderStyle HeaderStyle { get; set; }
    public PaletteMode PaletteMode { get; set; }
    public VisualOrientation Orientation { get; set; }
    protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
    protected override void OnPaint(PaintEventArgs e)
    {
        int x = 4;
        if (Values.Image != null) { e.Graphics.DrawImage(Values.Image, x, (Height - Values.Image.Height) / 2, Values.Image.Width, Values.Image.Height); x += Values.Image.Width + 4; }
        using var bold = new Font(Font, FontStyle.Bold);
        var r = new Rectangle(x, 0, Width - x, Height);
        TextRenderer.DrawText(e.Graphics, Text, bold, r, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
        if (!string.IsNullOrEmpty(Values.Description))
            TextRenderer.DrawText(e.Graphics, Values.Description, Font, r, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Right);
    }
}

public class KryptonForm : Form
{
    public PaletteMode PaletteMode { get; set; }
    public PaletteState StateCommon { get; } = new PaletteState(null);
}

/// <summary>Asks for one line of text; returns it, or an empty string when cancelled.</summary>
public static class KryptonInputBox
{
    public static string Show(string prompt, string caption = "", string defaultResponse = "")
    {
        using var f = new Form { Text = caption, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent,
            MinimizeBox = false, MaximizeBox = false, ClientSize = new Size(360, 110), ShowInTaskbar = false };
        var lbl = new Label { Text = prompt, Location = new Point(10, 10), Size = new Size(340, 20) };
        var txt = new TextBox { Text = defaultResponse, Location = new Point(10, 35), Size = new Size(340, 23) };
        var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(194, 72) };
        var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(275, 72) };
        f.Controls.AddRange(new Control[] { lbl, txt, ok, cancel });
        f.AcceptButton = ok; f.CancelButton = cancel;
        return f.ShowDialog() == DialogResult.OK ? txt.Text : string.Empty;
    }
}
