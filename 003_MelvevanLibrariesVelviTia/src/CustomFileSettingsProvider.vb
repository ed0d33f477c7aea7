Imports System.Configuration
Imports System.Windows.Forms
Imports System.IO

Namespace Melvevan.Libraries.VelviTia
    ''' <summary>
    ''' A custom SettingsProvider that stores user config settings in the file system, in the
    ''' roaming Application Data folder under the company and application name.
    ''' </summary>
    Public Class CustomFileSettingsProvider
        Inherits cBaseCustomSettingsProvider

        Private m_sFile As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initialize this instance and set the m_sFile path
        ''' </summary>
        ''' <param name="name">Not used</param>
        ''' <param name="col">Passed on to the base provider</param>
        Public Overloads Overrides Sub Initialize(ByVal name As String, ByVal col As System.Collections.Specialized.NameValueCollection)
            ' The name argument is ignored; the base provider is initialized with the application
            ' name instead.
            MyBase.Initialize(Me.ApplicationName, col)
            m_sFile = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            m_sFile += "\" & Me.GetCompanyName()
            m_sFile += "\" & Me.ApplicationName & "\user.config"
        End Sub

        Public Overloads Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
            ' get the user settings
            Dim dtSettings As DataTable = Me.CreateDataTable
            For Each spv As SettingsPropertyValue In propvals
                ' Properties with no serialized value get no row, so on the next load they come
                ' back without a stored value.
                If Not (IsNothing(spv.SerializedValue)) Then
                    Dim dr As DataRow = dtSettings.NewRow
                    dr.Item("SerializedValue") = spv.SerializedValue
                    dr.Item("Name") = spv.Name
                    dtSettings.Rows.Add(dr)
                End If
            Next
            ' save a user settings file
            Directory.CreateDirectory(Path.GetDirectoryName(m_sFile))
            ' Each save rewrites the whole file from propvals alone, so settings not passed here
            ' are dropped from it.
            If File.Exists(m_sFile) = True Then
                File.Delete(m_sFile)
            End If
            dtSettings.WriteXml(m_sFile)
        End Sub

        Public Overloads Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal props As SettingsPropertyCollection) As SettingsPropertyValueCollection
            ' create a return value
            Dim values As New SettingsPropertyValueCollection

            ' get the users settings
            Dim dtSettings As DataTable = Me.CreateDataTable
            If File.Exists(m_sFile) Then
                Try
                    ' A missing or unreadable file is ignored, and properties not read from it are
                    ' returned without a stored value.
                    dtSettings.ReadXml(m_sFile)
                Catch
                End Try
            End If

            For Each prop As SettingsProperty In props
                Dim spv As New System.Configuration.SettingsPropertyValue(prop)
                spv.IsDirty = False

                Dim dr As DataRow = dtSettings.Rows.Find(prop.Name)
                If Not (IsNothing(dr) = True) Then
                    spv.SerializedValue = dr.Item("SerializedValue")
                End If
                values.Add(spv)
            Next

            Return values
        End Function

        Private Function CreateDataTable() As DataTable
            Dim dt As DataTable = New DataTable("Settings")
            Dim name As DataColumn = dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("SerializedValue", GetType(String))

            ' Making Name the primary key lets Rows.Find look settings up by name and makes adding
            ' a duplicate name throw.
            dt.Constraints.Add("PK", name, True)
            CreateDataTable = dt
        End Function
    End Class
End Namespace
