' Shows one run-history entry under a VM row, giving its date, duration, transfer rate and success
' state. The row has no panel or chevron, so it never expands, and only its basic details are
' filled in.
Imports Obmeno.Core.Jobs
Imports Melvevan.Libraries.VelviTia
Namespace Obmeno
Public Class JobTreeRunHistoryRow
    Inherits BaseJobTreeRow
    Public Sub New()
        InitializeComponent()
    End Sub
    Private m_oRunHistory As RunHistoryItem
    Private m_ucParent As JobTreeVMRow
    

    Friend Sub New(ucParent As JobTreeVMRow, oRunHistory As RunHistoryItem)
        ' Passing the VM row as the parent lets height changes reach it through bo; no server
        ' config is passed.
        MyBase.New(ucParent, Nothing)
        InitializeComponent()

        m_oRunHistory = oRunHistory

        ' With both fields set to Nothing, Expand and Collapse change nothing, and
        ' SetControlHeight only forwards to the parent.
        m_pnlBaseExpandoPanel = Nothing
        m_klblBaseChevron = Nothing

        Collapse()

        UpdateBasicDetails()
    End Sub

    Public Overrides ReadOnly Property InternalId() As String
        Get
            ' The run date text and the UUID are joined with no separator.
            Return m_oRunHistory.RunDate.ToString & m_oRunHistory.UUID
        End Get
    End Property

    Protected Overrides Sub UpdateBasicDetails()
        klblDescription.Text = String.Format(
            "Duration : {0} @ {1}/s",
            m_oRunHistory.DurationString,
            General.ReduceBytes(m_oRunHistory.Rate))

        klblRunDate.Text = m_oRunHistory.RunDate.ToString

        ' Image index 0 of ilStatus16 marks a success and index 1 a failure.
        If m_oRunHistory.Success Then
            klblStatus.StateCommon.ShortText.Color1 = Color.DarkGreen
            klblStatus.Text = "Success"
            klblStatus.Values.Image = ilStatus16.Images(0)
        Else
            klblStatus.StateCommon.ShortText.Color1 = Color.DarkRed
            klblStatus.Text = "Failed. See Log."
            klblStatus.Values.Image = ilStatus16.Images(1)
        End If
    End Sub

    Protected Overrides Sub UpdateComplexDetails()
    End Sub

    Protected Overrides Sub UpdateParentDetails()
    End Sub

    ''' <summary>
    ''' Hovering shows the kbdr border instead of throwing the base class's exception.
    ''' </summary>
    Protected Overrides Sub SetHighlighted(ByVal bState As Boolean)
        kbdr.Visible = bState
    End Sub
End Class
End Namespace
