Imports System.Xml
Imports System.Drawing

Namespace Melvevan.Libraries.VelviTia.Palettes
    Public Class PaletteManager

        ''' <summary>
        ''' Parses the embedded Palettes XML resource on every call and returns the Name attribute
        ''' of each Palette element in document order.
        ''' </summary>
        Public Shared Function GetPalettes() As String()
            Dim z As New ArrayList
            Dim x As New XmlDocument

            x.LoadXml(My.Resources.Palettes)

            For Each n As XmlNode In x.SelectNodes("/Palettes/Palette")
                ' A Palette element without a Name attribute makes Attributes return Nothing, and
                ' reading Value then throws.
                z.Add(n.Attributes("Name").Value)
            Next

            Return DirectCast(z.ToArray(GetType(String)), String())

        End Function

        ''' <summary>
        ''' Builds the colours of the named palette with iAlphaLevel applied to every entry,
        ''' ignoring any Alpha stored in the resource.
        ''' </summary>
        Public Shared Function GetPalette(ByVal sPaletteName As String, ByVal iAlphaLevel As Integer) As Color()
            Dim z As New ArrayList
            Dim x As New XmlDocument

            ' VB string comparison treats Nothing as equal to an empty string, so both fall back
            ' to the WarmEarth palette.
            If sPaletteName = "" Then
                sPaletteName = "WarmEarth"
            End If

            x.LoadXml(My.Resources.Palettes)

            ' The name is matched exactly against the Name attribute; an unknown name selects no
            ' nodes and yields an empty array.
            For Each n As XmlNode In x.SelectNodes("/Palettes/Palette[@Name=""" & sPaletteName & """]/Colour")
                Dim iRed As Integer = Convert.ToInt32(n.Attributes("Red").Value)
                Dim iGreen As Integer = Convert.ToInt32(n.Attributes("Green").Value)
                Dim iBlue As Integer = Convert.ToInt32(n.Attributes("Blue").Value)
                ' Color.FromArgb throws ArgumentException if the alpha or any channel lies outside
                ' 0 to 255.
                z.Add(Color.FromArgb(iAlphaLevel, iRed, iGreen, iBlue))
            Next

            Return DirectCast(z.ToArray(GetType(Color)), Color())

        End Function

        ''' <summary>
        ''' Same lookup as the overload above, but each colour keeps the Alpha attribute stored in
        ''' the resource, so every Colour element must carry one.
        ''' </summary>
        Public Shared Function GetPalette(ByVal sPaletteName As String) As Color()
            Dim z As New ArrayList
            Dim x As New XmlDocument

            If sPaletteName = "" Then
                sPaletteName = "WarmEarth"
            End If

            x.LoadXml(My.Resources.Palettes)

            For Each n As XmlNode In x.SelectNodes("/Palettes/Palette[@Name=""" & sPaletteName & """]/Colour")
                Dim iAlpha As Integer = Convert.ToInt32(n.Attributes("Alpha").Value)
                Dim iRed As Integer = Convert.ToInt32(n.Attributes("Red").Value)
                Dim iGreen As Integer = Convert.ToInt32(n.Attributes("Green").Value)
                Dim iBlue As Integer = Convert.ToInt32(n.Attributes("Blue").Value)
                z.Add(Color.FromArgb(iAlpha, iRed, iGreen, iBlue))
            Next

            Return DirectCast(z.ToArray(GetType(Color)), Color())

        End Function

        Public Shared Function GetRandomColour() As Color
            Return GetRandomColour(255)
        End Function

        Public Shared Function GetRandomColour(iAlpha As Integer) As Color
            Dim rnd As New Random()
            ' Next(256) returns 0 to 255 inclusive, so each channel covers the full byte range.
            Return Color.FromArgb(iAlpha, rnd.Next(256), rnd.Next(256), rnd.Next(256))
        End Function

        Public Shared Function GetRandomColour(ByVal sPaletteName As String) As Color
            ' Picks from the named palette, so an unknown name gives an empty array and the
            ' indexing in the array overload throws.
            Return GetRandomColour(GetPalette(sPaletteName))
        End Function

        Public Shared Function GetRandomColour(ByVal sPaletteName As String, Alpha As Integer) As Color
            Return GetRandomColour(GetPalette(sPaletteName, Alpha))
        End Function

        Public Shared Function GetRandomColour(ByVal aPalette As Color()) As Color
            Dim rnd As New Random()
            ' An empty array makes Next(0) return 0, and indexing element 0 then throws
            ' IndexOutOfRangeException.
            Return aPalette(rnd.Next(aPalette.Length))
        End Function

        Public Shared Function GetRandomColour(ByVal aPalette As Color(), Alpha As Integer) As Color
            Dim rnd As New Random()
            ' Keeps the picked colour's red, green and blue and replaces only its alpha.
            Return Color.FromArgb(Alpha, aPalette(rnd.Next(aPalette.Length)))
        End Function

    End Class
End Namespace
