' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Prints a sheet: pages down then across, honouring orientation, margins, print titles, hidden
' rows and columns and manual page breaks.

Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports ClosedXML.Excel

Namespace SpreadsheetGear.Windows.Forms

    Friend NotInheritable Class SheetPrintDocument
        Inherits PrintDocument

        Private ReadOnly _ws As IWorksheet
        Private ReadOnly _renderer As SheetRenderer
        Private _pages As List(Of KeyValuePair(Of List(Of Integer), List(Of Integer)))
        Private _page As Integer

        Public Sub New(ws As IWorksheet, renderer As SheetRenderer)
            _ws = ws
            _renderer = renderer
            DocumentName = ws.Name
            Dim ps = ws.XL.PageSetup
            _landscape = ps.PageOrientation = XLPageOrientation.Landscape
            _margins = New Margins(CInt(ps.Margins.Left * 100), CInt(ps.Margins.Right * 100),
                                   CInt(ps.Margins.Top * 100), CInt(ps.Margins.Bottom * 100))
            Try
                DefaultPageSettings.Landscape = _landscape
                DefaultPageSettings.Margins = _margins
            Catch ex As InvalidPrinterException
            End Try
        End Sub

        Private ReadOnly _landscape As Boolean
        Private ReadOnly _margins As Margins

        Protected Overrides Sub OnBeginPrint(e As PrintEventArgs)
            MyBase.OnBeginPrint(e)
            _pages = Nothing
            _page = 0
        End Sub

        ''' <summary>Splits the used range into runs of rows and columns that fit the printable area.</summary>
        Private Sub Paginate(widthPts As Single, heightPts As Single)
            _pages = New List(Of KeyValuePair(Of List(Of Integer), List(Of Integer)))
            Dim used = _ws.XL.RangeUsed(XLCellsUsedOptions.All)
            Dim lastRow = If(used Is Nothing, 0, used.RangeAddress.LastAddress.RowNumber - 1)
            Dim lastCol = If(used Is Nothing, 0, used.RangeAddress.LastAddress.ColumnNumber - 1)
            ' Charts extend the printed area.
            Dim wi = _ws.WindowInfo
            For Each shape In _ws.Shapes
                While lastRow < IRange.MaxRow AndAlso wi.RowToPoints(lastRow + 1) < shape.Top + shape.Height : lastRow += 1 : End While
                While lastCol < IRange.MaxCol AndAlso wi.ColumnToPoints(lastCol + 1) < shape.Left + shape.Width : lastCol += 1 : End While
            Next
            Dim titleRows = _ws.PageSetup.TitleRowArea
            Dim titleCols = _ws.PageSetup.TitleColumnArea
            Dim titleH As Single = 0, titleW As Single = 0
            If titleRows IsNot Nothing Then
                For r = titleRows.R1 To Math.Min(titleRows.R2, lastRow) : titleH += SheetRenderer.RowPoints(_ws, r) : Next
            End If
            If titleCols IsNot Nothing Then
                For c = titleCols.C1 To Math.Min(titleCols.C2, lastCol) : titleW += SheetRenderer.ColumnPoints(_ws, c) : Next
            End If
            Dim breaks As New HashSet(Of Integer)(_ws.XL.PageSetup.RowBreaks)
            Dim rowRuns = Runs(0, lastRow, heightPts, titleH, Function(r) SheetRenderer.RowPoints(_ws, r), Function(r) breaks.Contains(r))
            ' Columns get no break test, so manual column page breaks are not honoured here and
            ' only row breaks split pages, unlike Excel printing, which starts a new page at each
            ' column break.
            Dim colRuns = Runs(0, lastCol, widthPts, titleW, Function(c) SheetRenderer.ColumnPoints(_ws, c), Function(c) False)
            For Each cr In colRuns
                For Each rr In rowRuns
                    _pages.Add(New KeyValuePair(Of List(Of Integer), List(Of Integer))(rr, cr))
                Next
            Next
        End Sub

        Private Shared Function Runs(first As Integer, last As Integer, room As Single, titleSize As Single,
                                     size As Func(Of Integer, Single), breakBefore As Func(Of Integer, Boolean)) As List(Of List(Of Integer))
            Dim result As New List(Of List(Of Integer))
            Dim current As New List(Of Integer)
            Dim used As Single = 0
            For i = first To last
                Dim s = size(i)
                If s <= 0 Then Continue For
                Dim avail = If(result.Count = 0, room, room - titleSize)
                If current.Count > 0 AndAlso (used + s > avail OrElse breakBefore(i)) Then
                    result.Add(current)
                    current = New List(Of Integer)
                    used = 0
                End If
                current.Add(i)
                used += s
            Next
            If current.Count > 0 OrElse result.Count = 0 Then result.Add(current)
            Return result
        End Function

        Protected Overrides Sub OnPrintPage(e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            e.HasMorePages = PrintPage(e.Graphics, e.MarginBounds, e.PageSettings.HardMarginX, e.PageSettings.HardMarginY)
        End Sub

        ''' <summary>
        ''' The pages as bitmaps at 100 dpi (Letter paper), for a preview where no printer is
        ''' installed (PrintPreviewDialog then refuses to start).
        ''' </summary>
        Friend Function RenderPages() As List(Of Bitmap)
            Dim list As New List(Of Bitmap)
            Dim w = If(_landscape, 1100, 850), h = If(_landscape, 850, 1100)
            Dim m = _margins
            Dim mb As New Rectangle(m.Left, m.Top, w - m.Left - m.Right, h - m.Top - m.Bottom)
            _pages = Nothing
            _page = 0
            Do
                Dim bmp As New Bitmap(w, h)
                bmp.SetResolution(100, 100)
                Dim more As Boolean
                Using g = Graphics.FromImage(bmp)
                    g.Clear(System.Drawing.Color.White)
                    more = PrintPage(g, mb, 0, 0)
                End Using
                list.Add(bmp)
                ' The preview stops after 200 pages, so a longer sheet loses its later pages here,
                ' unlike PrintPreviewDialog, which keeps asking for pages until HasMorePages is
                ' false.
                If Not more OrElse list.Count >= 200 Then Exit Do
            Loop
            Return list
        End Function

        Private Function PrintPage(g As Graphics, mb As Rectangle, hardX As Single, hardY As Single) As Boolean
            Dim lockTaken = _ws.WorkbookSet.TryLock(5000)
            Try
                If _pages Is Nothing Then Paginate(mb.Width * 0.72F, mb.Height * 0.72F)
                ' Draw in device pixels: K pixels per point; margins are in hundredths of an inch.
                g.PageUnit = GraphicsUnit.Pixel
                ' Rows and columns print at their own point size with no scaling, so the page
                ' setup's zoom or fit-to-pages setting is not applied, unlike Excel printing,
                ' which enlarges or shrinks the sheet as the page setup asks.
                Dim k As Single = g.DpiX / 72.0F
                Dim hundredth As Single = g.DpiX / 100.0F
                If _pages.Count = 0 Then Return False
                Dim page = _pages(_page)
                Dim rowIdx As New List(Of Integer)(page.Key)
                Dim colIdx As New List(Of Integer)(page.Value)
                ' Print titles are repeated where their rows/columns are not on the page already.
                Dim tr = _ws.PageSetup.TitleRowArea
                If tr IsNot Nothing AndAlso rowIdx.Count > 0 AndAlso rowIdx(0) > tr.R1 Then
                    rowIdx.InsertRange(0, Enumerable.Range(tr.R1, Math.Min(tr.R2, rowIdx(0) - 1) - tr.R1 + 1).Where(Function(r) SheetRenderer.RowPoints(_ws, r) > 0))
                End If
                Dim tc = _ws.PageSetup.TitleColumnArea
                If tc IsNot Nothing AndAlso colIdx.Count > 0 AndAlso colIdx(0) > tc.C1 Then
                    colIdx.InsertRange(0, Enumerable.Range(tc.C1, Math.Min(tc.C2, colIdx(0) - 1) - tc.C1 + 1).Where(Function(c) SheetRenderer.ColumnPoints(_ws, c) > 0))
                End If
                Dim x0 As Single = (mb.Left - hardX) * hundredth, y0 As Single = (mb.Top - hardY) * hundredth
                Dim rows As New List(Of Band), cols As New List(Of Band)
                Dim y = y0
                For Each r In rowIdx
                    Dim h = SheetRenderer.RowPoints(_ws, r) * k
                    rows.Add(New Band(r, y, h)) : y += h
                Next
                Dim x = x0
                For Each c In colIdx
                    Dim w = SheetRenderer.ColumnPoints(_ws, c) * k
                    cols.Add(New Band(c, x, w)) : x += w
                Next
                ' Charts sit at sheet positions; place them relative to this page's first row and column.
                Dim wi = _ws.WindowInfo
                Dim firstRowBand = rows.FirstOrDefault(Function(b) b.Index = page.Key.FirstOrDefault())
                Dim firstColBand = cols.FirstOrDefault(Function(b) b.Index = page.Value.FirstOrDefault())
                Dim chartOffset As New PointF(firstColBand.Pos - k * CSng(wi.ColumnToPoints(firstColBand.Index)),
                                              firstRowBand.Pos - k * CSng(wi.RowToPoints(firstRowBand.Index)))
                g.SetClip(New RectangleF(x0, y0, mb.Width * hundredth, mb.Height * hundredth))
                _renderer.Draw(g, _ws, rows, cols, False, _ws.WindowInfo.DisplayZeros, k, chartOffset)
                _page += 1
                Return _page < _pages.Count
            Finally
                If lockTaken Then _ws.WorkbookSet.Unlock()
            End Try
        End Function
    End Class

    ''' <summary>A plain page viewer used when no printer is installed.</summary>
    Friend NotInheritable Class PagePreviewForm
        Inherits Form

        Private ReadOnly _pages As List(Of Bitmap)
        Private ReadOnly _box As New PictureBox() With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Private ReadOnly _label As New Label() With {.AutoSize = True, .Padding = New Padding(6)}
        Private _index As Integer

        Public Sub New(title As String, pages As List(Of Bitmap))
            _pages = pages
            Text = "Print Preview - " & title
            Width = 900 : Height = 750
            Dim panel As New Panel() With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = System.Drawing.Color.DarkGray}
            panel.Controls.Add(_box)
            Dim bar As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 32}
            Dim prev As New Button() With {.Text = "<"}
            Dim [next] As New Button() With {.Text = ">"}
            Dim close As New Button() With {.Text = "Close"}
            AddHandler prev.Click, Sub() ShowPage(_index - 1)
            AddHandler [next].Click, Sub() ShowPage(_index + 1)
            AddHandler close.Click, Sub() Me.Close()
            bar.Controls.AddRange(New Control() {prev, [next], _label, close})
            Controls.Add(panel)
            Controls.Add(bar)
            ShowPage(0)
        End Sub

        Private Sub ShowPage(i As Integer)
            If _pages.Count = 0 Then Return
            _index = Math.Max(0, Math.Min(_pages.Count - 1, i))
            _box.Image = _pages(_index)
            _label.Text = String.Format("Page {0} of {1}", _index + 1, _pages.Count)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each p In _pages
                    p.Dispose()
                Next
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
