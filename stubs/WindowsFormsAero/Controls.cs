// Stand-in for WindowsFormsAero: its controls are the plain Windows Forms ones, with the Aero extras
// the designers set (cue banners, labeled dividers).
using System.Drawing;
using System.Windows.Forms;

namespace WindowsFormsAero;

public static class OsSupport
{
    /// <summary>The stand-in TaskDialog runs everywhere, so callers take its path.</summary>
    public static bool IsVistaOrBetter => true;
}

public class AeroForm : Form { }
public class Button : System.Windows.Forms.Button { }
public class ComboBox : System.Windows.Forms.ComboBox { }
public class ProgressBar : System.Windows.Forms.ProgressBar { }
public class TreeView : System.Windows.Forms.TreeView { }
public class ListView : System.Windows.Forms.ListView { }
public class CommandLink : System.Windows.Forms.Button { }

/// <summary>A text box that shows CueBannerText in grey while it is empty.</summary>
public class TextBox : System.Windows.Forms.TextBox
{
    /// <summary>
    /// The cue banner is a child label laid over the text in this stub, where the library sets the
    /// native edit control's cue banner; a click on the label moves focus to the box.
    /// </summary>
    readonly Label _cue = new Label { ForeColor = SystemColors.GrayText, BackColor = Color.Transparent, AutoSize = false, Dock = DockStyle.Fill, Visible = false };
    bool _showCueFocused;
    public TextBox()
    {
        _cue.Click += (s, e) => Focus();
        Controls.Add(_cue);
    }
    public string CueBannerText { get => _cue.Text; set { _cue.Text = value; UpdateCue(); } }
    public bool ShowCueFocused { get => _showCueFocused; set { _showCueFocused = value; UpdateCue(); } }
    void UpdateCue() => _cue.Visible = TextLength == 0 && !string.IsNullOrEmpty(_cue.Text) && (_showCueFocused || !Focused);
    protected override void OnTextChanged(System.EventArgs e) { base.OnTextChanged(e); UpdateCue(); }
    protected override void OnGotFocus(System.EventArgs e) { base.OnGotFocus(e); UpdateCue(); }
    protected override void OnLostFocus(System.EventArgs e) { base.OnLostFocus(e); UpdateCue(); }
}

/// <summary>A caption with a line beside it or under it.</summary>
public class LabeledDivider : Control
{
    public enum DividerPositions { Right, Bottom }
    public LabeledDivider() { Size = new Size(150, 23); SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); }
    public Color DividerColor { get; set; } = SystemColors.ControlDark;
    public DividerPositions DividerPosition { get; set; } = DividerPositions.Right;
    protected override void OnTextChanged(System.EventArgs e) { base.OnTextChanged(e); Invalidate(); }
    protected override void OnPaint(PaintEventArgs e)
    {
        var size = TextRenderer.MeasureText(e.Graphics, Text, Font);
        TextRenderer.DrawText(e.Graphics, Text, Font, new Rectangle(0, 0, Width, Height), ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        using var pen = new Pen(DividerColor);
        int mid = Height / 2;
        if (DividerPosition == DividerPositions.Bottom) e.Graphics.DrawLine(pen, 0, Height - 1, Width, Height - 1);
        else if (size.Width + 6 < Width) e.Graphics.DrawLine(pen, size.Width + 4, mid, Width, mid);
    }
}
