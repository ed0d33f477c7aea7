''' <summary>
''' The API server could not be reached, or refused a call whose result the caller needs.
''' </summary>
Public Class ObmenoAPIException
    Inherits Exception

    Public Sub New(sMessage As String)
        MyBase.New(sMessage)
    End Sub

    Public Sub New(sMessage As String, oInner As Exception)
        MyBase.New(sMessage, oInner)
    End Sub
End Class
