Imports System.Drawing.Printing
Imports System.Drawing.Font
Imports System.Windows.Forms

Namespace Printing
''' <summary>
''' Prints the contents of a listview
''' </summary>
Public Class ListViewPrint
 Inherits PrintDocument

    ''' <summary>
    ''' Track display page
    ''' </summary>
    Private mPageCount As Integer = 0

    ''' <summary>
    ''' # of pages vertically
    ''' </summary>
    Private mPagesHigh As Int16 = 1

    ''' <summary>
    ''' # of pages horizontally
    ''' </summary>
    Private mPagesWide As Int16 = 1

    ''' <summary>
    ''' RowHeight of rows to be printed
    ''' </summary>
    Private mRowHeight As Double

    ''' <summary>
    ''' Range of columns to be printed on each page
    ''' </summary>
    Private mColumnRange(,) As Int16

    ''' <summary>
    ''' Number of rows printed on 1st page
    ''' </summary>
    Private mRowsFirstPage As Integer

    ''' <summary>
    ''' Number of rows printed on each subsequent page
    ''' </summary>
    Private mRowsPerPage As Integer

    ''' <summary>
    ''' Column # to begin printing
    ''' </summary>
    Private mColumnFrom As Int16

    ''' <summary>
    ''' Column # to stop printing
    ''' </summary>
    Private mColumnTo As Int16

    ''' <summary>
    ''' Row # to begin printing
    ''' </summary>
    Private mRowFrom As Int16

    ''' <summary>
    ''' Row # to stop printing
    ''' </summary>
    Private mRowTo As Int16

    ''' <summary>
    ''' Listview object used
    ''' </summary>
    Private mListView As ListView

    ''' <summary>
    ''' True to include gridlines when printing
    ''' </summary>
    Private mPrintGridLines As Boolean = True

    ''' <summary>
    ''' Title to be included in printed output
    ''' </summary>
    Private mReportTitle As String

    ''' <summary>
    ''' Font to be used when printing gridlines
    ''' </summary>
    Private mGridFont As _
    New Font("Microsoft Sans Serif", 10, FontStyle.Regular)

    ''' <summary>
    ''' Font to be used when printing title
    ''' </summary>
    Private mTitleFont As _
    New Font("Microsoft Sans Serif", 12, FontStyle.Bold Or FontStyle.Underline)

    ''' <summary>
    ''' TRUE to include column headings on each page of the printed output
    ''' </summary>
    Private mRepeatColumnHeadings As Boolean = True

    ''' <summary>
    ''' TRUE to include title on each page of printed output
    ''' </summary>
    Private mRepeatTitle As Boolean = False

    ''' <summary>
    ''' True to print system date on each page
    ''' </summary>
    Private mPrintDate As Boolean = False

    ''' <summary>
    ''' True to print page number at bottom of each page
    ''' </summary>
    Private mPrintPageNumber As Boolean = False

    ''' <summary>
    ''' TRUE to print to 1 page wide without splitting between pages
    ''' MAY CAUSE OVERPRINT ON DOCUMENTS WITH EXCESSIVE WIDTH
    ''' </summary>
    Private mCompressToPage As Boolean = False

    ''' <summary>
    ''' TRUE to show print dialogue when performing normal printing
    ''' </summary>
    Private mShowPrintDialogue As Boolean = True

    ''' <summary>
    ''' When set, Print Begins on a new page with this column num
    ''' </summary>
    ''' <remarks>
    ''' Begin New page at col # provided; 0=1st Column, -1 no page break
    ''' </remarks>
    Private mNewPageOn As Int16 = -1

    ''' <summary>
    ''' Horizontal scale between printer and screen
    ''' </summary>
    Private xScale As Double

    ''' <summary>
    ''' Vertical scale between printer and screen
    ''' </summary>
    Private yScale As Double

    ''' <summary>
    ''' Index of the last column of the listview
    ''' </summary>
    Private ColCount As Integer

    ''' <summary>
    ''' Column heading texts
    ''' </summary>
    Private ColHeadings() As String

    ''' <summary>
    ''' Column widths
    ''' </summary>
    Private ColWidths() As Integer

    ''' <summary>
    ''' Height of the printed title
    ''' </summary>
    Private TitleHeight As Double = 0

    ''' <summary>
    ''' Horizontal alignment of each column
    ''' </summary>
    Private HorizAlign() As Windows.Forms.HorizontalAlignment

    ''' <summary>
    ''' Original grid font while printing compressed
    ''' </summary>
    Private SaveGridFont As Font

    ''' <summary>
    ''' Printable page width in pixels
    ''' </summary>
    Private PageWidth As Double

    ''' <summary>
    ''' Printable page height in pixels
    ''' </summary>
    Private PageHeight As Double

    ''' <summary>
    ''' Print Begins on a new page with this column num
    ''' </summary>
    Public Property NewPageOn() As Int16
        Get
            Return mNewPageOn
        End Get
        Set(ByVal Value As Int16)
            mNewPageOn = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to false to prevent print dialogue from being shown
    ''' </summary>
    Public Property ShowPrintDialogue() As Boolean
        Get
            Return mShowPrintDialogue
        End Get
        Set(ByVal Value As Boolean)
            mShowPrintDialogue = Value
        End Set
    End Property

    ''' <summary>
    ''' The listview object to be used
    ''' </summary>
    Public Property ListView() As ListView
        Get
            Return mListView
        End Get
        Set(ByVal Value As ListView)
            mListView = Value
            ' Assigning a listview turns the print dialogue back on, so set ShowPrintDialogue
            ' after ListView.
            mShowPrintDialogue = True
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the page number is shown (at bottom of page)
    ''' </summary>
    Public Property PrintPageNumber() As Boolean
        Get
            Return mPrintPageNumber
        End Get
        Set(ByVal Value As Boolean)
            mPrintPageNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the current date is printed
    ''' </summary>
    Public Property PrintDate() As Boolean
        Get
            Return mPrintDate
        End Get
        Set(ByVal Value As Boolean)
            mPrintDate = Value
        End Set
    End Property

    ''' <summary>
    ''' TRUE to repeat report title on each page of print output
    ''' </summary>
    Public Property RepeatTitle() As Boolean
        Get
            Return mRepeatTitle
        End Get
        Set(ByVal Value As Boolean)
            mRepeatTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Property Procedure - TRUE to print to 1 page wide without splitting
    ''' </summary>
    ''' <remarks>
    ''' May cause overprint on documents with excessive width
    ''' </remarks>
    Public Property CompressToPage() As Boolean
        Get
            Return mCompressToPage
        End Get
        Set(ByVal Value As Boolean)
            mCompressToPage = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets whether Print command will print column headings on each page of output
    ''' </summary>
    Public Property RepeatColumnHeadings() As Boolean
        Get
            Return mRepeatColumnHeadings
        End Get
        Set(ByVal Value As Boolean)
            mRepeatColumnHeadings = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to True to print gridlines
    ''' </summary>
    ''' <remarks>
    ''' Property Procedure - Gets/Sets whether gridlines are printed
    ''' </remarks>
    Public Property PrintGridLines() As Boolean
        Get
            Return mPrintGridLines
        End Get
        Set(ByVal Value As Boolean)
            mPrintGridLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the report title printed
    ''' </summary>
    ''' <remarks>
    ''' Property Procedure - Gets/Sets the report title printed
    ''' </remarks>
    Public Property ReportTitle() As String
        Get
            Return mReportTitle
        End Get
        Set(ByVal Value As String)
            mReportTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Font to be used when printing gridlines
    ''' </summary>
    Public Property GridFont() As Font
        Get
            Return mGridFont
        End Get
        Set(ByVal Value As Font)
            mGridFont = Value
        End Set
    End Property

    ''' <summary>
    ''' Font to be used when printing title
    ''' </summary>
    Public Property TitleFont() As Font
        Get
            Return mTitleFont
        End Get
        Set(ByVal Value As Font)
            mTitleFont = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the print document for the given listview
    ''' </summary>
    ''' <param name="ListViewToPrint">The listview to be printed</param>
    Sub New(ByVal ListViewToPrint As ListView)
        MyBase.New()
        mListView = ListViewToPrint
    End Sub

    ''' <summary>
    ''' Brings up page setup dialog box allowing user to alter page settings
    ''' </summary>
    ''' <remarks>
    ''' Subroutine creates page setup dialog box allowing user to define page setup
    ''' variables such as page orientation, size, paper tray, ext
    ''' </remarks>
    Public  Sub PageSetUp()

        Dim PSetup As Windows.Forms.PageSetupDialog _
        = New Windows.Forms.PageSetupDialog()

        PSetup.Document = Me
        PSetup.PageSettings = Me.DefaultPageSettings
        PSetup.PrinterSettings = Me.PrinterSettings

       If PSetup.ShowDialog() = DialogResult.OK Then
            Me.PrinterSettings = PSetup.PrinterSettings
            Me.DefaultPageSettings = PSetup.PageSettings
       End If
        PSetup.Dispose()

    End Sub

    ''' <summary>
    ''' Displays print preview dialog box showing contents of print window
    ''' </summary>
    ''' <remarks>
    ''' Subroutine creates print preview dialog box containing print window
    ''' </remarks>
    Public  Sub PrintPreview()
        Dim mPreview As Windows.Forms.PrintPreviewDialog _
        = New Windows.Forms.PrintPreviewDialog()

        mPreview.Document = Me
        mPreview.ShowIcon = False
        mPreview.ShowDialog()
        mPreview.Dispose()

    End Sub

    ''' <summary>
    ''' Prints data displayed in listview object with various print options
    ''' </summary>
    ''' <remarks>
    ''' Subroutine sets up print dialog box (Optional), then prints page(s)
    ''' </remarks>
    Public Sub PrintGrid()
        Dim PrintDia As Windows.Forms.PrintDialog = New Windows.Forms.PrintDialog()

        If mShowPrintDialogue Then
            PrintDia.Document = Me
            PrintDia.PrinterSettings = Me.PrinterSettings
            If PrintDia.ShowDialog() = DialogResult.OK Then
                Me.PrinterSettings = PrintDia.PrinterSettings
                Me.Print()
            End If
        Else
            Me.Print()
        End If

        PrintDia.Dispose()
    End Sub


    ''' <summary>
    ''' Controls execution of print operation resulting from call to Print method.
    ''' </summary>
    ''' <param name="Sender">The event sender</param>
    ''' <param name="e">Required by .net framework; contains data for generic print events</param>
    Private Sub PrintDocPage(ByVal Sender As Object, _
    ByVal e As PrintPageEventArgs) Handles Me.PrintPage

        On Error GoTo ErrorHandler
        Dim BoundsRect   As System.Drawing.Rectangle
        Dim PrintLeft As Double
        Dim PrintTop, PrintRight As Double
        Dim OutRegion    As System.Drawing.Region
        Dim RowNum As Integer
        Dim ItemLvw As ListViewItem
        Dim PrintCol As Integer
        Dim ErrMsg As String
        Dim Response As DialogResult
        Dim DisplayUnit As GraphicsUnit
        Dim TextWidth As Double
        Dim DeviceConext As Graphics
        Dim TempForm As System.Windows.Forms.Form
        Dim PrintWidth, TextHeight As Double
        Dim SaveScale As Single
        Dim TMyFont As System.Drawing.Font
        Dim ScreenWidth, TextPrintWidth As Double
        Dim SoFar As Integer
        Dim i As Int16
        Dim ColStart() As Int16
        Dim ColEnd() As Int16

        DisplayUnit = GraphicsUnit.Pixel

        ' Set print units back to Pixels
        e.Graphics.PageUnit = DisplayUnit

        'ON FIRST PASS ONLY
        If mPageCount = 0 Then
            ' This layout pass runs only when mPageCount is 0, which BeginPrint sets at the start
            ' of every print or preview. GetColCount must run first because it fills ColWidths,
            ' ColHeadings and HorizAlign, which everything below reads.
            ColCount = GetColCount()

            'GET DEVICE CONTEXT TO DETERMINE SCALE
            TempForm = New Form()
            ' A temporary form supplies the screen DPI. Screen column widths are scaled by printer
            ' DPI over screen DPI, so a 600 DPI printer and a 96 DPI screen give 6.25.
            DeviceConext = TempForm.CreateGraphics()
            If e.Graphics.DpiX <> DeviceConext.DpiX _
                Or e.Graphics.DpiY <> DeviceConext.DpiY Then

                ' CHECK BETWEEN LANDSCAPE AND PORTRAIT ORIENTATION
                If Me.DefaultPageSettings.Landscape Then
                    ' In landscape the axes are swapped, so the horizontal scale uses the
                    ' printer's vertical DPI and the vertical scale uses its horizontal DPI.
                    xScale = e.Graphics.DpiY / DeviceConext.DpiX
                    yScale = e.Graphics.DpiX / DeviceConext.DpiY
                Else
                    xScale = e.Graphics.DpiX / DeviceConext.DpiX
                    yScale = e.Graphics.DpiY / DeviceConext.DpiY
                End If
            Else
                xScale = 1
                yScale = 1
            End If


            '    DETERMINE THE NUMBER OF PAGES HIGH AND WIDE

            ReDim ColStart(1)
            ReDim ColEnd(1)
            mPagesWide = 1
            mPagesHigh = 1
            ' PaperSize and Margins are in hundredths of an inch, so this is the printable size in
            ' those units. For example, 850 wide less two 100 margins gives 650.
            PageHeight = Me.DefaultPageSettings.PaperSize.Height _
                - (Me.DefaultPageSettings.Margins.Top _
                + Me.DefaultPageSettings.Margins.Bottom)
            PageWidth = Me.DefaultPageSettings.PaperSize.Width _
                - (Me.DefaultPageSettings.Margins.Left _
                + Me.DefaultPageSettings.Margins.Right)

            ' Converts hundredths of an inch to printer pixels. For example, 650 / 100 * 600 DPI
            ' gives 3900 pixels.
            PageHeight = PageHeight / 100 * e.Graphics.DpiY
            PageWidth = PageWidth / 100 * e.Graphics.DpiX

            ' Swaps width and height for landscape; ScreenWidth is only a temporary here.
            If Me.DefaultPageSettings.Landscape Then
                ScreenWidth = PageHeight
                PageHeight = PageWidth
                PageWidth = ScreenWidth
            End If

            ' DISPOSE OBJECTS
            DeviceConext.Dispose()
            TempForm.Dispose()

            'IF COMPRESSED PRINT THEN DETERMINE OPTIMAL FONT SIZE
            If mCompressToPage Then
                ' Total width of all columns at print scale, used to find a font size that fits
                ' one page across.
                TextPrintWidth = 0
                For i = 0 To ColCount
                    TextPrintWidth = TextPrintWidth + ColWidths(i) * xScale
                Next i

                'COMPENSATE FOR EDGE OF LISTVIEW; 5 PIXEL MARGIN SHOULD BE SAFE
                TextPrintWidth += 5

                'SAVE ORIGINAL SIZE
                SaveGridFont = mGridFont

                TMyFont = SaveGridFont
                SaveScale = TMyFont.Size

                'CALC OPTIMAL SIZE SO FONT IS COMPRESSED TO ONE PAGE WIDTH
                SaveScale = SaveScale * (PageWidth / TextPrintWidth)
                SaveScale = Int(SaveScale)
                ' Below size 1 the font and scales stay unchanged, and the columns are split
                ' across pages as usual.
                If SaveScale >= 1 Then
                    mGridFont = New System.Drawing.Font(SaveGridFont.FontFamily, _
                   CSng(SaveScale), SaveGridFont.Style)
                   ' Both scales use the untruncated ratio so that rows and columns shrink by the
                   ' same proportion.
                   xScale = xScale * (PageWidth / TextPrintWidth)
                   yScale = yScale * (PageWidth / TextPrintWidth)
                End If
                ' The column split below must start from zero width.
                TextPrintWidth = 0
            End If
            ' ColStart and ColEnd are indexed by horizontal page from 1; index 0 is never used.
            ' The first page always begins at column 0.
            ColStart(1) = 0
            For i = 0 To ColCount
                ' Zero-width columns are skipped, so they never start or end a page.
                If ColWidths(i) > 0 Then
                    TextWidth = ColWidths(i) * xScale
                    ' Strict comparison: a column that exactly fills the remaining width moves to
                    ' the next page. A column wider than the whole page still gets a page of its
                    ' own.
                    If Textprintwidth + textwidth < PageWidth Then
                        TextPrintWidth = TextPrintWidth + TextWidth
                        ColEnd(mPagesWide) = i
                    Else
                        mPagesWide += 1
                        TextPrintWidth = TextWidth
                        ReDim Preserve ColStart(mPagesWide)
                        ReDim Preserve ColEnd(mPagesWide)
                        ColStart(mPagesWide) = i
                        ColEnd(mPagesWide) = i
                    End If

                End If
            Next i


            'COPY DATA INTO PERMANENT STORAGE
            Dim TempColRange(mPagesWide, 1) As Int16
            For i = 1 To mPagesWide
                TempColRange(i, 0) = ColStart(i)
                TempColRange(i, 1) = ColEnd(i)
            Next i
            mColumnRange = TempColRange


            ' Rows are 1.2 font heights tall and the title 1.5, both in scaled units.
            mRowHeight = mGridFont.Height * yScale * 1.2
            ' A title that is Nothing compares as empty here, so it also gets no height.
            If mReportTitle > "" Then
                TitleHeight = mTitleFont.Height * yScale * 1.5
            Else
                TitleHeight = 0
            End If
            ' The first page always reserves room for the title and one heading row. For example,
            ' (6000 - (150 + 100)) \ 100 gives 57 rows.
            mRowsFirstPage = ((PageHeight - (TitleHeight + mRowHeight)) _
                \ mRowHeight)
            TextHeight = PageHeight
            If mRepeatTitle Then
                TextHeight = TextHeight - TitleHeight
            End If
            If mRepeatColumnHeadings Then
                TextHeight = TextHeight - mRowHeight
            End If
            ' Later pages reserve title or heading room only when those repeat.
            mRowsPerPage = TextHeight \ mRowHeight
            SoFar = mListView.Items.Count
            mPagesHigh = 1
            ' Counts the vertical bands of rows; an empty list still gives one page high.
            While SoFar > 0
                If mPagesHigh = 1 Then
                    SoFar = SoFar - mRowsFirstPage
                Else
                    SoFar = SoFar - mRowsPerPage
                End If
                If SoFar > 0 Then
                    mPagesHigh = mPagesHigh + 1
                End If
            End While
        End If

        ' Pages are numbered from 1 and run across first, then down. Every column page of one row
        ' band prints before the next band starts.
        mPageCount = mPageCount + 1
        CalcPageCols()

        ' In landscape the top offset comes from the left margin.
        If Me.DefaultPageSettings.Landscape Then
            PrintTop = Me.DefaultPageSettings.Margins.Left / 100 * e.Graphics.DpiX
        Else
            PrintTop = Me.DefaultPageSettings.Margins.Top / 100 * e.Graphics.DpiY
        End If

        ' In landscape the left print offset comes from the bottom margin; in portrait it comes
        ' from the left margin.
        If Me.DefaultPageSettings.Landscape Then
            PrintRight = Me.DefaultPageSettings.Margins.Bottom / 100 * e.Graphics.DpiY
        Else
            PrintRight = Me.DefaultPageSettings.Margins.Left / 100 * e.Graphics.DpiX
        End If

        ' PrintWidth is the running x position across the page.
        PrintWidth = PrintRight
        ' IF TITLE THEN PRINT IT IN HORIZONTALLY CENTERED POSITION
        If mReportTitle > "" Then
            '1ST PASS ONLY
            If mPageCount = 1 Or (mRepeatTitle And mColumnFrom = 0) Then
                Dim TitleWidth As New SizeF()
                Dim TextStart As Double
                'MeasureString calculates bounds in Points
                TitleWidth = e.Graphics.MeasureString(mReportTitle, mTitleFont)
                'Now Convert to Pixel
                TextHeight = CInt(TitleWidth.Width)
                'SUBTRACT TEXT LENGTH FROM TOTAL PRINT WIDTH TO GET FREE SPACE
                'DIVIDE BY 2 TO RETURN PIXELS ON EACH SIDE OF THE TEXT
                'ADD PIXELS TO POSITION TO PRODUCE HORIZONTALLY CENTERED TEXT
                TextStart = (PageWidth - TextHeight) \ 2
                ' A title wider than the page starts at the left edge.
                If TextStart < 0 Then TextStart = 0

                ' PRINT IN PIXEL MEASUREMENT
                e.Graphics.DrawString(mReportTitle, mTitleFont, Brushes.Black, PrintWidth + TextStart, PrintTop)
            End If

            ' Title space is reserved on every page when the title repeats, otherwise on each page
            ' of the first row band.
            If mRepeatTitle Or mRowFrom = 0 Then
                PrintTop = PrintTop + mTitleFont.Height * yScale * 1.5
            End If
        End If


        ' PRINT GRIDLINES OR HEADINGS - PRINT 1ST PASS ONLY
        If mRowFrom = 0 Or mRepeatColumnHeadings Then
            ' Headings print on the first band of rows and, when repeated, on every page.
            PrintWidth = PrintRight 'Reset print width for each cell

            For PrintCol = mColumnFrom To mColumnTo
                If ColWidths(PrintCol) > 0 Then
                    'CREATE THE RECTANGLE THAT FORMS THE GRIDLINES AND ASSOC BOUNDS

                    BoundsRect = New Rectangle( _
                    PrintWidth, _
                    PrintTop, _
                    ColWidths(PrintCol) * xScale, _
                    mRowHeight)

                    'CREATE A NEW REGION THAT BOUNDS RECTANGLE & SET NEW GRAPHIC CLIPPING REGION
                    OutRegion = New Region(BoundsRect)
                    ' Clipping to the cell cuts off text longer than the column at the cell edge.
                    e.Graphics.Clip() = OutRegion
                    OutRegion.Dispose()

                    'SHADE THIS AREA AND DRAW BOUNDING RECTANGLE
                    If PrintCol = mColumnTo Then
                        ' DrawRectangle covers one pixel beyond its width, so the last column is
                        ' narrowed to keep its right border inside the clip.
                        BoundsRect.Width -= 1
                    End If
                    e.Graphics.FillRectangle( _
                    Brushes.LightGray, BoundsRect)

                    'PRINT THE GRIDLINES BOUNDING RECTANGLE
                    If mPrintGridLines Then
                        e.Graphics.DrawRectangle(Pens.DarkGray, _
                        BoundsRect)
                    End If
                End If
                ' IF HORIZONTALLY ALIGNED THEN GET ADJUSTMENT
                TextWidth = AdjustAlignment( _
                ColHeadings(PrintCol), _
                BoundsRect.Width, _
                e.Graphics, _
                HorizAlign(PrintCol), _
                    mGridFont)

                e.Graphics.DrawString(ColHeadings(PrintCol), _
                mGridFont, _
                Brushes.Black, _
                PrintWidth + TextWidth, _
                PrintTop)

                ' Zero-width columns add no width here.
                PrintWidth = PrintWidth + ColWidths(PrintCol) * xScale
            Next PrintCol
            PrintTop = PrintTop + mRowHeight
        End If

        ' PRINT THE DATA ITEMS
        For RowNum = mRowFrom To mRowTo
            PrintWidth = PrintRight 'Reset print width for each cell
            ' Rows are taken by position in Items, which follows the listview's current sort
            ' order.
            ItemLvw = mListView.Items(RowNum)
            'Loop thru each subitem and create cell
            For PrintCol = mColumnFrom To mColumnTo
                'DO NOT PRINT IF COLUMNWIDTH = 0 OR NO SUBITEMS EXIST
                If ColWidths(PrintCol) > 0 _
                    And ItemLvw.SubItems.Count > PrintCol Then
                    'CREATE THE RECTANGLE THAT FORMS THE GRIDLINES AND ASSOC BOUNDS

                    BoundsRect = New Rectangle( _
                    PrintWidth, _
                    PrintTop, _
                    ColWidths(PrintCol) * xScale, _
                    mRowHeight)

                    'CREATE A NEW REGION THAT BOUNDS RECTANGLE & SET NEW GRAPHIC CLIPPING REGION
                    OutRegion = New Region(BoundsRect)
                    ' Each cell sets its own clip, so text cannot spill into the next cell.
                    e.Graphics.Clip() = OutRegion
                    OutRegion.Dispose()

                    'DRAW THE BOUNDING RECTANGLE, ONLY
                    If PrintCol = mColumnTo Then
                        BoundsRect.Width -= 1
                    End If
                    ' Keeps the bottom border of the last row inside the clip.
                    If RowNum = mRowTo Then
                        BoundsRect.Height -= 1
                    End If

                    'PRINT THE GRIDLINES BOUNDING RECTANGLE
                    If mPrintGridLines Then
                        e.Graphics.DrawRectangle(Pens.LightGray, _
                        BoundsRect)
                    End If

                    ' IF HORIZONTALLY ALIGNED THEN GET ADJUSTMENT
                    TextWidth = AdjustAlignment( _
                    ItemLvw.SubItems(PrintCol).Text, _
                    BoundsRect.Width, _
                    e.Graphics, _
                    HorizAlign(PrintCol), _
                        mGridFont)

                    'PRINT THE MATERIAL BASED ON THE LISTVIEW SUBITEMS
                    e.Graphics.DrawString( _
                    ItemLvw.SubItems(PrintCol).Text, _
                    mGridFont, _
                    Brushes.Black, _
                    PrintWidth + TextWidth, _
                    PrintTop)

                    PrintWidth = PrintWidth + ColWidths(PrintCol) * xScale
                End If
            Next PrintCol
            PrintTop = PrintTop + mRowHeight
        Next RowNum

        ' PRINT THE NEXT PAGE IF ANY REMAIN
        If mPageCount < mPagesHigh * mPagesWide Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            If mCompressToPage Then
                ' Restores the caller's font after the last page so the next run scales from the
                ' original size; the scales are recomputed on that run's first pass.
                mGridFont = SaveGridFont
            End If
        End If
        Exit Sub

ErrorHandler:
        ' Trap errors.
        ErrMsg = "Unexpected Error Occured." & vbLf
        ErrMsg = ErrMsg & "Please note details." & vbLf
        ErrMsg = ErrMsg & "Error Code " & Convert.ToString(Err.Number)
        ErrMsg = ErrMsg & " " & Err.Description & vbLf
        ErrMsg = ErrMsg & "in Class:ListViewPrint.PrintPage"

        ' Retry reruns the failing statement, Ignore continues after it, and Abort ends this page
        ' with HasMorePages left as already set.
        Response = MsgBox(ErrMsg, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Unexpected Error")
        Select Case Response
            Case DialogResult.Retry
                Resume
            Case DialogResult.Ignore
                Resume Next
            Case DialogResult.Abort
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Calculates the horizontal offset of a string within its column
    ''' </summary>
    ''' <param name="PrintString">The string to be printed</param>
    ''' <param name="PrintWidth">The maximum width allowed for printstring</param>
    ''' <param name="GraphicObject">The graphics object to be used for printing</param>
    ''' <param name="HorizAlignment">Alignment setting defined </param>
    ''' <param name="PrintFont">What font to use to print the string</param>
    ''' <returns>Returns width of textstring after all adjustments</returns>
    Private Function AdjustAlignment(ByVal PrintString As String, _
    ByVal PrintWidth As Integer, _
    ByVal GraphicObject As Graphics, _
    ByVal HorizAlignment As Windows.Forms.HorizontalAlignment, _
    ByVal PrintFont As Font) As Double
        Dim TextWidth As Double
        TextWidth = 0
        Select Case HorizAlignment
            Case Windows.Forms.HorizontalAlignment.Left
                Exit Function
            Case Else
                TextWidth = GraphicObject.MeasureString( _
                            PrintString, PrintFont).Width
                'Return length in pixels
                'SUBTRACT TEXT LENGTH FROM COLUMN WIDTH TO GET FREE SPACE
                'DIVIDE BY 2 IF HOR CENTER OR STAY SAME IF RIGHT ALIGNED
                'RETURN PIXELS ON EACH SIDE OF TEXT
                TextWidth = PrintWidth - TextWidth
                ' Text wider than the cell starts at the cell's left edge.
                If TextWidth < 0 Then TextWidth = 0

                ' IF HORIZONTALLY CENTERED RETURN TRUNCATED
                '   HALF OF ADJUSTMENT FACTOR
                If HorizAlignment = Windows.Forms.HorizontalAlignment.Center Then
                    TextWidth = TextWidth \ 2
                End If
        End Select
        Return TextWidth
    End Function

    ''' <summary>
    ''' Determines the column range to print based on current page number
    ''' </summary>
    Private Sub CalcPageCols()
        ' Maps the 1-based page number to a row band and a column page. With 3 pages wide, page 4
        ' is band 2, column page 1.
        Dim CurrentHigh, CurrentWide As Int16

        CurrentHigh = Int(mPageCount / mPagesWide)
        CurrentWide = mPageCount Mod mPagesWide
        If CurrentWide = 0 Then
            CurrentWide = mPagesWide
        Else
            CurrentHigh += 1
        End If
        mColumnFrom = mColumnRange(CurrentWide, 0)
        mColumnTo = mColumnRange(CurrentWide, 1)

        If CurrentHigh = 1 Then
            mRowFrom = 0
            mRowTo = mRowsFirstPage - 1
        Else
            ' The first band has its own size. For example, with 57 rows first and 58 after, band
            ' 3 covers rows 115 to 172.
            mRowFrom = ((CurrentHigh - 2) * mRowsPerPage) + mRowsFirstPage
            mRowTo = mRowFrom + mRowsPerPage - 1
        End If
        ' Clamps to the last item. An empty list leaves mRowTo at -1, so no data rows print.
        If mRowTo > mListView.Items.Count - 1 Then
            mRowTo = mListView.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Gets the column count from the listview object
    ''' </summary>
    ''' <returns>Returns the integer value for the column count</returns>
    Private Function GetColCount() As Integer
        Dim ColNum As Integer
        ' This is the last index, not the count; it is -1 when there are no columns.
        ColNum = mListView.Columns.Count - 1

        ReDim ColHeadings(ColNum)
        ReDim ColWidths(ColNum)
        ReDim HorizAlign(ColNum)
        Try
            For Counter As Integer = 0 To ColNum
                ColWidths(Counter) = mListView.Columns(Counter).Width
                ' Headings and alignment are read only for visible columns. Hidden ones keep
                ' Nothing and Left.
                If ColWidths(Counter) > 0 Then
                    HorizAlign(Counter) = mListView.Columns(Counter).TextAlign
                    ColHeadings(Counter) = mListView.Columns(Counter).Text
                End If
            Next Counter

        Catch ExCol As Exception
            Exit Try
        End Try
        Return ColNum
    End Function

    ''' <summary>
    ''' Set page count to 0
    ''' </summary>
    ''' <remarks>
    ''' Occurs when printing begins and resets count to 0
    ''' </remarks>
    Private Sub BeginDocPrint(ByVal Sender As Object, _
    ByVal e As PrintEventArgs) Handles Me.BeginPrint

        ' BeginPrint fires for every print and every preview render, so the layout is rebuilt each
        ' time.
        mPageCount = 0

    End Sub
End Class
End Namespace
