// Stand-in for ProgressODoom: the barber-pole painter component the designer creates (and attaches to
// nothing); it only keeps its settings.
using System.ComponentModel;
using System.Drawing;

namespace ProgressODoom;

public interface IGlossPainter { }
public interface IProgressBorderPainter { }

public class BarberPoleProgressPainter : Component
{
    public Color Color { get; set; }
    public IGlossPainter GlossPainter { get; set; }
    public IProgressBorderPainter ProgressBorderPainter { get; set; }
}
