' Renders ObjectListView described-task cells with smoother output. It sets anti-aliasing,
' ClearType text and high-quality compositing on the Graphics, then leaves all layout and drawing
' to the base renderer.
Imports BrightIdeasSoftware

Namespace Obmeno
Public Class SmoothDescribedTaskRenderer
    Inherits DescribedTaskRenderer

    Protected Overrides Sub DrawDescribedTask(ByVal g As Graphics, ByVal r As Rectangle, ByVal title As String, ByVal description As String, ByVal imageSelector As Object)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
        ' The quality modes are set before this call, so the base renderer draws the title,
        ' description and image with them.
        MyBase.DrawDescribedTask(g, r, title, description, imageSelector)

    End Sub
End Class
End Namespace
