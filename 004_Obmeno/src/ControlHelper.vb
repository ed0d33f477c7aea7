Namespace Obmeno
Class ControlHelper
    Public Shared Sub ControlInvoke(control As Control, fAction As Action)
        If control.IsDisposed OrElse control.Disposing Then
            Return
        End If

        If control.InvokeRequired Then
            ' Re-enters on the control's thread, repeating the disposed check there; blocks until
            ' the action finishes.
            control.Invoke(New UniversalVoidDelegate(Sub() ControlInvoke(control, fAction)))
        Else
            fAction()
        End If
    End Sub

    Public Delegate Sub UniversalVoidDelegate()
End Class
End Namespace
