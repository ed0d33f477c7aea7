// Stand-in for ObjectListView (namespace BrightIdeasSoftware): event arguments, the tool tip icons and
// the renderer base classes that callers subclass.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace BrightIdeasSoftware;

/// <summary>
/// Event arguments that the list view fills from a cell hit test, and the renderer bases that draw
/// a cell's text, or a bold title over a description beside an image given as an Image or an
/// ImageList index.
/// </summary>
public class CellEventArgs : EventArgs
{
    public ObjectListView ListView { get; internal set; }
    public object Model { get; internal set; }
    public OLVColumn Column { get; internal set; }
    public OLVListItem Item { get; internal set; }
    public ListViewItem.ListViewSubItem SubItem { get; internal set; }
    public int RowIndex { get; internal set; } = -1;
    public int ColumnIndex { get; internal set; } = -1;
    public Point Location { get; internal set; }
}

public class CellRightClickEventArgs : CellEventArgs { public ContextMenuStrip MenuStrip { get; set; } }
public class HyperlinkClickedEventArgs : CellEventArgs { public string Url { get; set; } }

public class ToolTipShowingEventArgs : CellEventArgs
{
    public string Text { get; set; }
    public string Title { get; set; }
    public ToolTipControl.StandardIcons StandardIcon { get; set; }
}

public class ToolTipControl
{
    public enum StandardIcons { None, Info, Error }
}

public class FormatRowEventArgs : EventArgs
{
    public ObjectListView ListView { get; internal set; }
    public object Model { get; internal set; }
    public OLVListItem Item { get; internal set; }
    public int RowIndex { get; internal set; }
    public bool UseCellFormatEvents { get; set; }
}

/// <summary>Draws a cell; subclasses override Render.</summary>
public class BaseRenderer
{
    public ObjectListView ListView { get; set; }
    public OLVColumn Column { get; set; }
    public object RowObject { get; set; }
    public Font Font { get; set; }
    public virtual void Render(Graphics g, Rectangle r) =>
        TextRenderer.DrawText(g, Column?.GetStringValue(RowObject) ?? "", Font ?? ListView?.Font ?? Control.DefaultFont, r, SystemColors.WindowText, TextFormatFlags.VerticalCenter);
}

/// <summary>A title in bold over a description, with an optional image to the left.</summary>
public class DescribedTaskRenderer : BaseRenderer
{
    public ImageList ImageList { get; set; }

    /// <summary>
    /// The description passed here is always empty, whereas ObjectListView's own renderer reads it
    /// through DescriptionAspectName.
    /// </summary>
    public override void Render(Graphics g, Rectangle r) =>
        DrawDescribedTask(g, r, Column?.GetStringValue(RowObject) ?? "", "", Column?.GetImage(RowObject));

    protected virtual void DrawDescribedTask(Graphics g, Rectangle r, string title, string description, object imageSelector)
    {
        var image = imageSelector as Image ?? (imageSelector is int i && ImageList != null && i >= 0 && i < ImageList.Images.Count ? ImageList.Images[i] : null);
        if (image != null) { g.DrawImage(image, r.Left, r.Top + 2); r = new Rectangle(r.Left + image.Width + 4, r.Top, r.Width - image.Width - 4, r.Height); }
        var font = Font ?? ListView?.Font ?? Control.DefaultFont;
        using var bold = new Font(font, FontStyle.Bold);
        int h = TextRenderer.MeasureText(g, title, bold).Height;
        TextRenderer.DrawText(g, title, bold, new Rectangle(r.Left, r.Top, r.Width, h), SystemColors.WindowText, TextFormatFlags.EndEllipsis);
        TextRenderer.DrawText(g, description, font, new Rectangle(r.Left, r.Top + h, r.Width, r.Height - h), SystemColors.GrayText, TextFormatFlags.WordBreak);
    }
}
