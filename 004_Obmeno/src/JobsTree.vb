' Shows jobs as a stack of collapsible group rows, one per distinct group, each holding job rows,
' and tracks which job rows are selected. PopulateTree stores the server and the job list, and
' then BuildTree discards the old rows and builds new ones. Group rows report the job rows they
' add or remove through events, and the handlers keep the row list and the selection list in step
' with them. Clicks change the selection, ManageSelections pushes it onto the rows, and
' SelectionChanged tells listeners. Groups, AddJob and the selection queries expect PopulateTree
' to have run first.
Namespace Obmeno
Public Class JobsTree

    Friend Event SelectionChanged(sender As Object)

    ''' <summary>
    ''' Selected rows, kept in the order they were added; SelectedJob returns the last one.
    ''' </summary>
    Private m_lstSelectedJobRows As New List(Of JobTreeJobRow)
    ''' <summary>
    ''' Every job row that a group row reported through JobRowAdded; used for lookups and for
    ''' ManageSelections.
    ''' </summary>
    Private m_lstJobRows As New List(Of JobTreeJobRow)

    ''' <summary>
    ''' The caller's list is kept by reference, so Jobs returns that same list.
    ''' </summary>
    Private m_lstJobs As List(Of BoundJob)
    Private m_oCurrentServer As Core.ObmenoServerConfig

    Private _EmptyListMsg As String
    Public Property EmptyListMsg() As String
        Get
            Return Me._EmptyListMsg
        End Get
        Set(ByVal value As String)
            Me._EmptyListMsg = value
        End Set
    End Property

    Friend Sub PopulateTree(oCurrentServer As Core.ObmenoServerConfig, lstJobs As List(Of BoundJob))

        m_oCurrentServer = oCurrentServer
        m_lstJobs = lstJobs
        BuildTree()

    End Sub

    Public Sub Clear()
        Me.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Sorted, distinct group names, e.g. jobs in groups B, A, B give A, B.
    ''' </summary>
    Friend Function Groups() As List(Of String)
        Return (From j In m_lstJobs Order By j.Group).Select(Function(j) j.Group).Distinct.ToList
    End Function

    Friend Function Jobs() As List(Of BoundJob)
        Return m_lstJobs
    End Function

    Friend Sub UpdateJobDetails(oBoundJob As BoundJob)
        ' Matches the row by object identity; the overload below matches by UniqueId. When no row
        ' matches, nothing happens.
        Dim ucJobTreeRow As JobTreeJobRow = Me.m_lstJobRows.FirstOrDefault(Function(uc) uc.BoundJob Is oBoundJob)
        If ucJobTreeRow IsNot Nothing Then ucJobTreeRow.UpdateDetails()
    End Sub

    Public Sub UpdateJobDetails(sUniqueId As String)
        Dim ucJobTreeRow As JobTreeJobRow = Me.m_lstJobRows.FirstOrDefault(Function(uc) uc.BoundJob.UniqueId = sUniqueId)
        If ucJobTreeRow IsNot Nothing Then ucJobTreeRow.UpdateDetails()
    End Sub

    Public Sub ExpandAll()
        ' Each child control is cast to JobTreeGroupRow.
        For Each ucGroupRow As JobTreeGroupRow In Me.Controls
            ucGroupRow.Expand()
        Next
    End Sub

    Public Sub CollapseAll()
        For Each ucGroupRow As JobTreeGroupRow In Me.Controls
            ucGroupRow.Collapse()
        Next
    End Sub

    Private Sub BuildTree()

        ' Expanded group names are captured before the rows are destroyed, so the rebuilt rows can
        ' be re-expanded further down.
        Dim lstExpandedGroups As New List(Of String)

        For Each oObj As Object In Me.Controls
            If TypeOf oObj Is JobTreeGroupRow Then
                Dim ucJobTreeGroupRow As JobTreeGroupRow = CType(oObj, JobTreeGroupRow)
                If ucJobTreeGroupRow.IsExpanded Then lstExpandedGroups.Add(ucJobTreeGroupRow.Group)
            End If
        Next

        ' Suspending layout lets all the docked rows be laid out once, at ResumeLayout.
        Me.SuspendLayout()

        ' The old rows go, with their hover timers, and so do the lists that name them.
        Dim lstOldRows = Me.Controls.OfType(Of JobTreeGroupRow)().ToList()
        Me.Controls.Clear()
        lstOldRows.ForEach(Sub(r) r.Dispose())
        m_lstJobRows.Clear()
        m_lstSelectedJobRows.Clear()

        Dim lstJobGroups As IEnumerable(Of String) = (From j In m_lstJobs Order By j.Group).Select(Function(j) j.Group).Distinct
        For Each sJobGroup As String In lstJobGroups

            ' Within a group, the job with the latest LastRun comes first.
            Dim lstGroupJobs As IEnumerable(Of BoundJob) = (From j In m_lstJobs Where j.Group = sJobGroup Order By j.LastRun Descending)
            Dim ucJobTreeGroupRow As New JobTreeGroupRow(m_oCurrentServer, sJobGroup, lstGroupJobs.ToList)

            ' The handler is attached before UpdateDetails and before the row joins Controls, so
            ' every job row the group reports from then on is tracked.
            AddHandler ucJobTreeGroupRow.JobRowAdded, Sub(s, ucJobRow)

                                                          m_lstJobRows.Add(ucJobRow)
                                                          AddHandler ucJobRow.MouseUpClicked, Sub(sender As Object, e As System.Windows.Forms.MouseEventArgs)

                                                                                                  Dim ucJobTreeJobRow As JobTreeJobRow = CType(sender, JobTreeJobRow)

                                                                                                  ' A left click without Ctrl replaces the selection
                                                                                                  ' with this row. With Ctrl it adds the row and never
                                                                                                  ' toggles it off. For other buttons, if A and B are
                                                                                                  ' selected, a click on C keeps A and B. With one or
                                                                                                  ' no rows selected, only C becomes selected.
                                                                                                  If e.Button = Windows.Forms.MouseButtons.Left Then
                                                                                                      If My.Computer.Keyboard.CtrlKeyDown = False Then m_lstSelectedJobRows.Clear()
                                                                                                      If m_lstSelectedJobRows.Contains(ucJobTreeJobRow) = False Then m_lstSelectedJobRows.Add(ucJobTreeJobRow)
                                                                                                  Else
                                                                                                      If m_lstSelectedJobRows.Count <= 1 Then
                                                                                                          m_lstSelectedJobRows.Clear()
                                                                                                          m_lstSelectedJobRows.Add(ucJobTreeJobRow)
                                                                                                      End If
                                                                                                  End If

                                                                                                  ManageSelections()
                                                                                                  RaiseEvent SelectionChanged(Me)

                                                                                              End Sub

                                                      End Sub
            AddHandler ucJobTreeGroupRow.JobRowRemoved, Sub(s, ucJobRow)

                                                            ' The row leaves both lists, and SelectionChanged is
                                                            ' raised even if the row was not selected.
                                                            If m_lstSelectedJobRows.Contains(ucJobRow) Then m_lstSelectedJobRows.Remove(ucJobRow)
                                                            If m_lstJobRows.Contains(ucJobRow) Then m_lstJobRows.Remove(ucJobRow)
                                                            RaiseEvent SelectionChanged(Me)

                                                        End Sub

            ucJobTreeGroupRow.Dock = DockStyle.Top

            ucJobTreeGroupRow.UpdateDetails()

            ' Bringing each new top-docked row to the front docks it below the earlier ones, so
            ' groups appear top to bottom in sorted order.
            Me.Controls.Add(ucJobTreeGroupRow)
            ucJobTreeGroupRow.BringToFront()
            If lstExpandedGroups.Contains(sJobGroup) Then ucJobTreeGroupRow.Expand()

        Next

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Handles both adding and removing, so the empty-list label shows exactly when no child
    ''' controls remain.
    ''' </summary>
    Private Sub JobsTree_ControlRemoved(sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        Me.klblEmptyListMessage.Visible = Me.Controls.Count = 0
    End Sub

    Friend Sub AddJob(oBoundJob As BoundJob)

        ' A job whose group has no row is ignored; no new group row is created here.
        Dim ucJobTreeGroupRow As JobTreeGroupRow = Me.Controls.Cast(Of JobTreeGroupRow)().FirstOrDefault(Function(g) g.Group = oBoundJob.Group)
        If ucJobTreeGroupRow IsNot Nothing Then ucJobTreeGroupRow.AddJob(oBoundJob)

    End Sub

    Friend Sub RemoveJob(oBoundJob As BoundJob)

        Dim ucJobTreeGroupRow As JobTreeGroupRow = Me.Controls.Cast(Of JobTreeGroupRow)().FirstOrDefault(Function(g) g.Group = oBoundJob.Group)
        If ucJobTreeGroupRow IsNot Nothing Then ucJobTreeGroupRow.RemoveJob(oBoundJob)

    End Sub

    Private Sub ManageSelections()

        Me.SuspendLayout()
        ' Sets Selected on every tracked row, clearing it on rows that are no longer in the
        ' selection.
        For Each ucJobTreeJobRow As JobTreeJobRow In m_lstJobRows
            ucJobTreeJobRow.Selected = m_lstSelectedJobRows.Contains(ucJobTreeJobRow)
        Next
        Me.ResumeLayout()

    End Sub

    Friend Function SelectedJobs() As List(Of BoundJob)

        Return (From jr In m_lstSelectedJobRows Select jr.BoundJob).ToList

    End Function

    Friend Function SelectedJob() As BoundJob

        If m_lstSelectedJobRows.Count = 0 Then Return Nothing
        ' Returns the most recently added row's job, or Nothing when the selection is empty.
        Return m_lstSelectedJobRows.LastOrDefault()?.BoundJob

    End Function

    Friend Function SelectedCount() As Integer
        Return m_lstSelectedJobRows.Count
    End Function

End Class
End Namespace
