' Supplies an abstract settings provider base that names the application after the entry assembly.
' It gives subclasses two helpers: the entry assembly's company name, and a test for whether a
' setting property carries a user-scoped attribute.
Imports System
Imports System.Configuration
Imports System.Runtime.InteropServices
Imports System.Collections.Specialized
Imports System.Reflection
Imports System.Diagnostics
Imports System.Security.Permissions

Namespace Melvevan.Libraries.VelviTia.CustomSettings
    Public MustInherit Class cBaseSettingsProvider
        Inherits SettingsProvider
        ''' <summary>
        ''' The name is read from the entry assembly on every get, and assigned values are
        ''' discarded, so it stays the same for the running process.
        ''' </summary>
        Public Overrides Property ApplicationName() As String
            Get
                Dim oA As Assembly
                Dim strReturn As String

                'get assembly
                oA = Assembly.GetEntryAssembly()

                strReturn = oA.GetName().Name
                Return strReturn

            End Get
            Set(ByVal value As String)
                'do nothing
            End Set
        End Property
        ''' <summary>
        ''' The name passed in is ignored, and the base provider is registered under ApplicationName
        ''' instead.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal name As String, ByVal col As NameValueCollection)
            MyBase.Initialize(ApplicationName, col)
        End Sub

        Protected Function GetCompanyName() As String
            Dim oA As Assembly

            oA = Assembly.GetEntryAssembly()

            ' The company name comes from the file version resource of the entry assembly's file
            ' on disk, found through its Location.
            Dim oInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(oA.Location)

            Return oInfo.CompanyName
        End Function

        Protected Function IsUserScoped(ByVal prop As SettingsProperty) As Boolean
            Dim dEntry As DictionaryEntry
            Dim bReturn As Boolean
            Dim oTemp As Attribute

            ' Only an attribute whose runtime type is exactly UserScopedSettingAttribute counts,
            ' so a derived attribute type would not match. The result stays False when no
            ' attribute matches.
            For Each dEntry In prop.Attributes
                'get the attribute
                oTemp = dEntry.Value

                'compare
                If oTemp.GetType Is GetType(UserScopedSettingAttribute) Then
                    bReturn = True
                    Exit For
                End If

            Next

            Return bReturn
        End Function
    End Class
End Namespace
