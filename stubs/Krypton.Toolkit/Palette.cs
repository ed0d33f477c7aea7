// Stand-in for the Krypton Toolkit (Krypton.Toolkit / ComponentFactory.Krypton.Toolkit): the palette
// enums and the StateCommon/Values holders the designers set. A value that shows (text, colour, font,
// image) is passed to the control; the rest is only kept.
using System;
using System.Drawing;
using System.Windows.Forms;
#if COMPONENTFACTORY
namespace ComponentFactory.Krypton.Toolkit;
#else
namespace Krypton.Toolkit;
#endif

public enum LabelStyle { NormalControl, BoldControl, ItalicControl, TitleControl, NormalPanel, BoldPanel, ItalicPanel, GroupBoxCaption, ToolTip, SuperTip, KeyTip }
public enum ButtonStyle { LowProfile, ListItem, NavigatorMini, InputControl, Form }
public enum PaletteButtonStyle { LowProfile, ButtonSpec }
public enum PaletteMode { Office2010Blue, Office2010Silver, Microsoft365Silver }
public enum PaletteBackStyle { HeaderSecondaryForm }
public enum PaletteRelativeAlign { Near = 0, Center = 1, Far = 2 }
public enum PaletteRelativeEdgeAlign { Near = 0 }
public enum PaletteTextTrim { Word, EllipsisCharacter, EllipsisWord }
public enum InheritBool { True, False }
public enum VisualOrientation { Right }
public enum HeaderStyle { Secondary }
[Flags] public enum PaletteDrawBorders { Top = 1, Bottom = 2, Left = 4, Right = 8, All = 15 }

/// <summary>Text settings of a state; colour and font go to the owning control.</summary>
public class PaletteText
{
    readonly Control _owner;
    Color _color1; Font _font;
    public PaletteText(Control owner) { _owner = owner; }
    public Color Color1 { get => _color1; set { _color1 = value; if (_owner != null) _owner.ForeColor = value; } }
    public Font Font { get => _font; set { _font = value; if (_owner != null && value != null) _owner.Font = value; } }
    public PaletteTextTrim Trim { get; set; }
    public InheritBool MultiLine { get; set; }
    public PaletteRelativeAlign MultiLineH { get; set; }
    public PaletteRelativeAlign TextH { get; set; }
    public PaletteRelativeAlign TextV { get; set; }
}

public class PaletteImage { public PaletteRelativeAlign ImageH { get; set; } public PaletteRelativeAlign ImageV { get; set; } }

public class PaletteBorder
{
    public PaletteDrawBorders DrawBorders { get; set; } = PaletteDrawBorders.All;
    public float Rounding { get; set; }
    public InheritBool Draw { get; set; }
    public Color Color1 { get; set; }
    public int Width { get; set; }
}

public class PaletteBack
{
    readonly Control _owner; Color _color1;
    public PaletteBack(Control owner) { _owner = owner; }
    public Color Color1 { get => _color1; set { _color1 = value; if (_owner != null && !value.IsEmpty) _owner.BackColor = value; } }
}

public class PaletteContent
{
    public PaletteContent(Control owner) { ShortText = new PaletteText(owner); LongText = new PaletteText(null); }
    public PaletteText ShortText { get; }
    public PaletteText LongText { get; }
    public PaletteImage Image { get; } = new PaletteImage();
    public Padding Padding { get; set; }
    public int AdjacentGap { get; set; }
    public PaletteRelativeAlign TextH { get => ShortText.TextH; set => ShortText.TextH = value; }
}

/// <summary>StateCommon/StateNormal/...: every nested setting a designer sets on a Krypton control.</summary>
public class PaletteState
{
    readonly Control _owner;
    PaletteContent _content; PaletteState _comboBox; PaletteBack _back;
    public PaletteState(Control owner) { _owner = owner; }
    public PaletteContent Content => _content ??= new PaletteContent(_owner);
    public PaletteText ShortText => Content.ShortText;
    public PaletteText LongText => Content.LongText;
    public PaletteBorder Border { get; } = new PaletteBorder();
    public PaletteBack Back => _back ??= new PaletteBack(_owner);
    public PaletteState ComboBox => _comboBox ??= new PaletteState(_owner);
    public Padding Padding { get => Content.Padding; set => Content.Padding = value; }
    public Font Font { get => _owner?.Font; set { if (_owner != null && value != null) _owner.Font = value; } }
    public Color TextColor { get => _owner?.ForeColor ?? Color.Empty; set { if (_owner != null) _owner.ForeColor = value; } }
}

/// <summary>Values of a Krypton control: Text is the control's own text; the others redraw it.</summary>
public class ContentValues
{
    readonly Control _owner; readonly Action _changed;
    string _extraText, _description; Image _image;
    public ContentValues(Control owner, Action changed = null) { _owner = owner; _changed = changed; }
    public string Text { get => _owner.Text; set => _owner.Text = value; }
    public string Heading { get => _owner.Text; set => _owner.Text = value; }
    public string ExtraText { get => _extraText; set { _extraText = value; Changed(); } }
    public string Description { get => _description; set { _description = value; Changed(); } }
    public Image Image { get => _image; set { _image = value; Changed(); } }
    public Color ImageTransparentColor { get; set; }
    void Changed() { _changed?.Invoke(); _owner.Invalidate(); }
}

public class ToolTipValues
{
    public bool EnableToolTips { get; set; }
    public string Heading { get; set; }
    public string Description { get; set; }
    public Image Image { get; set; }
}
