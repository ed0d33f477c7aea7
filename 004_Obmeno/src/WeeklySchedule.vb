' Keeps a weekly schedule's settings in nudRecur and seven day controls, reading and writing their
' values directly instead of holding fields. WeeksInterval carries the repeat count. DaysOfWeek
' packs the checked days into one flags value and unpacks it again, and ScheduleHasDays reports
' whether any day is chosen.
Namespace Obmeno
Public Class WeeklySchedule

    Public Property WeeksInterval As Short
        Get
            Return Convert.ToInt16(nudRecur.Value)
        End Get
        Set(value As Short)
            ' Values of zero or below are raised to one, so setting 0 or -3 stores 1.
            nudRecur.Value = Math.Max(1, value)
        End Set
    End Property

    Public Property DaysOfWeek As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum
        Get
            ' Starting from no flags means nothing checked returns zero; each checked day ORs in
            ' its flag, so Monday and Friday give Monday Or Friday.
            Dim d = CType(0, Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum)
            If (chkSunday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Sunday
            End If
            If (chkMonday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Monday
            End If
            If (chkTuesday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Tuesday
            End If
            If (chkWednesday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Wednesday
            End If
            If (chkThursday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Thursday
            End If
            If (chkFriday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Friday
            End If
            If (chkSaturday.Checked) Then
                d = d Or Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Saturday
            End If
            Return d
        End Get
        Set(value As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum)
            ' Each day is tested on its own, so assigning zero clears every box and assigning a
            ' getter result checks the same days again.
            chkSunday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Sunday)
            chkMonday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Monday)
            chkTuesday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Tuesday)
            chkWednesday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Wednesday)
            chkThursday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Thursday)
            chkFriday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Friday)
            chkSaturday.Checked = value.HasFlag(Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum.Saturday)
        End Set
    End Property

    ''' <summary>
    ''' True once any day is checked; OrElse stops at the first checked one.
    ''' </summary>
    Public Function ScheduleHasDays() As Boolean
        Return chkMonday.Checked OrElse
                    chkTuesday.Checked OrElse
                    chkWednesday.Checked OrElse
                    chkThursday.Checked OrElse
                    chkFriday.Checked OrElse
                    chkSaturday.Checked OrElse
                    chkSunday.Checked
    End Function

End Class
End Namespace
