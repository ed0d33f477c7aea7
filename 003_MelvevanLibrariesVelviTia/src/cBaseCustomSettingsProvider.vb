' Provides an abstract SettingsProvider base whose application name always comes from the entry
' assembly. Derived providers get helpers to read the entry assembly's company name and to tell
' whether a setting property is user scoped.
Imports System
Imports System.Configuration
Imports System.Runtime.InteropServices
Imports System.Collections.Specialized
Imports System.Reflection
Imports System.Diagnostics
Imports System.Security.Permissions

Namespace Melvevan.Libraries.VelviTia
    Public MustInherit Class cBaseCustomSettingsProvider
        Inherits SettingsProvider
        ''' <summary>
        ''' Recomputed from the entry assembly on every get; the setter keeps nothing, so callers
        ''' cannot rename the application.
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
        ''' The supplied provider name is dropped, and ApplicationName is passed to the base
        ''' initializer in its place.
        ''' </summary>
        Public Overrides Sub Initialize(ByVal name As String, ByVal col As NameValueCollection)
            MyBase.Initialize(ApplicationName, col)
        End Sub

        Protected Function GetCompanyName() As String
            Dim oA As Assembly

            oA = Assembly.GetEntryAssembly()

            ' Reads the Win32 file version resource of the entry assembly's file on disk.
            Dim oInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(oA.Location)

            Return oInfo.CompanyName
        End Function

        Protected Function IsUserScoped(ByVal prop As SettingsProperty) As Boolean
            Dim dEntry As DictionaryEntry
            Dim bReturn As Boolean
            Dim oTemp As Attribute

            ' Stops at the first attribute whose exact type is UserScopedSettingAttribute, and
            ' otherwise returns False.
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
