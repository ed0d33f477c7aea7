' Shows a tree row with a summary line and a panel of child rows under it that can be expanded or
' collapsed. Subclasses fill in the panel and chevron fields and override the id, detail,
' highlight and first-expand hooks. On the first expand the panel is filled through DoFirstExpand
' and sized to its children. Height changes then pass up through each parent row held in bo. Child
' rows report expand and collapse by id, so a parent can re-expand the same children after the
' panel is refilled, while a 50 ms timer polls the cursor for hover highlighting.
Imports Obmeno.Core

Namespace Obmeno
Public Class BaseJobTreeRow
    Inherits UserControl
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' These events are private, so only code in this class can handle them; a parent row
    ''' subscribes to them on its children in InternalDoFirstExpand.
    ''' </summary>
    Private Event Expanded(ByVal sId As String)
    Private Event Collapsed(ByVal sId As String)

    Private Const CHEVRON_DOWN As String = "▼"
    Private Const CHEVRON_UP As String = "▲"

    Protected m_pnlBaseExpandoPanel As Panel
    Protected WithEvents m_klblBaseChevron As ComponentFactory.Krypton.Toolkit.KryptonLabel

    ''' <summary>
    ''' Holds the InternalId of each child row that is currently expanded, so InternalDoFirstExpand
    ''' can expand the matching new children after a refill.
    ''' </summary>
    Protected m_lstKnownExpansions As List(Of String)
    ''' <summary>
    ''' The parent row; SetControlHeight calls it recursively so each ancestor resizes, and it is
    ''' Nothing for a top-level row.
    ''' </summary>
    Protected bo As BaseJobTreeRow
    Protected m_bExpanded As Boolean
    Protected m_oCurrentServer As ObmenoServerConfig
    Private m_bHoverTimer As Boolean

    ''' <summary>
    ''' ucParent is assigned to bo, so it must be a BaseJobTreeRow or Nothing.
    ''' </summary>
    Friend Sub New(ByVal ucParent As UserControl, ByVal oCurrentServer As ObmenoServerConfig)
        InitializeComponent()

        m_lstKnownExpansions = New List(Of String)

        bo = ucParent
        m_oCurrentServer = oCurrentServer

        ' Only this constructor sets the flag, so rows built by the parameterless constructor
        ' never start the hover timer, because SetHoverTimer ANDs with it.
        m_bHoverTimer = True
        tmr.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns the sum of the child heights, for example three 24-pixel rows give 72; with no panel
    ''' it returns the row's current height.
    ''' </summary>
    Protected Function CalcPanelHeight() As Integer
        Dim iHeight As Integer = Me.Height

        If Not m_pnlBaseExpandoPanel Is Nothing Then
            iHeight = 0
            For Each uc As UserControl In m_pnlBaseExpandoPanel.Controls
                iHeight += uc.Height
            Next
        End If

        Return iHeight
    End Function

    ''' <summary>
    ''' Each panel control is cast to T, so the panel should hold only rows of that type.
    ''' </summary>
    Protected Sub ForEachRow(Of T As BaseJobTreeRow)(ByVal fAction As Action(Of T))
        If Not m_pnlBaseExpandoPanel Is Nothing Then
            For Each uc As T In m_pnlBaseExpandoPanel.Controls
                fAction.Invoke(uc)
            Next
        End If
    End Sub

    Protected Sub RaiseExpanded(ByVal sId As String)
        RaiseEvent Expanded(sId)
    End Sub

    Protected Sub RaiseCollapsed(ByVal sId As String)
        RaiseEvent Collapsed(sId)
    End Sub


    ''' <summary>
    ''' Serves as the key in m_lstKnownExpansions and as the argument of the Expanded and Collapsed
    ''' events, so subclasses must override it.
    ''' </summary>
    Public Overridable ReadOnly Property InternalId() As String
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public ReadOnly Property IsExpanded() As Boolean
        Get
            Return m_bExpanded
        End Get
    End Property

    Public Sub Clear()
        If Not m_pnlBaseExpandoPanel Is Nothing Then
            m_pnlBaseExpandoPanel.Controls.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes this row's own details first, then recurses into every child row.
    ''' </summary>
    Public Sub UpdateDetails()
        UpdateBasicDetails()
        UpdateComplexDetails()
        UpdateChildren()
    End Sub

    Protected Overridable Sub UpdateBasicDetails()
        Throw New NotImplementedException
    End Sub

    Protected Overridable Sub UpdateComplexDetails()
        Throw New NotImplementedException
    End Sub

    Protected Overridable Sub UpdateParentDetails()
        Throw New NotImplementedException
    End Sub

    Protected Sub UpdateChildren()
        ForEachRow(Of BaseJobTreeRow)(
            Sub(uc As BaseJobTreeRow)
                uc.UpdateDetails()
            End Sub)
    End Sub

    ''' <summary>
    ''' Adds the row, then moves it to iIndex in the panel's control order; the heights are not
    ''' recalculated here.
    ''' </summary>
    Protected Sub InsertControlRow(ByVal uc As BaseJobTreeRow, ByVal iIndex As Integer)
        If Not m_pnlBaseExpandoPanel Is Nothing Then
            m_pnlBaseExpandoPanel.Controls.Add(uc)
            m_pnlBaseExpandoPanel.Controls.SetChildIndex(uc, iIndex)
        End If
    End Sub

    Protected Sub RemoveControlRow(ByVal uc As UserControl)

        If Not m_pnlBaseExpandoPanel Is Nothing Then
            m_pnlBaseExpandoPanel.Controls.Remove(uc)
            m_pnlBaseExpandoPanel.Height = CalcPanelHeight()
            SetControlHeight()
        End If

    End Sub

    WithEvents tmr As New Timer With {.Interval = 50, .Enabled = False}
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' Both the rectangle and Cursor.Position are in screen coordinates, so the hover test does
        ' not depend on the parent's layout.
        Dim rc As Rectangle = Me.RectangleToScreen(Me.ClientRectangle)
        Dim pt As Point = Cursor.Position
        SetHighlighted(rc.Contains(pt))
    End Sub

    Private Sub BaseJobTreeRow_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
        ' Polling runs only while the row is attached to a parent, and the setting reaches every
        ' child row through SetHoverTimer.
        SetHoverTimer(Not Parent Is Nothing)
    End Sub

    Private Sub SetHoverTimer(ByVal bOn As Boolean)
        tmr.Enabled = bOn AndAlso m_bHoverTimer
        ForEachRow(Of BaseJobTreeRow)(
            Sub(uc As BaseJobTreeRow)
                uc.SetHoverTimer(bOn)
            End Sub)
    End Sub
    Private Sub BaseJobTreeRow_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        tmr.Dispose()
    End Sub

    Protected Overridable Sub SetHighlighted(ByVal bState As Boolean)
        Throw New NotImplementedException
    End Sub

    Protected Overridable Function GetClosedHeight() As Integer
        Return 24
    End Function

    'These get called whenever something else has called ToggleExpandedState()
    Protected Sub InternalDoFirstExpand()

        ' Suspending layout while the panel is cleared and refilled avoids a relayout for each
        ' added row; the heights are set once afterwards.
        If Not m_pnlBaseExpandoPanel Is Nothing Then
            m_pnlBaseExpandoPanel.SuspendLayout()

            m_pnlBaseExpandoPanel.Controls.Clear()
            DoFirstExpand()

            m_pnlBaseExpandoPanel.Height = CalcPanelHeight()
            m_pnlBaseExpandoPanel.ResumeLayout()

            SetControlHeight()
        End If

        ' The subscriptions go on the newly created children, so the remembered ids stay current
        ' from one refill to the next.
        ForEachRow(Of BaseJobTreeRow)(
            Sub(uc As BaseJobTreeRow)
                AddHandler uc.Expanded,
                    Sub(id As String)
                        If Not m_lstKnownExpansions.Contains(id) Then m_lstKnownExpansions.Add(id)
                    End Sub

                AddHandler uc.Collapsed,
                    Sub(id As String)
                        m_lstKnownExpansions.Remove(id)
                    End Sub
            End Sub)

        ' For example, if a child with id "A" was expanded before the refill, the new child whose
        ' InternalId is "A" is expanded again.
        If m_lstKnownExpansions.Count > 0 Then
            ForEachRow(Of BaseJobTreeRow)(
                Sub(uc As BaseJobTreeRow)
                    If m_lstKnownExpansions.Contains(uc.InternalId) Then
                        uc.Expand()
                    End If
                End Sub)
        End If
    End Sub

    Protected Overridable Sub DoFirstExpand()
        Throw New NotImplementedException
    End Sub

    Private Sub m_klblChevron_Click(sender As Object, e As EventArgs) Handles m_klblBaseChevron.Click
        ToggleExpandedState()
    End Sub

    ''' <summary>
    ''' With no chevron label nothing changes and no event is raised.
    ''' </summary>
    Private Sub SetCollpased()
        If Not m_klblBaseChevron Is Nothing Then
            m_bExpanded = False
            m_klblBaseChevron.Text = CHEVRON_DOWN
            SetControlHeight()

            RaiseCollapsed(InternalId)
        End If
    End Sub

    Private Sub SetExpanded()
        ' The panel is filled only while it is empty, so after Clear the next expand rebuilds the
        ' children.
        If Not m_pnlBaseExpandoPanel Is Nothing AndAlso m_pnlBaseExpandoPanel.Controls.Count = 0 Then
            InternalDoFirstExpand()

        End If

        If Not m_klblBaseChevron Is Nothing Then
            m_bExpanded = True
            m_klblBaseChevron.Text = CHEVRON_UP
            SetControlHeight()

            RaiseExpanded(InternalId)
        End If
    End Sub

    ''' <summary>
    ''' When expanded, the height is the panel's top plus the summed child heights, for example 24 +
    ''' 48 = 72; when collapsed it is GetClosedHeight. The call then repeats on each ancestor up to
    ''' the root.
    ''' </summary>
    Friend Sub SetControlHeight()
        If Not m_pnlBaseExpandoPanel Is Nothing Then
            If m_bExpanded Then
                m_pnlBaseExpandoPanel.Height = CalcPanelHeight()
                Me.Height = m_pnlBaseExpandoPanel.Top + m_pnlBaseExpandoPanel.Height
            Else
                Me.Height = GetClosedHeight()
            End If
        End If

        If Not bo Is Nothing Then
            bo.SetControlHeight()
        End If

    End Sub

    Protected Sub ToggleExpandedState()
        If m_bExpanded Then
            SetCollpased()
        Else
            SetExpanded()
        End If
    End Sub

    Public Sub Expand()
        SetExpanded()
    End Sub

    Public Sub Collapse()
        SetCollpased()
    End Sub
End Class
End Namespace
