' Wraps the shell's SHGetFileInfo call, through ShellDll, to read a path's icon, system image list
' index, type name or display name. Each method builds its flag set, calls SHGetFileInfo once, and
' reads one field of the SHFILEINFO structure. The icon methods mark existing directories with the
' directory attribute. They also destroy any icon handle the shell returns, so no handle outlives
' the call.
Imports System.IO, System.Drawing

Namespace Melvevan.Libraries.VelviTia.ShellFolder
    Public Class Info

        ''' <summary>
        ''' Releases the icon handle that SHGetFileInfo hands back when SHGFI_ICON is requested.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

        ''' <summary>
        ''' Returns Nothing when the shell supplies no icon handle. The returned Icon is a copy that
        ''' owns its own handle; the shell's handle is released before returning.
        ''' </summary>
        Public Shared Function GetIcon(ByVal sFullName As String, Optional ByVal bGetOpenIcon As Boolean = False, Optional ByVal bGetSelectedIcon As Boolean = False, Optional ByVal bGetLinkIcon As Boolean = False, Optional ByVal bGetBigIcon As Boolean = False, Optional ByVal bGetFromAttributes As Boolean = False) As Icon

            Dim ShellInfo As New ShellDll.SHFILEINFO
            Dim FileAttributes As Integer = 0
            ' Options are OR'd onto SHGFI_ICON; for example, bGetOpenIcon with bGetBigIcon gives
            ' SHGFI_ICON Or SHGFI_OPENICON Or SHGFI_LARGEICON, while omitting bGetBigIcon selects
            ' SHGFI_SMALLICON instead.
            Dim SHFlags As Integer = ShellDll.SHGFI_ICON
            Dim Ico As Icon = Nothing

            If bGetSelectedIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_SELECTED
            End If
            If bGetOpenIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_OPENICON
            End If
            If bGetLinkIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_LINKOVERLAY
            End If
            If bGetBigIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_LARGEICON
            Else
                SHFlags = SHFlags Or ShellDll.SHGFI_SMALLICON
            End If

            If bGetFromAttributes = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_USEFILEATTRIBUTES
            End If

            ' With SHGFI_USEFILEATTRIBUTES the shell relies on these attributes rather than the
            ' disk, so an existing directory still gets a folder icon; files and missing paths
            ' pass 0.
            If Directory.Exists(sFullName) = True Then
                FileAttributes = ShellDll.FILE_ATTRIBUTE_DIRECTORY
            Else
                FileAttributes = 0
            End If

            ShellDll.SHGetFileInfo(sFullName, FileAttributes, ShellInfo, ShellDll.cbFileInfo, SHFlags)

            If ShellInfo.hIcon <> IntPtr.Zero Then
                ' Icon.FromHandle does not take ownership of the handle, so Tmp is cloned and
                ' disposed, and the shell's handle is then freed explicitly.
                Using Tmp As Icon = Icon.FromHandle(ShellInfo.hIcon)
                    Ico = CType(Tmp.Clone(), Icon)
                End Using
                DestroyIcon(ShellInfo.hIcon)
            End If

            Return Ico

        End Function

        ''' <summary>
        ''' Returns the icon's index in the shell's system image list. There is no size option here;
        ''' the small-icon flag is always added at the call.
        ''' </summary>
        Public Shared Function GetIconIndex(ByVal sFullName As String, Optional ByVal bGetOpenIcon As Boolean = False, Optional ByVal bGetSelectedIcon As Boolean = False, Optional ByVal bGetLinkIcon As Boolean = False, Optional ByVal bGetFromAttributes As Boolean = False) As Integer

            Dim ShellInfo As New ShellDll.SHFILEINFO
            Dim FileAttributes As Integer = 0
            Dim SHFlags As Integer = ShellDll.SHGFI_ICON Or ShellDll.SHGFI_SYSICONINDEX
            Dim RetVal As Integer

            If bGetSelectedIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_SELECTED
            End If
            If bGetOpenIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_OPENICON
            End If
            If bGetLinkIcon = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_LINKOVERLAY
            End If

            If bGetFromAttributes = True Then
                SHFlags = SHFlags Or ShellDll.SHGFI_USEFILEATTRIBUTES
            End If

            If Directory.Exists(sFullName) = True Then
                FileAttributes = ShellDll.FILE_ATTRIBUTE_DIRECTORY
            Else
                FileAttributes = 0
            End If

            ShellDll.SHGetFileInfo(sFullName, FileAttributes, ShellInfo, ShellDll.cbFileInfo, SHFlags Or ShellDll.SHGFI_SMALLICON)

            RetVal = ShellInfo.iIcon

            ' SHGFI_ICON is still requested here, so a handle may come back; only the index is
            ' kept, so the handle is destroyed.
            If ShellInfo.hIcon <> IntPtr.Zero Then
                DestroyIcon(ShellInfo.hIcon)
            End If

            Return RetVal

        End Function

        ''' <summary>
        ''' Returns the shell's type description for the path. No attributes or
        ''' SHGFI_USEFILEATTRIBUTES are passed, so the shell inspects the path itself.
        ''' </summary>
        Public Shared Function GetFileType(ByVal sFullName As String) As String

            Dim ShellInfo As New ShellDll.SHFILEINFO

            ShellDll.SHGetFileInfo(sFullName, 0, ShellInfo, ShellDll.cbFileInfo, ShellDll.SHGFI_TYPENAME)

            Dim sRet As String = ShellInfo.szTypeName
            Return sRet

        End Function

        ''' <summary>
        ''' Returns the name the shell displays for the path, read from szDisplayName.
        ''' </summary>
        Public Shared Function GetDisplayName(ByVal sFullName As String) As String

            Dim ShellInfo As New ShellDll.SHFILEINFO

            ShellDll.SHGetFileInfo(sFullName, 0, ShellInfo, ShellDll.cbFileInfo, ShellDll.SHGFI_DISPLAYNAME)

            Dim sRet As String = ShellInfo.szDisplayName
            Return sRet

        End Function

    End Class
End Namespace
