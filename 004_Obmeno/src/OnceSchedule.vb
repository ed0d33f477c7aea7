' Declares the OnceSchedule class in Obmeno, adding no members here.
Namespace Obmeno
Public Class OnceSchedule

End Class
End Namespace
