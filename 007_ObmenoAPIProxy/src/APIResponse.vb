''' <summary>
''' The answer of a server route: Success when the server answered with a success status, the
''' body read as T (JSON, or the text itself for a String), and the server's message otherwise.
''' </summary>
Public Class APIResponse(Of T)
    Public Property Success As Boolean
    Public Property Content As T
    Public Property Message As String
End Class
