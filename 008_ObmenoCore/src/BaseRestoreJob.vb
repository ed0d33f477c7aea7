Namespace Obmeno.Core
    Public MustInherit Class BaseRestoreJob

        Inherits BaseJob

        ''' <summary>
        ''' This is the file that will be imported, it may be an xva, partial xva, or a json file. 
        ''' Normally we will import from a single XVA file or from a Zip file that contains a nested XVA together with certain required metadata files.  
        ''' We may not support json (correctly), and if we do, the file list will also include various partial xva files. We will also have to determine if we are to copy or merge them.
        '''
        '''from ImportJobEditor, XVAEditorControl ONLY
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ObmenoFile As String


        ''' <summary>
        ''' The default is a file on this machine rather than one on the host.
        ''' </summary>
        Public Property LocationType As eRestoreLocationType = eRestoreLocationType.LocalFileSystem

        Public Property WithRestore As Boolean = False
        Public Property StartMachine As Boolean = False
        Public Property StorageId As String

        Private m_sTempFolder As String
        Public Property TempFolder As String
            Get
                ' VB "=" treats Nothing and "" as equal here, so an unset or blank folder falls
                ' back to the system temp directory.
                If m_sTempFolder = "" Then
                    ' The system temp directory is returned without a trailing separator, and no
                    ' file is created. Serializing the job reads this getter, so the
                    ' saved XML holds the resolved temp path, not a blank.
                    Return System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar)
                Else
                    Return m_sTempFolder
                End If
            End Get
            Set(value As String)
                m_sTempFolder = value
            End Set
        End Property

        Public Sub New()

            ' This runs after the BaseJob constructor. The name is 24-hour time followed by day,
            ' month and two-digit year; for example, a job created at 09:30 starts with
            ' "Restore_0930-". When the job is loaded from XML, the stored DisplayName replaces
            ' this.
            DisplayName = "Restore_" & Date.Now.ToString("HHmm-ddMMyy")

        End Sub

        Public Enum eRestoreLocationType
            LocalFileSystem
            ServerFileSystem
        End Enum
    End Class
End Namespace
