' Draws described-task cells with ClearType text, antialiased shapes and high-quality compositing
' and pixel offsets, set on the Graphics before the base renderer paints.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Namespace Obmeno
Public Class JobDetailRenderer
    Inherits BrightIdeasSoftware.DescribedTaskRenderer

    Public Overrides Sub Render(g As Graphics, r As Rectangle)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        MyBase.Render(g, r)
    End Sub
End Class
End Namespace
