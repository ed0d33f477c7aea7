' Keeps application settings as Group/Setting/Value rows in named tables of one DataSet shared by
' every instance, and writes it as XML with its schema to a Settings.dat file. The constructor
' loads the file once per process, then finds or creates the section table for the instance.
' SaveSetting, DeleteSetting and GetSetting look up rows by group and setting, and changes are
' persisted through Add, Delete and Save. MoveFirst takes a filtered, ordered snapshot that
' MoveNext walks, and GetList and GetArrayList return the distinct values of one column.
Imports System.IO
Imports System.Security.AccessControl
Imports Microsoft.Win32

Namespace Melvevan.Libraries.VelviTia.CustomSettings
    Class cSettingsBase
        Implements IDisposable

#Region "MemberVariables"
        ''' <summary>
        ''' Shared by all instances, so every section lives in the same DataSet and each Save writes
        ''' all of them to one file.
        ''' </summary>
        Protected Shared m_DS As DataSet
        ''' <summary>
        ''' Also shared, so each new instance overwrites it and every later Save goes to the path
        ''' given last.
        ''' </summary>
        Protected Shared m_sFileName As String
        ''' <summary>
        ''' The section table this instance reads and writes; its name is the section name passed to
        ''' the constructor.
        ''' </summary>
        Protected m_DT As DataTable
        ''' <summary>
        ''' Snapshot taken by MoveFirst and walked by MoveNext; rows added afterwards are not in it.
        ''' </summary>
        Private m_EnumRows As DataRow()
        Private m_iIndex As Integer
        Private m_bAutoSave As Boolean
#End Region

#Region "New()"
        ''' <summary>
        ''' The file is always named Settings.dat inside the given folder, so a path of C:\Data
        ''' yields C:\Data\Settings.dat.
        ''' </summary>
        Public Sub New(ByVal sPath As String, ByVal sSectionName As String, Optional ByVal bAutoSave As Boolean = True)
            Initialize(sPath & "\" & "Settings" & ".dat", sSectionName, bAutoSave)
        End Sub
#End Region

#Region "Initialize()"
        Private Sub Initialize(ByVal sFileName As String, ByVal sSectionName As String, Optional ByVal bAutoSave As Boolean = True)
            m_sFileName = sFileName
            m_bAutoSave = bAutoSave
            Try
                ' The DataSet is built and read from disk only for the first instance in the
                ' process, and later instances reuse it even if their path differs.
                If m_DS Is Nothing Then
                    m_DS = New DataSet("AppSettings")
                    If File.Exists(m_sFileName) Then
                        m_DS.ReadXml(m_sFileName)
                    End If
                End If
                m_DT = m_DS.Tables.Item(sSectionName)
                If m_DT Is Nothing Then
                    m_DT = New DataTable(sSectionName)
                    m_DS.Tables.Add(m_DT)
                End If
                ' A table created here, or one read without columns, gets the three string columns
                ' that every lookup filter relies on.
                If m_DT.Columns.Count = 0 Then
                    m_DT.Columns.Add("Group", GetType(String))
                    m_DT.Columns.Add("Setting", GetType(String))
                    m_DT.Columns.Add("Value", GetType(String))
                End If

                m_DT.Select("")
                ' Save writes only when the DataSet reports pending changes, so constructing an
                ' instance does not always touch the file.
                Save()
            Catch ex As Exception
                Throw
            End Try
        End Sub
#End Region

#Region "Delete(..)"
        Private Function Delete(ByVal sFilter As String) As Boolean
            Dim bResult As Boolean
            Dim rowsFound As DataRow()
            Dim i As Integer

            Try
                ' Every row matching the filter is removed, not just the first, and with autosave
                ' off the removal stays in memory until a later Save.
                rowsFound = m_DT.Select(sFilter)
                For i = 0 To rowsFound.Length - 1
                    m_DT.Rows.Remove(rowsFound(i))
                Next
                If m_bAutoSave = True Then Save()
                m_DT.Select("")
                bResult = True
            Catch ex As Exception
                Throw ex
            End Try
            Return bResult
        End Function
#End Region

#Region "Add(..)"
        Private Function Add(ByVal oRow As DataRow, Optional ByVal bNoSave As Boolean = False) As Boolean
            Dim bResult As Boolean
            Try
                m_DT.Rows.Add(oRow)
                ' Passing bNoSave as True defers writing even when autosave is on.
                If bNoSave = False And m_bAutoSave = True Then Save()
                bResult = True
            Catch ex As Exception
                Throw ex
            End Try
            Return bResult
        End Function
#End Region

#Region "Save()"
        Protected Sub Save()
            Try
                ' The whole DataSet, every section included, is written with its schema so ReadXml
                ' can rebuild the tables and columns on the next load.
                If m_DT.DataSet.HasChanges() = True Then
                    m_DT.Select("", "")
                    m_DT.DataSet.WriteXml(m_sFileName, XmlWriteMode.WriteSchema)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property Count() As Integer
            Get
                m_DT.Select("")
                ' Counts every row in this section, whatever filter an earlier MoveFirst used.
                Count = m_DT.Rows.Count
            End Get
        End Property
#End Region

#Region "MoveFirst(..)"
        Public Function MoveFirst(ByVal sFilter As String, ByVal sOrder As String) As DataRow
            Dim oRow As DataRow = Nothing
            Try
                ' Select returns an array, so the cursor walks a fixed snapshot. When nothing
                ' matches, Nothing is returned and the index stays at zero.
                m_EnumRows = m_DT.Select(sFilter, sOrder)
                m_iIndex = 0
                If m_EnumRows.Length > 0 Then
                    oRow = m_EnumRows(m_iIndex)
                End If
            Catch ex As Exception
                Throw ex
            End Try
            MoveFirst = oRow
        End Function
#End Region

#Region "MoveNext()"
        Public Function MoveNext() As DataRow
            Dim oRow As DataRow = Nothing
            Try
                ' MoveFirst must run first to set the snapshot. Past the last row the index stays
                ' put, and every further call returns Nothing.
                If m_iIndex < m_EnumRows.Length - 1 Then
                    m_iIndex += 1
                    oRow = m_EnumRows(m_iIndex)
                End If
            Catch ex As Exception
                Throw ex
            End Try
            MoveNext = oRow
        End Function
#End Region

#Region "GetArrayList(..)"
        Public Function GetArrayList(ByVal sField As String) As ArrayList
            Dim oList As New ArrayList()
            Dim rowsFound As DataRow()
            Dim i As Integer
            Dim sBookMark As String = ""
            Dim sValue As String
            Try
                ' Sorting by the field puts equal values next to each other, so comparing each
                ' value with the previous one drops duplicates. The bookmark starts empty, so
                ' empty or null values are never added.
                rowsFound = m_DT.Select("", sField)
                For i = 0 To rowsFound.Length - 1
                    sValue = rowsFound(i).Item(sField).ToString()
                    If sBookMark <> sValue Then
                        oList.Add(sValue)
                        sBookMark = sValue
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try
            GetArrayList = oList
        End Function
#End Region

#Region "GetList(..)"
        Public Function GetList(ByVal sField As String) As String
            Dim sResult As String
            Dim sList As String = ""
            Dim sBookMark As String = ""
            Dim sValue As String
            Dim rowsFound As DataRow()
            Dim i As Integer
            Try
                ' Values b, a, b sort to a, b, b, and skipping repeats gives "a,b,". The trailing
                ' comma is then cut to leave "a,b".
                rowsFound = m_DT.Select("", sField & " ASC")
                For i = 0 To rowsFound.Length - 1
                    sValue = rowsFound(i).Item(sField).ToString()
                    If sBookMark <> sValue Then
                        sList &= sValue & ","
                        sBookMark = sValue
                    End If
                Next
                If Len(sList) > 0 Then
                    sResult = Left(sList, Len(sList) - 1)
                Else
                    sResult = ""
                End If
            Catch ex As Exception
                Throw ex
            End Try
            GetList = sResult
        End Function
#End Region

#Region "Settings load and save functions"
        'Doubles single quotes so a value can be used inside a filter expression
        Private Shared Function EscapeFilterValue(ByVal sValue As String) As String
            ' For example it's becomes it''s, which the filter reads as the literal text it's.
            Return Replace(sValue, "'", "''")
        End Function

        'sGroup = The name of the settings group
        'sSetting = The name of the setting object
        'sValue = The setting value to save
        Public Function SaveSetting(ByRef sGroup As String, ByRef sSetting As String, ByRef sValue As String) As Boolean
            Dim bResult As Boolean
            Dim oRow As DataRow
            Dim oFound As DataRow()
            Try
                ' Only the first matching row is updated, and Group and Setting are rewritten with
                ' the same values.
                oFound = m_DT.Select("Group = '" & EscapeFilterValue(sGroup) & "' AND Setting = '" & EscapeFilterValue(sSetting) & "'")
                If oFound.Length = 0 Then
                    oRow = m_DT.NewRow()
                    oRow("Group") = sGroup
                    oRow("Setting") = sSetting
                    oRow("Value") = sValue
                    Add(oRow)
                Else
                    oRow = oFound(0)
                    oRow("Group") = sGroup
                    oRow("Setting") = sSetting
                    oRow("Value") = sValue
                End If
                ' This Save runs whatever the autosave flag is, so SaveSetting writes pending
                ' changes to the file even when autosave is off.
                Save()
                bResult = True
            Catch ex As Exception
                Throw ex
            End Try
            Return bResult
        End Function

        'sGroup = The name of the settings group
        'sSetting = The name of the setting object
        Public Function DeleteSetting(ByRef sGroup As String, ByRef sSetting As String) As Boolean
            ' Returns True once the matching rows are removed, including when none matched.
            DeleteSetting = Delete("Group = '" & EscapeFilterValue(sGroup) & "' AND Setting = '" & EscapeFilterValue(sSetting) & "'")
        End Function

        'sGroup = The name of the settings group
        'sSetting = The name of the setting object
        'sDefault = The default not found return value
        Public Function GetSetting(ByRef sGroup As String, ByRef sSetting As String, ByRef sDefault As String) As String
            Dim oFound As DataRow()
            Dim sReturn As String
            Try
                oFound = m_DT.Select("Group = '" & EscapeFilterValue(sGroup) & "' AND Setting = '" & EscapeFilterValue(sSetting) & "'")
                ' The default is returned both when no row matches and when the lookup throws, so
                ' callers see no exception from here.
                If oFound.Length = 0 Then
                    sReturn = sDefault
                Else
                    sReturn = oFound(0)("Value").ToString
                End If
            Catch ex As Exception
                sReturn = sDefault
            End Try
            GetSetting = sReturn
        End Function
#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only this instance's table is disposed; the shared DataSet and file name are
                    ' left for other instances.
                    m_DT.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
