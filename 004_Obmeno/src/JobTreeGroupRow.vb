' A collapsible tree row that heads a named group of jobs, showing the group name with its item
' and failure counts. The constructor keeps the caller's job list, hands its own panel and chevron
' label to the base class, and starts collapsed. DoFirstExpand builds one JobTreeJobRow per job
' inside the panel and raises JobRowAdded for each one. AddJob and RemoveJob change that same
' list; RemoveJob also drops the matching child row, raises JobRowRemoved and resizes the group.
Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit
Imports System.Windows.Forms
Imports Obmeno.API.Proxy
Imports Obmeno.Core


Namespace Obmeno
Public Class JobTreeGroupRow
    Inherits BaseJobTreeRow

    Friend Event JobRowAdded(sender As Object, ucJobControl As JobTreeJobRow)
    Friend Event JobRowRemoved(sender As Object, ucJobControl As JobTreeJobRow)

    Private m_lstJobs As List(Of BoundJob)
    Private m_sGroupName As String

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The list is stored by reference, so later adds and removes also change the caller's list.
    ''' </summary>
    Friend Sub New(ByVal oCurrentServer As ObmenoServerConfig, ByVal sGroupName As String, ByVal lstJobs As List(Of BoundJob))
        MyBase.New(Nothing, oCurrentServer)

        ' This call is required by the designer.
        InitializeComponent()

        m_sGroupName = sGroupName
        m_lstJobs = lstJobs

        MyBase.m_pnlBaseExpandoPanel = Me.pnlJobList
        MyBase.m_klblBaseChevron = Me.klblChevron

        'Start the view collapsed
        Me.Collapse()

        'Update the UI
        UpdateBasicDetails()
    End Sub

    ''' <summary>
    ''' The group name is the identifier, so groups with equal names share an id.
    ''' </summary>
    Public Overrides ReadOnly Property InternalId As String
        Get
            Return m_sGroupName
        End Get
    End Property
    Public ReadOnly Property Group As String
        Get
            Return m_sGroupName
        End Get
    End Property

    Protected Overrides Sub UpdateBasicDetails()
        klblGroup.Text = m_sGroupName
        klblGroup.Values.ExtraText = String.Format("{0} Items", m_lstJobs.Count)
        ' Only failed results (the store's Error and Fatal) count; null or empty results count as
        ' not failed. Five jobs with two failures show "5 Items. 2 Failed."
        Dim lFailedJobs As Long = m_lstJobs.LongCount(Function(x) x.LastRunResult = "Error" OrElse x.LastRunResult = "Fatal")
        Me.klblGroup.Values.ExtraText = String.Format("{0} Items. {1} Failed.", m_lstJobs.Count, lFailedJobs)

        If lFailedJobs > 0 Then
            klblGroup.StateCommon.ShortText.Color1 = Drawing.Color.DarkRed
        End If
    End Sub

    Protected Overrides Sub UpdateComplexDetails()
        'Nothing to compute.
    End Sub

    ''' <summary>
    ''' Adding each row and then calling BringToFront makes the Top-docked rows appear in list
    ''' order. Jobs A, B, C show A at the top and C at the bottom.
    ''' </summary>
    Protected Overrides Sub DoFirstExpand()
        For Each oJob In Me.m_lstJobs
            'Create a row for each job in the internal list.
            Dim oJobControl As New JobTreeJobRow(Me, Me.m_oCurrentServer, oJob)
            oJobControl.Dock = DockStyle.Top
            pnlJobList.Controls.Add(oJobControl)
            oJobControl.BringToFront()

            'Signal that this control has been added. (If any other control needs it).
            RaiseEvent JobRowAdded(Me, oJobControl)
        Next
    End Sub

    ''' <summary>
    ''' Without BringToFront, the new row sits at the back of the z-order and docks above the
    ''' existing rows. No JobRowAdded event is raised here.
    ''' </summary>
    Protected Function CreateNewRow(ByVal oJob As BoundJob) As JobTreeJobRow
        Dim oJobGroupRow = New JobTreeJobRow(Me, Me.m_oCurrentServer, oJob)
        oJobGroupRow.Dock = DockStyle.Top
        Me.pnlJobList.Controls.Add(oJobGroupRow)

        Return oJobGroupRow
    End Function

    Protected Overrides Sub SetHighlighted(bState As Boolean)
        kbdr.Visible = bState
    End Sub

    ''' <summary>
    ''' The job is appended before InternalDoFirstExpand runs, so the list it reads already holds
    ''' the new job.
    ''' </summary>
    Friend Sub AddJob(ByVal oBoundJob As BoundJob)
        m_lstJobs.Add(oBoundJob)

        Me.InternalDoFirstExpand()
    End Sub

    Friend Sub RemoveJob(ByVal oBoundJob As BoundJob)
        ' Jobs not in the list are ignored. If no child row was built for the job, oRowControl is
        ' Nothing when it is passed on.
        If Me.m_lstJobs.Contains(oBoundJob) Then
            m_lstJobs.Remove(oBoundJob)
            Dim oRowControl As JobTreeJobRow = Me.pnlJobList.Controls.Cast(Of JobTreeJobRow).FirstOrDefault(Function(j) j.BoundJob Is oBoundJob)
            RemoveControlRow(oRowControl)
            RaiseEvent JobRowRemoved(Me, oRowControl)
            Me.SetControlHeight()
        End If
    End Sub

#Region "Overridden Base Functions"
    ''' <summary>
    ''' Collapsed height in pixels.
    ''' </summary>
    Protected Overrides Function GetClosedHeight() As Integer
        Return 24
    End Function
#End Region

#Region "Event Handlers"
    Private Sub ucJobGroupRow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the divider 9 pixels narrower than the row, so a 300-pixel row gives a 291-pixel
        ' line.
        kbdrHorizontalLine.Width = Me.Width - 9
    End Sub

    Private Sub klblGroup_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles klblGroup.MouseDoubleClick
        ToggleExpandedState()
    End Sub
#End Region
End Class
End Namespace
