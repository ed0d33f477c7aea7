// Stand-in for SuperPerformanceChart: a control that draws the values added to each named series as
// filled lines (newest at the right), with each series' formatted value and an optional progress bar.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace SuperPerformanceChart;

/// <summary>
/// AddValue appends to a named series (an unknown name is dropped), removes the oldest value once
/// the count passes MaxValues, and repaints through BeginInvoke when called off the UI thread.
/// OnPaint takes only as many of the newest values as fit at ValueSpacing pixels apart, and maps
/// each one against a maximum: the series' own, or under ScaleAllSeries the largest of all series.
/// Series.Max returns 1 for an empty or non-positive series and, in multiples_of_ten mode, rounds
/// up to a power of ten, so a peak of 37 scales against 100. Progress is clamped to 0–100.
/// </summary>
public enum TimerMode { Disabled, Internal, Auto }

public class TextStyle { public Font Font { get; set; } public Color Color { get; set; } = Color.Black; }
public class LineStyle { public Color Color { get; set; } public float Width { get; set; } = 1; public DashStyle DashStyle { get; set; } }
public class FillStyle { public Color StartColor { get; set; } public Color EndColor { get; set; } public int Alpha { get; set; } = 128; }
public class GridLineStyle { public Color Color { get; set; } = Color.LightGray; public DashStyle DashStyle { get; set; } public bool Visisble { get; set; } = true; }
public class BackgroundStyle { public Color StartColor { get; set; } = Color.White; public Color EndColor { get; set; } = Color.White; }
public class ProgressStyle { public bool Visible { get; set; } public FillStyle Fill { get; } = new FillStyle(); public TextStyle Text { get; } = new TextStyle(); }

public class SeriesStyle
{
    public SeriesStyle(Color color) { Line.Color = color; Fill.StartColor = Fill.EndColor = color; }
    public TextStyle Text { get; } = new TextStyle();
    public LineStyle Line { get; } = new LineStyle();
    public FillStyle Fill { get; } = new FillStyle();
}

public class Series
{
    public enum eValueDisplayType { PlainOrFormatted, AutomaticReduceBytes, only_max_value, Custom, All, None }
    public enum eScaleMode { Proportional, multiples_of_ten, Scaled }
    public Series(string name, string text, SeriesStyle style) { Name = name; Text = text; Style = style; }
    public string Name { get; }
    public string Text { get; set; }
    public SeriesStyle Style { get; set; }
    public eValueDisplayType ValueDisplayType { get; set; }
    public eScaleMode ScaleMode { get; set; }
    public Func<double, string> SeriesValueFormatter { get; set; }
    public List<double> Values { get; } = new List<double>();

    internal double Max()
    {
        double m = Values.Count == 0 ? 0 : Values.Max();
        if (ScaleMode == eScaleMode.multiples_of_ten && m > 0) m = Math.Pow(10, Math.Ceiling(Math.Log10(m)));
        return m <= 0 ? 1 : m;
    }

    internal string Label()
    {
        if (Values.Count == 0 || ValueDisplayType == eValueDisplayType.None) return Text;
        double v = ValueDisplayType == eValueDisplayType.only_max_value ? Values.Max() : Values[Values.Count - 1];
        return SeriesValueFormatter != null ? SeriesValueFormatter(v) : Text + " : " + v.ToString("0.##");
    }
}

public class SuperPerfChart : Control
{
    public SuperPerfChart() { SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true); }

    public Dictionary<string, Series> SeriesCollection { get; } = new Dictionary<string, Series>();
    public long MaxValues { get; set; } = 1024;
    public long ValueSpacing { get; set; } = 5;
    public long TimerInterval { get; set; } = 100;
    public TimerMode TimerMode { get; set; }
    public bool AntiAliasing { get; set; } = true;
    public bool ScaleAllSeries { get; set; }
    public Border3DStyle BorderStyle { get; set; } = Border3DStyle.Flat;
    long _progress;
    public long Progress { get => _progress; set { _progress = Math.Max(0, Math.Min(100, value)); Invalidate(); } }
    public ProgressStyle ProgressStyle { get; } = new ProgressStyle();
    public BackgroundStyle BackgroundStyle { get; } = new BackgroundStyle();
    public GridLineStyle HorizontalGridLine { get; } = new GridLineStyle();
    public GridLineStyle VerticalGridLine { get; } = new GridLineStyle();

    public void AddSeries(string name, string text, SeriesStyle style) => SeriesCollection[name] = new Series(name, text, style);

    public void AddValue(string name, double value)
    {
        if (!SeriesCollection.TryGetValue(name, out var s)) return;
        s.Values.Add(value);
        if (s.Values.Count > Math.Max(1, MaxValues)) s.Values.RemoveAt(0);
        if (InvokeRequired) BeginInvoke((Action)Invalidate); else Invalidate();
    }

    public void Clear() { foreach (var s in SeriesCollection.Values) s.Values.Clear(); Invalidate(); }

    protected override void OnPaint(PaintEventArgs e)
    {
        var g = e.Graphics;
        var r = ClientRectangle;
        if (r.Width < 2 || r.Height < 2) return;
        using (var bg = new LinearGradientBrush(r, BackgroundStyle.StartColor, BackgroundStyle.EndColor, LinearGradientMode.Vertical)) g.FillRectangle(bg, r);
        g.SmoothingMode = AntiAliasing ? SmoothingMode.AntiAlias : SmoothingMode.None;
        using (var pen = new Pen(HorizontalGridLine.Color) { DashStyle = HorizontalGridLine.DashStyle })
            if (HorizontalGridLine.Visisble) for (int y = r.Height / 4; y < r.Height; y += Math.Max(4, r.Height / 4)) g.DrawLine(pen, 0, y, r.Width, y);
        using (var pen = new Pen(VerticalGridLine.Color) { DashStyle = VerticalGridLine.DashStyle })
            if (VerticalGridLine.Visisble) for (int x = r.Width; x > 0; x -= 50) g.DrawLine(pen, x, 0, x, r.Height);

        double common = ScaleAllSeries && SeriesCollection.Count > 0 ? SeriesCollection.Values.Max(s => s.Max()) : 0;
        int step = (int)Math.Max(1, ValueSpacing), labelX = 4;
        foreach (var s in SeriesCollection.Values)
        {
            double max = common > 0 ? common : s.Max();
            int n = Math.Min(s.Values.Count, r.Width / step + 2);
            if (n > 1)
            {
                var pts = new List<PointF>();
                for (int i = 0; i < n; i++)
                {
                    double v = s.Values[s.Values.Count - n + i];
                    pts.Add(new PointF(r.Width - 1 - (n - 1 - i) * step, (float)(r.Height - 1 - v / max * (r.Height - 2))));
                }
                var area = new List<PointF>(pts) { new PointF(pts[pts.Count - 1].X, r.Height), new PointF(pts[0].X, r.Height) };
                using (var fill = new SolidBrush(Color.FromArgb(Math.Max(0, Math.Min(255, s.Style.Fill.Alpha)), s.Style.Fill.EndColor))) g.FillPolygon(fill, area.ToArray());
                using (var line = new Pen(s.Style.Line.Color, s.Style.Line.Width)) g.DrawLines(line, pts.ToArray());
            }
            var label = s.Label();
            var font = s.Style.Text.Font ?? Font;
            TextRenderer.DrawText(g, label, font, new Point(labelX, 2), s.Style.Text.Color);
            labelX += TextRenderer.MeasureText(label, font).Width + 8;
        }
        if (ProgressStyle.Visible)
        {
            var bar = new Rectangle(0, r.Height - 6, (int)(r.Width * Progress / 100), 6);
            if (bar.Width > 0)
                using (var b = new LinearGradientBrush(new Rectangle(0, bar.Top, r.Width, 6), ProgressStyle.Fill.StartColor, ProgressStyle.Fill.EndColor, LinearGradientMode.Horizontal))
                    g.FillRectangle(b, bar);
        }
        ControlPaint.DrawBorder3D(g, r, BorderStyle);
    }
}
