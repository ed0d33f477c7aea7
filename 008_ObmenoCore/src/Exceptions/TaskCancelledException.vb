' Exception for an aborted transfer, whose message stamps the local date and time at which it was
' raised.
Namespace Obmeno.Core.Exceptions
Friend Class TaskCancelledException
    Inherits ApplicationException
    Public Sub New()
        MyBase.New("Tranfer Abort raised at " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString())
    End Sub
End Class
End Namespace
