' Extension methods give ObjectListView controls a shared look and size their columns from
' measured text. ConfigureStandardOptions sets the display defaults and can send cell right-clicks
' to a given menu. It then runs the caller's callback, so the caller's settings win over the
' defaults. The width helpers measure text in the column header font, add five pixels, then add a
' percentage buffer. PopulateObjects sets the sort state, loads the objects and resizes the
' columns inside one update block.
Namespace Obmeno
Public Module ObjectListViewExtensions

    <Runtime.CompilerServices.Extension()>
    Sub ConfigureStandardOptions(oCtrl As BrightIdeasSoftware.ObjectListView, fCustomOptions As Action(Of BrightIdeasSoftware.ObjectListView), _
     Optional RightClickContextMenu As ContextMenuStrip = Nothing)

        oCtrl.FullRowSelect = True
        oCtrl.UseAlternatingBackColors = True
        oCtrl.AlternateRowBackColor = Color.FromArgb(246, 248, 252)
        oCtrl.RowHeight = 24
        oCtrl.UseHotItem = True
        oCtrl.EmptyListMsg = ""
        oCtrl.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        oCtrl.HideSelection = False

        If Not IsNothing(RightClickContextMenu) Then
            ' The lambda captures the menu, so every right-clicked cell shows this same strip.
            AddHandler oCtrl.CellRightClick, Sub(s, e)
                                                 e.MenuStrip = RightClickContextMenu
                                             End Sub
        End If

        ' Runs after the defaults, so anything the callback sets replaces them.
        If Not IsNothing(fCustomOptions) Then
            fCustomOptions(oCtrl)
        End If

    End Sub

    <Runtime.CompilerServices.Extension()>
    Sub SetMinimumColumnWidths(oCtrl As BrightIdeasSoftware.ObjectListView)

        For ik = 0 To oCtrl.Columns.Count - 1
            With oCtrl.GetColumn(ik)
                ' Only the header caption is measured, so the minimum fits the header and not the
                ' cell content.
                Dim iWidth As Integer = TextRenderer.MeasureText(.Text, .HeaderFont).Width + 5
                .MinimumWidth = iWidth
            End With
        Next

    End Sub

    <Runtime.CompilerServices.Extension()>
    Sub SetMinimumColumnWidths(oCtrl As BrightIdeasSoftware.ObjectListView, ByVal iBufferPercentage As Integer)

        For ik = 0 To oCtrl.Columns.Count - 1
            With oCtrl.GetColumn(ik)
                Dim iWidth As Integer = TextRenderer.MeasureText(.Text, .HeaderFont).Width + 5
                ' Example: a caption 60 px wide gives 65, and a buffer of 20 adds 13, for a
                ' minimum of 78.
                .MinimumWidth = CInt(iWidth + (iBufferPercentage / 100) * iWidth)
            End With
        Next

    End Sub

    <Runtime.CompilerServices.Extension()>
    Sub SetMinimumColumnWidth(oCtrl As BrightIdeasSoftware.OLVColumn, ByVal sExpectedContent As String, _
     Optional ByVal iBufferPercentage As Integer = 1)

        With oCtrl
            ' Measures the sample content rather than the caption, but still uses the header font.
            Dim iWidth As Integer = TextRenderer.MeasureText(sExpectedContent, .HeaderFont).Width + 5
            .MinimumWidth = CInt(iWidth + (iBufferPercentage / 100) * iWidth)
        End With

    End Sub

    <Runtime.CompilerServices.Extension()>
    Sub SetExpectedColumnWidth(oCtrl As BrightIdeasSoftware.OLVColumn, ByVal sExpectedContent As String, _
     Optional ByVal iBufferPercentage As Integer = 1, Optional ByVal iOffset As Integer = 0)

        With oCtrl
            ' The offset is added before the buffer, so it is scaled too: text 95 px wide with
            ' offset 10 gives 110, and a 1% buffer gives 111.1, stored as 111.
            Dim iWidth As Integer = TextRenderer.MeasureText(sExpectedContent, .HeaderFont).Width + 5 + iOffset
            .Width = CInt(iWidth + (iBufferPercentage / 100) * iWidth)
        End With

    End Sub

    <Runtime.CompilerServices.Extension()>
    Sub PopulateObjects(oCtrl As BrightIdeasSoftware.ObjectListView, objects As IEnumerable, _
     olvcSortColumn As BrightIdeasSoftware.OLVColumn, Optional eSortOrder As SortOrder = SortOrder.Ascending, _
      Optional eColumnAutoSize As ColumnHeaderAutoResizeStyle = ColumnHeaderAutoResizeStyle.ColumnContent)

        ' Sorting, loading and resizing happen between BeginUpdate and EndUpdate, so the control
        ' redraws once at the end.
        oCtrl.BeginUpdate()

        If Not IsNothing(olvcSortColumn) Then
            oCtrl.PrimarySortColumn = olvcSortColumn
            oCtrl.PrimarySortOrder = eSortOrder
        Else
            oCtrl.PrimarySortColumn = Nothing
            oCtrl.PrimarySortOrder = SortOrder.None
        End If

        If oCtrl.ShowGroups Then
            oCtrl.SortGroupItemsByPrimaryColumn = False
        End If

        oCtrl.SetObjects(objects, False)
        ' Runs after SetObjects, so ColumnContent sizing measures the newly loaded rows.
        oCtrl.AutoResizeColumns(eColumnAutoSize)
        oCtrl.EndUpdate()

    End Sub

End Module
End Namespace
