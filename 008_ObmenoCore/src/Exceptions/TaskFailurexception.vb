' Exception whose message is a failed XenAPI task's error lines, one per line.
Imports XenAPI

Namespace Obmeno.Core.Exceptions
Friend Class TaskFailurexception
    Inherits ApplicationException
    Public Sub New(oTask As Task)
        ' A null error_info gives an empty message rather than failing.
        MyBase.New(String.Join(Environment.NewLine, If(oTask.error_info, New String() {})))

    End Sub


End Class
End Namespace
