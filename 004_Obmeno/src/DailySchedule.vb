' Exposes a day-repeat interval stored in nudRecur, never set below one.
Namespace Obmeno
Public Class DailySchedule
    Public Property DaysInterval As Short
        Get
            Return Convert.ToInt16(nudRecur.Value)
        End Get
        Set(value As Short)
            nudRecur.Value = Math.Max(1, value)
        End Set
    End Property
End Class
End Namespace
