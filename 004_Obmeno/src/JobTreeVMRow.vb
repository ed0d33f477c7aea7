' Shows one VM beneath a job row in the job tree, summarising its most recent run and its overall
' success rate. The constructor gives the base row the history panel and chevron, collapses the
' row, and then fills in the summary labels. The first time the row expands, it fills the history
' panel with rows for recent runs. Double-clicking the VM label toggles between the collapsed and
' expanded states.
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Melvevan.Libraries.VelviTia
Imports ComponentFactory.Krypton.Toolkit

Namespace Obmeno
Public Class JobTreeVMRow

#Region "Member Variables"

    Private m_oVM As VMInfo
    Private m_lstRunHistory As IEnumerable(Of RunHistoryItem)
    Private lstRunHistory As Object
#End Region
#Region "Constructors"

    Public Sub New()

        MyBase.New
        Me.InitializeComponent()

    End Sub

    Friend Sub New(ByVal oParent As JobTreeJobRow,
                   ByVal oVM As VMInfo,
                   ByVal oRunHistory As IEnumerable(Of RunHistoryItem))

        MyBase.New(oParent, Nothing)
        Me.InitializeComponent()

        ' Require Objects
        Me.bo = oParent
        Me.m_oVM = oVM
        ' The history is read again on every summary refresh and on the first expand, so it should
        ' stay enumerable for the row's lifetime.
        Me.m_lstRunHistory = oRunHistory

        ' Configure Base Properties
        MyBase.m_pnlBaseExpandoPanel = Me.pnlHistory ' Height of panel changes on expand collapse
        MyBase.m_klblBaseChevron = Me.klblChevron

        ' Size appropriately for Collapsed State
        Me.Collapse()
        Me.UpdateBasicDetails()

    End Sub

#End Region
#Region "Properties"

    Public Overrides ReadOnly Property InternalId As String
        Get
            Return Me.m_oVM.UUID
        End Get
    End Property

#End Region
#Region "Methods"

    Protected Overrides Sub UpdateBasicDetails()

        Me.klblVMInfo.Text = Me.m_oVM.DisplayName
        Me.klblVMInfo.Values.ExtraText = String.Format("{0} Runs", Me.m_lstRunHistory.Count)

        ' Sorting by date and taking the first item gives the latest run, or Nothing when the
        ' history is empty.
        Dim oLastRun As RunHistoryItem = Me.m_lstRunHistory.OrderByDescending(Function(h) h.RunDate).FirstOrDefault()
        If (oLastRun IsNot Nothing) Then
            If oLastRun.Success Then
                Me.klblVMInfo.StateCommon.ShortText.Color1 = Color.DarkGreen
                Me.klblStatus.StateCommon.ShortText.Color1 = Color.DarkGreen
                Me.klblStatus.Text = "Success"
                Me.klblStatus.Values.Image = Me.ilStatus16.Images(0)
            Else
                Me.klblVMInfo.StateCommon.ShortText.Color1 = Color.DarkRed
                Me.klblStatus.StateCommon.ShortText.Color1 = Color.DarkRed
                Me.klblStatus.Text = "Failed. See Log."
                Me.klblStatus.Values.Image = Me.ilStatus16.Images(1)
            End If

            Me.klblDescription.Text = String.Format("Duration : {0} @ {1}/s", oLastRun.DurationString, General.ReduceBytes(oLastRun.Rate))
            Me.klblRunDate.Text = oLastRun.RunDate.ToString
            ' This branch is reached only with at least one run, so the divisor is never zero; for
            ' example, 3 successes in 4 runs gives 0.75 × 100, shown as "75.0%".
            Me.klblSuccessRate.Text = String.Format("{0:0.0}%", ((Me.m_lstRunHistory.Count(Function(x) x.Success) / Me.m_lstRunHistory.Count) * 100))
        Else
            Me.klblDescription.Text = ""
            Me.klblRunDate.Text = "N/A"
            Me.klblSuccessRate.Text = "N/A"
            Me.klblStatus.Text = "This job has never run."


        End If

    End Sub

    Protected Overrides Sub UpdateComplexDetails()
        ' Nothing complex to do :-)
    End Sub

    Protected Overrides Sub UpdateParentDetails()
        ' Nothing for VM
    End Sub

    Protected Overrides Sub SetHighlighted(bState As Boolean)
        Me.kbdr.Visible = bState
    End Sub

    Protected Overrides Function GetClosedHeight() As Integer
        ' Collapsed height is a fixed 48 pixels.
        Return 48
    End Function

    Protected Overrides Sub DoFirstExpand()

        ' Add Run History
        For Each oH As RunHistoryItem In Me.m_lstRunHistory.OrderByDescending(Function(h) h.RunDate).ToList().Take(14)
            Dim oRow As New JobTreeRunHistoryRow(Me, oH)
            oRow.Dock = DockStyle.Top
            Me.pnlHistory.Controls.Add(oRow)
            ' Top-docked controls stack in reverse z-order, so bringing each new row to the front
            ' places it below the earlier ones, keeping the newest run at the top.
            oRow.BringToFront()
        Next

    End Sub
#End Region
#Region "Events"

    Private Sub klblVMInfo_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles klblVMInfo.MouseDoubleClick
        Me.ToggleExpandedState()
    End Sub

#End Region
    
End Class
End Namespace
