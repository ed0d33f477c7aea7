' Renders a tab control whose tabs sit in a vertical strip on the left, with all painting done by
' the control itself. OnPaint draws the page background, the strip, border lines and every tab
' onto an off-screen bitmap, then copies it to the screen; DrawTabContents and DrawTabText place
' each tab's optional ImageList image and its caption. The wizard methods step SelectedIndex
' within bounds. Supress and Unsupress share a snapshot of the page order, taken on the first
' Supress call, so that re-shown pages can be reinserted near their old place.
#Region "Namespace Imports"

Imports System.Drawing

Imports System.Drawing.Drawing2D

#End Region


#Region "DotNet TabBar"

	''' <summary>
	''' .Net Tabbar Control
	''' </summary>
	Public Class DotNetTabBar
		Inherits TabControl

#Region "Properties"
		''' <summary>
		''' Fills the whole control before anything else, so it shows only to the right of the tab
		''' strip.
		''' </summary>
		<ComponentModel.DefaultValue(GetType(Color), "White")>
		Public Property TabPageBackColor As Color

		''' <summary>
		''' Fills the tab strip, which is ItemSize.Height + 4 pixels wide (140 with the
		''' constructor's ItemSize).
		''' </summary>
		<ComponentModel.DefaultValue(GetType(Color), "246, 248, 252")>
		Public Property TabHeaderBackColor As Color = Color.FromArgb(246, 248, 252)

		<ComponentModel.DefaultValue(GetType(Color), "246, 248, 252")>
		Public Property TabBackColor As Color = Color.FromArgb(246, 248, 252)

		<ComponentModel.DefaultValue(GetType(Color), "232, 232, 240")>
		Public Property SelectedTabBackColor As Color = Color.FromArgb(232, 232, 240)

		<ComponentModel.DefaultValue(GetType(Color), "White")>
		Public Property ChevronBackColor As Color = Color.White

		''' <summary>
		''' Adds the top, right and bottom lines around the page area; the strip's separator line is
		''' drawn whether or not this is set.
		''' </summary>
		<ComponentModel.DefaultValue(GetType(Boolean), "False")>
		Public Property DrawBorders As Boolean

		<ComponentModel.DefaultValue(GetType(Boolean), "False")>
		Public Property UnderlineSelectedTab As Boolean

		<ComponentModel.DefaultValue(GetType(Boolean), "True")>
		Public Property DrawChevron As Boolean = True

		''' <summary>
		''' Vertical span of the chevron on the selected tab; ChevronWidth sets how far its tip
		''' reaches left of ItemSize.Height.
		''' </summary>
		<ComponentModel.DefaultValue(GetType(Integer), "16")>
		Public Property ChevronHeight As Integer = 16

		<ComponentModel.DefaultValue(GetType(Integer), "5")>
		Public Property ChevronWidth As Integer = 5
#End Region

		''' <summary>
		''' Generates a new instance
		''' </summary>
		Public Sub New()
			MyBase.New()

			' UserPaint hands all drawing to OnPaint; ResizeRedraw is needed because the layout
			' depends on Width and Height.
			SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or
			ControlStyles.DoubleBuffer Or ControlStyles.ResizeRedraw, True)

			DoubleBuffered = True
			SizeMode = TabSizeMode.Fixed
			' With fixed sizing and left alignment, the painting treats ItemSize.Height as the
			' strip's width and ItemSize.Width as each tab's height.
			ItemSize = New Size(50, 136)
		End Sub

		''' <summary>
		''' Executed when the handle for the <see cref="TabControl"/> is created
		''' </summary>
		Protected Overrides Sub CreateHandle()
			MyBase.CreateHandle()

			' Alignment is forced to Left each time a handle is created, so an earlier value
			' doesn't stay; OnPaint's geometry assumes a left strip.
			Alignment = TabAlignment.Left
		End Sub

		''' <summary>
		''' Executed when the control is drawn
		''' </summary>
		''' <param name="e">Provides data for the Paint event.</param>
		Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
			' Drawing goes to a bitmap first and is copied to e.Graphics in one call at the end.
			Dim bmpImage As New Bitmap(Width, Height),
				grphHelper As Graphics = Graphics.FromImage(bmpImage),
				penLines As New Pen(Color.FromArgb(170, 187, 204)),
				brshBackColor As New SolidBrush(TabBackColor),
				brshSelectedTab As New SolidBrush(SelectedTabBackColor)

			Try
			grphHelper.Clear(Color.White)

			grphHelper.SmoothingMode = SmoothingMode.HighQuality
			grphHelper.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

			Using brshPageBack As New SolidBrush(TabPageBackColor)
				grphHelper.FillRectangle(brshPageBack, New Rectangle(0, 0, Width, Height))
			End Using

			Using brshHeaderBack As New SolidBrush(TabHeaderBackColor)
				grphHelper.FillRectangle(brshHeaderBack, New Rectangle(0, 0, ItemSize.Height + 4, Height))
			End Using

			If DrawBorders Then
				grphHelper.DrawLine(penLines, New Point(Width - 1, 0), New Point(Width - 1, Height - 1))
				grphHelper.DrawLine(penLines, New Point(ItemSize.Height + 1, 0), New Point(Width - 1, 0))
				grphHelper.DrawLine(penLines, New Point(ItemSize.Height + 3, Height - 1), New Point(Width - 1, Height - 1))
			End If

			' Separator between strip and page, at x = ItemSize.Height + 3 (139 by default).
			grphHelper.DrawLine(penLines, New Point(ItemSize.Height + 3, 0), New Point(ItemSize.Height + 3, Height - 1))

			For iTabIndex As Integer = 0 To TabCount - 1
				' The tab rectangle is moved 2 pixels up and left, widened by 3 and shortened by
				' 1, so neighbouring tabs share edges.
				Dim rtTab As Rectangle = GetTabRect(iTabIndex),
					rtWorkingArea As New Rectangle(New Point(rtTab.Location.X - 2, rtTab.Location.Y - 2), New Size(rtTab.Width + 3, rtTab.Height - 1))

				If iTabIndex = SelectedIndex Then
					grphHelper.FillRectangle(brshSelectedTab, rtWorkingArea)
					grphHelper.DrawRectangle(penLines, rtWorkingArea)

					If DrawChevron Then
						' Example: tab Y = 2, Height = 50 and ChevronHeight = 16 give center 25,
						' top 17, bottom 33; the triangle's tip is at x = 131 and its base at x =
						' 140.
						Dim iCenterMarker As Integer = CInt(rtTab.Height / 2) + rtTab.Location.Y - 2,
							iTopMarker As Integer = iCenterMarker - (ChevronHeight / 2),
							iBottomMarker As Integer = iCenterMarker + (ChevronHeight / 2),
							ptChevron As Point() = {
								New Point(ItemSize.Height - ChevronWidth, iCenterMarker),
								New Point(ItemSize.Height + 4, iTopMarker),
								New Point(ItemSize.Height + 4, iBottomMarker)
							}

						Using brshChevron As New SolidBrush(ChevronBackColor)
							grphHelper.FillPolygon(brshChevron, ptChevron)
						End Using
						grphHelper.DrawPolygon(penLines, ptChevron)
					End If

					' The selected tab's caption is bold; the font is created per paint and
					' disposed after drawing.
					Using fntBold As New Font(Font.FontFamily, Font.Size, FontStyle.Bold)
						DrawTabContents(grphHelper, iTabIndex, rtWorkingArea, fntBold)
					End Using

					If UnderlineSelectedTab Then
						Using penUnderline As New Pen(Color.Orange, 2.0F)
							grphHelper.DrawLine(penUnderline, New Point(rtWorkingArea.Location.X, rtWorkingArea.Bottom), New Point(rtWorkingArea.Right, rtWorkingArea.Bottom))
						End Using
					End If
				Else
					grphHelper.FillRectangle(brshBackColor, rtWorkingArea)
					' Unselected tabs get only a right edge line, which separates them from the
					' page.
					grphHelper.DrawLine(penLines, New Point(rtWorkingArea.Right, rtWorkingArea.Top), New Point(rtWorkingArea.Right, rtWorkingArea.Bottom))

					DrawTabContents(grphHelper, iTabIndex, rtWorkingArea, Font)
				End If
			Next

				e.Graphics.DrawImage(bmpImage, 0, 0)
			Finally
				' The Finally block releases the shared pens, brushes, graphics and bitmap even if
				' drawing throws.
				penLines.Dispose()
				brshBackColor.Dispose()
				brshSelectedTab.Dispose()

				grphHelper.Dispose()
				bmpImage.Dispose()
			End Try
		End Sub

#Region "Wizard Navigation"
		' The pages in the order they were first shown, so that a suppressed page returns to its place.
		Private m_lstAllPages As List(Of TabPage)

		Public Sub SelectNextTab()
			' Both step methods stay inside 0 to TabCount - 1 and do nothing at either end.
			If SelectedIndex < TabCount - 1 Then SelectedIndex += 1
		End Sub

		Public Sub SelectPrevioustTab()
			If SelectedIndex > 0 Then SelectedIndex -= 1
		End Sub

		Public Function IsOnFirstPage() As Boolean
			' With no tabs SelectedIndex is -1, so IsOnFirstPage and IsOnLastPage both return
			' True.
			Return SelectedIndex <= 0
		End Function

		Public Function IsOnLastPage() As Boolean
			Return SelectedIndex >= TabCount - 1
		End Function

		''' <summary>
		''' Takes the page out of the tab bar (and of the wizard's Next/Previous order).
		''' </summary>
		Public Sub Supress(ByVal tpPage As TabPage)
			' The order is captured once, from the pages present at the first call; pages added
			' later are not in it.
			If m_lstAllPages Is Nothing Then m_lstAllPages = TabPages.Cast(Of TabPage)().ToList()
			If TabPages.Contains(tpPage) Then TabPages.Remove(tpPage)
		End Sub

		''' <summary>
		''' Puts a suppressed page back after tpAfter; when tpAfter is itself suppressed, after the
		''' nearest page before it that is shown.
		''' </summary>
		Public Sub Unsupress(ByVal tpPage As TabPage, ByVal tpAfter As TabPage)
			If TabPages.Contains(tpPage) Then Return
			Dim iIndex As Integer = 0
			' If no snapshot exists or tpAfter is not in it, iAfter is -1, the loop is skipped and
			' the page goes in at index 0.
			Dim iAfter As Integer = If(m_lstAllPages Is Nothing, -1, m_lstAllPages.IndexOf(tpAfter))
			For i As Integer = iAfter To 0 Step -1
				If TabPages.Contains(m_lstAllPages(i)) Then
					iIndex = TabPages.IndexOf(m_lstAllPages(i)) + 1
					Exit For
				End If
			Next
			' Example: snapshot A, B, C, D with B and C suppressed; Unsupress(C, B) finds A shown
			' at 0 and inserts C at 1, giving A, C, D.
			TabPages.Insert(iIndex, tpPage)
		End Sub
#End Region

#Region "Helper Functions"
		Private Sub DrawTabContents(ByVal G As Graphics, ByVal iTabIndex As Integer, ByVal rtTab As Rectangle, ByVal fntTabFont As Font)
			Dim rtNew As Rectangle = rtTab

			If ImageList IsNot Nothing Then
				Try
					' An ImageIndex outside the list throws, which is caught, and the caption is
					' then drawn without an image offset.
					Using imgTab As Image = ImageList.Images(TabPages(iTabIndex).ImageIndex)
						If imgTab IsNot Nothing Then
							' The caption moves right by the image width plus 10 while keeping its
							' width.
							rtNew = New Rectangle(rtTab.X + ImageList.ImageSize.Width + 10, rtTab.Y, rtTab.Width, rtTab.Height)

							G.DrawImage(imgTab, New Point(rtTab.Location.X + 8, CInt(rtTab.Location.Y + (rtTab.Height / 2) - (ImageList.ImageSize.Height / 2))))
						End If
					End Using
				Catch ex As Exception
				End Try
			End If

			DrawTabText(G, iTabIndex, rtNew, fntTabFont)
		End Sub

		Private Sub DrawTabText(ByVal G As Graphics, ByVal iTabIndex As Integer, ByVal rt As Rectangle, ByVal fntTabFont As Font)
			' Captions are left aligned and vertically centered in the rectangle they are given.
			G.DrawString(TabPages(iTabIndex).Text, fntTabFont, Brushes.DimGray, rt, New StringFormat() With {.LineAlignment = StringAlignment.Center, .Alignment = StringAlignment.Near})
		End Sub
#End Region

	End Class

#End Region

