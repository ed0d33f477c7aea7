Imports System.Configuration
Imports System.Windows.Forms
Imports System.IO

Namespace Melvevan.Libraries.VelviTia.CustomSettings

    Public Class UserFileSettingsProvider
        Inherits cBaseSettingsProvider

        Private m_sFile As String

        Public Sub New()
        End Sub

        'Perform runtime initialization of this instance and build the
        'path of the user settings file.
        Public Overloads Overrides Sub Initialize(ByVal name As String, _
                                                  ByVal col As System.Collections.Specialized.NameValueCollection)

            ' The name argument is ignored; the application name is passed to the base provider
            ' instead.
            MyBase.Initialize(Me.ApplicationName, col)

            m_sFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            m_sFile = Path.Combine(m_sFile, Me.GetCompanyName)
            m_sFile = Path.Combine(m_sFile, Me.ApplicationName)
            m_sFile = Path.Combine(m_sFile, "user.config")

        End Sub

        'Save the set of given properties and values to storage.        
        Public Overloads Overrides Sub SetPropertyValues( _
                ByVal context As SettingsContext, _
                ByVal propvals As SettingsPropertyValueCollection)
            ' get the user settings
            Dim dtSettings As DataTable = Me.CreateDataTable
            For Each spv As SettingsPropertyValue In propvals
                ' Only serialized values are written; a property left out here loads later without
                ' a stored value.
                If Not (IsNothing(spv.SerializedValue)) Then
                    Dim dr As DataRow = dtSettings.NewRow
                    dr.Item("SerializedValue") = spv.SerializedValue
                    dr.Item("Name") = spv.Name
                    dtSettings.Rows.Add(dr)
                End If
            Next
            ' save a user settings file
            Directory.CreateDirectory(Path.GetDirectoryName(m_sFile))
            ' The file is rewritten from scratch with just the values passed in, so settings left
            ' out disappear.
            If File.Exists(m_sFile) = True Then
                File.Delete(m_sFile)
            End If
            dtSettings.WriteXml(m_sFile)
        End Sub

        'Get the set of values from storage.        
        Public Overloads Overrides Function GetPropertyValues( _
                                            ByVal context As SettingsContext, _
                                            ByVal props As SettingsPropertyCollection) _
                                                As SettingsPropertyValueCollection
            Dim values As New SettingsPropertyValueCollection
            ' get the user settings
            Dim dtSettings As DataTable = Me.CreateDataTable
            If File.Exists(m_sFile) Then
                Try
                    ' A corrupt or unreadable file is ignored; properties not read from it load
                    ' without a stored value.
                    dtSettings.ReadXml(m_sFile)
                Catch
                End Try
            End If

            For Each prop As SettingsProperty In props
                Dim spv As New System.Configuration.SettingsPropertyValue(prop)

                spv.IsDirty = False
                Dim dr As DataRow = dtSettings.Rows.Find(prop.Name)
                If Not (IsNothing(dr)) Then
                    spv.SerializedValue = dr.Item("SerializedValue")
                End If


                values.Add(spv)

            Next

            GetPropertyValues = values

        End Function
        Private Function CreateDataTable() As DataTable

            Dim dt As New DataTable("Settings")
            Dim col As DataColumn = dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("SerializedValue", GetType(String))
            ' Rows.Find searches this primary key on Name, and adding a second row with the same
            ' name throws.
            dt.Constraints.Add("PK", col, True)

            CreateDataTable = dt


        End Function
    End Class


   ''' <summary>
   ''' Keeps settings in the registry, under the current user for user-scoped properties and under
   ''' the local machine otherwise.
   ''' </summary>
   Public Class RegistrySettingsProvider
      Inherits cBaseSettingsProvider

      Public Sub New()
      End Sub

      'Perform runtime initialization of this instance.
      Public Overrides Sub Initialize( _
                     ByVal name As String, _
                     ByVal col As System.Collections.Specialized.NameValueCollection)

         MyBase.Initialize(Me.ApplicationName, col)

      End Sub

      'Save the set of given properties and values to storage.
      Public Overrides Sub SetPropertyValues( _
                     ByVal context As SettingsContext, _
                     ByVal propvals As SettingsPropertyValueCollection)

         ' save information to the registry
         For Each spv As SettingsPropertyValue In propvals
            If Not (IsNothing(spv.SerializedValue)) Then
               ' SetValue picks the registry value type from the runtime type of SerializedValue.
               Using key As Microsoft.Win32.RegistryKey = GetRegKey(spv.Property)
                  key.SetValue(spv.Name, spv.SerializedValue)
               End Using
            End If
         Next

      End Sub

      'Get the set of values from storage.
      Public Overrides Function GetPropertyValues( _
                     ByVal context As SettingsContext, _
                     ByVal props As SettingsPropertyCollection) _
                  As SettingsPropertyValueCollection

         Dim values As New SettingsPropertyValueCollection

         ' get information from the registry
         For Each prop As SettingsProperty In props

            Dim spv As New System.Configuration.SettingsPropertyValue(prop)
            spv.IsDirty = False
            ' GetValue returns Nothing when the value is absent, so unsaved properties load
            ' without a stored value.
            spv.SerializedValue = GetValueFromRegKey(prop)

            values.Add(spv)
         Next

         Return values

      End Function

      'Return the registry key in which to save and load
      'application settings.
      Private Function GetRegKey(ByVal prop As SettingsProperty) As Microsoft.Win32.RegistryKey

         Dim appRoot As Microsoft.Win32.RegistryKey

         If Me.IsUserScoped(prop) = True Then
            ' save the value for user scope
            appRoot = Microsoft.Win32.Registry.CurrentUser
         Else
            ' save the value for application scope
            appRoot = Microsoft.Win32.Registry.LocalMachine
         End If

         ' CreateSubKey opens the key if it exists or creates it, and returns it writable; this
         ' runs once for every property read or written.
         appRoot = appRoot.CreateSubKey(Me.GetSubKeyPath)
         Return appRoot

      End Function

      'Read a stored value; application-scoped values are read from a read-only key.
      Private Function GetValueFromRegKey(ByVal prop As SettingsProperty) As Object
         If Me.IsUserScoped(prop) = True Then
            Using key As Microsoft.Win32.RegistryKey = GetRegKey(prop)
               Return key.GetValue(prop.Name)
            End Using
         End If
         Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Me.GetSubKeyPath)
            If key Is Nothing Then Return Nothing
            Return key.GetValue(prop.Name)
         End Using
      End Function

      'Return the registry subkey in which to save and load
      'application settings.
      Private Function GetSubKeyPath() As String
         ' For example, company A and application B give Software\A\B under the chosen hive.
         Return "Software\" & Me.GetCompanyName & "\" & Me.ApplicationName
      End Function

   End Class
End Namespace
