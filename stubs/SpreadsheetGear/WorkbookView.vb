' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' The on-screen WorkbookView: an owner-drawn grid of the active sheet's computed values.

Imports System.Drawing
Imports System.Windows.Forms
Imports ClosedXML.Excel

Namespace SpreadsheetGear.Windows.Forms

    ''' <summary>
    ''' Provides a WinForms grid view and a formula bar over the wrapped workbooks. The view follows
    ''' one workbook set and handles its Released event, so the outermost lock release rechecks the
    ''' shown sheet and repaints, through BeginInvoke when off the UI thread. Painting tries the
    ''' set's lock for 20 ms and otherwise starts a 250 ms timer to repaint later. Under the lock it
    ''' lays out pixel bands of frozen, then scrolled, rows and columns, which drawing, hit-testing
    ''' and the cell editor share. Scroll positions are kept per sheet, and a formula bar with no
    ''' view links to the first WorkbookView under its parent.
    ''' </summary>
    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub ActiveTabChangedEventHandler(sender As Object, e As ActiveTabChangedEventArgs)

    ''' <summary>
    ''' In files importing SpreadsheetGear, "Windows.Forms.DialogResult.OK" resolves here; these
    ''' are the real System.Windows.Forms values.
    ''' </summary>
    Public NotInheritable Class DialogResult
        Private Sub New()
        End Sub
        Public Const None As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None
        Public Const OK As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK
        Public Const Cancel As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Public Const Abort As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Abort
        Public Const Retry As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Retry
        Public Const Ignore As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Public Const Yes As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Yes
        Public Const No As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.No
    End Class

    ''' <summary>
    ''' Shows the active sheet of a workbook: computed values with their formats, hidden rows and
    ''' columns, frozen panes, gridlines and headings as the sheet's window info says, sheet tabs,
    ''' internal hyperlinks, pie charts, cell selection and editing (typing, F2, double-click or the
    ''' FormulaBar), and printing through a PrintDocument.
    ''' </summary>
    Public Class WorkbookView
        Inherits UserControl

        Private _set As IWorkbookSet
        Private _book As IWorkbook
        Private _formulaBar As FormulaBar
        Private ReadOnly _vs As New VScrollBar()
        Private ReadOnly _hs As New HScrollBar()
        Private ReadOnly _editor As New TextBox()
        Private ReadOnly _retry As New Timer() With {.Interval = 250}
        Private ReadOnly _renderer As New SheetRenderer()
        Private ReadOnly _scroll As New Dictionary(Of IWorksheet, Point)
        Private ReadOnly _tabRects As New List(Of KeyValuePair(Of Rectangle, IWorksheet))
        Private _rowBands As New List(Of Band)
        Private _colBands As New List(Of Band)
        Private _shownSheet As IWorksheet
        Private _editRow, _editCol As Integer
        Private _dpi As Single = 96
        Private _tabsLaidOut As Boolean
        Private Const TabBarHeight As Integer = 22
        Private Const RowHeaderPts As Single = 30
        Private Const ColHeaderPts As Single = 14

        Public Event ActiveTabChanged As ActiveTabChangedEventHandler

        Public Sub New()
            DoubleBuffered = True
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = System.Drawing.Color.White
            _vs.Dock = DockStyle.Right
            _vs.Minimum = 0
            _hs.Minimum = 0
            _editor.Visible = False
            _editor.BorderStyle = BorderStyle.FixedSingle
            Controls.Add(_vs)
            Controls.Add(_hs)
            Controls.Add(_editor)
            AddHandler _vs.Scroll, Sub() ScrollTo(_vs.Value, -1)
            AddHandler _hs.Scroll, Sub() ScrollTo(-1, _hs.Value)
            AddHandler _editor.KeyDown, AddressOf Editor_KeyDown
            AddHandler _editor.LostFocus, Sub() If _editor.Visible Then CommitEdit(_editor.Text)
            AddHandler _retry.Tick, Sub()
                                        _retry.Stop()
                                        Invalidate()
                                    End Sub
            ' As in SpreadsheetGear, a new view holds a workbook set with one empty workbook.
            ActiveWorkbook = Factory.GetWorkbookSet().Workbooks.Add()
        End Sub

        ''' <summary>Kept for the designer; the state string is not interpreted.</summary>
        Public Property WorkbookSetState As String

        Public Property ActiveWorkbookSet As IWorkbookSet
            Get
                Return _set
            End Get
            Set(value As IWorkbookSet)
                AttachSet(value)
                If value IsNot Nothing AndAlso value.Books.Count > 0 Then
                    If _book Is Nothing OrElse _book.WorkbookSet IsNot value Then ActiveWorkbook = value.Books(0)
                End If
                Invalidate()
            End Set
        End Property

        Public Property ActiveWorkbook As IWorkbook
            Get
                Return _book
            End Get
            Set(value As IWorkbook)
                _book = value
                AttachSet(If(value Is Nothing, Nothing, value.WorkbookSet))
                SheetShown()
                Invalidate()
            End Set
        End Property

        Public Property ActiveWorksheet As IWorksheet
            Get
                If _book Is Nothing Then Return Nothing
                Return _book.ActiveWorksheet
            End Get
            Set(value As IWorksheet)
                If value Is Nothing Then Return
                If value.Workbook IsNot _book Then
                    _book = value.Workbook
                    AttachSet(_book.WorkbookSet)
                End If
                value.Select()
                SheetShown()
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property ActiveSheet As ISheet
            Get
                Return ActiveWorksheet
            End Get
        End Property

        Public Property FormulaBar As FormulaBar
            Get
                Return _formulaBar
            End Get
            Set(value As FormulaBar)
                If _formulaBar IsNot Nothing Then _formulaBar.View = Nothing
                _formulaBar = value
                If value IsNot Nothing Then
                    value.View = Me
                    UpdateFormulaBar()
                End If
            End Set
        End Property

        Public Sub GetLock()
            If _set IsNot Nothing Then _set.GetLock()
        End Sub

        Public Sub ReleaseLock()
            If _set IsNot Nothing Then _set.ReleaseLock()
            If Not InvokeRequired Then Invalidate()
        End Sub

        Private Sub AttachSet(value As IWorkbookSet)
            If value Is _set Then Return
            If _set IsNot Nothing Then RemoveHandler _set.Released, AddressOf SetReleased
            _set = value
            If _set IsNot Nothing Then AddHandler _set.Released, AddressOf SetReleased
        End Sub

        Private Sub SetReleased(sender As Object, e As EventArgs)
            If Not IsHandleCreated OrElse IsDisposed Then Return
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf SheetShownAndInvalidate))
            Else
                SheetShownAndInvalidate()
            End If
        End Sub

        Private Sub SheetShownAndInvalidate()
            SheetShown()
            Invalidate()
        End Sub

        ''' <summary>Raises ActiveTabChanged when the sheet on show is another one than before.</summary>
        Private Sub SheetShown()
            Dim ws = ActiveWorksheet
            If ws Is _shownSheet Then Return
            If _shownSheet IsNot Nothing Then _scroll(_shownSheet) = New Point(_hs.Value, _vs.Value)
            _shownSheet = ws
            CancelEdit()
            Dim p As Point = Point.Empty
            If ws IsNot Nothing Then _scroll.TryGetValue(ws, p)
            _vs.Value = Math.Min(p.Y, _vs.Maximum)
            _hs.Value = Math.Min(p.X, _hs.Maximum)
            UpdateFormulaBar()
            If ws IsNot Nothing Then RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs())
        End Sub

#Region "Layout and painting"
        Private ReadOnly Property TabsShown As Boolean
            Get
                Return _book IsNot Nothing AndAlso _book.WindowInfo.DisplayWorkbookTabs
            End Get
        End Property

        Private ReadOnly Property GridRect As Rectangle
            Get
                Dim bottom As Integer = If(TabsShown, TabBarHeight, _hs.Height)
                Return New Rectangle(0, 0, Math.Max(1, ClientSize.Width - _vs.Width), Math.Max(1, ClientSize.Height - bottom))
            End Get
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            _tabsLaidOut = TabsShown
            _vs.Height = GridRect.Height
            _vs.Top = 0
            _vs.Left = ClientSize.Width - _vs.Width
            _vs.Dock = DockStyle.None
            If TabsShown Then
                _hs.SetBounds(ClientSize.Width \ 2, ClientSize.Height - TabBarHeight + (TabBarHeight - _hs.Height) \ 2, ClientSize.Width \ 2 - _vs.Width, _hs.Height)
            Else
                _hs.SetBounds(0, ClientSize.Height - _hs.Height, ClientSize.Width - _vs.Width, _hs.Height)
            End If
        End Sub

        ''' <summary>Pixels per point.</summary>
        Private ReadOnly Property K As Single
            Get
                Return _dpi / 72.0F
            End Get
        End Property

        ''' <summary>Places the frozen rows (or columns), then the scrolled ones, until the limit; in pixels.</summary>
        Private Function Bands(ws As IWorksheet, start As Single, frozen As Integer, first As Integer, limit As Single, rows As Boolean) As List(Of Band)
            Dim list As New List(Of Band)
            Dim pos As Single = start
            Dim max As Integer = If(rows, IRange.MaxRow, IRange.MaxCol)
            For i As Integer = 0 To frozen - 1
                Dim size = K * If(rows, SheetRenderer.RowPoints(ws, i), SheetRenderer.ColumnPoints(ws, i))
                If size > 0 Then list.Add(New Band(i, pos, size)) : pos += size
            Next
            Dim n As Integer = Math.Max(first, frozen)
            While pos < limit AndAlso n <= max
                Dim size = K * If(rows, SheetRenderer.RowPoints(ws, n), SheetRenderer.ColumnPoints(ws, n))
                If size > 0 Then list.Add(New Band(n, pos, size)) : pos += size
                n += 1
            End While
            Return list
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.Clear(System.Drawing.Color.White)
            _dpi = g.DpiX
            Dim ws = ActiveWorksheet
            If ws Is Nothing OrElse _set Is Nothing Then Return
            If Not _set.TryLock(20) Then
                _retry.Start()
                Return
            End If
            Try
                SheetShown()
                If TabsShown <> _tabsLaidOut Then
                    _tabsLaidOut = TabsShown
                    PerformLayout()
                End If
                UpdateScrollRanges(ws)
                Dim grid = GridRect
                Dim headings As Boolean = ws.WindowInfo.DisplayHeadings
                Dim x0 As Single = If(headings, RowHeaderPts * K, 0), y0 As Single = If(headings, ColHeaderPts * K, 0)
                Dim wi = ws.WindowInfo
                _rowBands = Bands(ws, y0, wi.FrozenRows, _vs.Value, grid.Height, True)
                _colBands = Bands(ws, x0, wi.FrozenColumns, _hs.Value, grid.Width, False)
                g.SetClip(grid)
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                ' Charts are placed in sheet points; shift them by the scrolled-away part.
                Dim firstCol = Math.Max(_hs.Value, wi.FrozenColumns), firstRow = Math.Max(_vs.Value, wi.FrozenRows)
                Dim offset As New PointF(x0 + K * CSng(wi.ColumnToPoints(wi.FrozenColumns) - wi.ColumnToPoints(firstCol)),
                                         y0 + K * CSng(wi.RowToPoints(wi.FrozenRows) - wi.RowToPoints(firstRow)))
                _renderer.Draw(g, ws, _rowBands, _colBands, wi.DisplayGridlines, wi.DisplayZeros, K, offset)
                DrawSelection(g, ws)
                If headings Then DrawHeadings(g, ws, x0, y0)
                If wi.FreezePanes Then DrawFreezeLines(g, ws)
                g.ResetClip()
                If TabsShown Then DrawTabs(g)
            Catch ex As Exception
                g.ResetClip()
                g.DrawString(ex.Message, Font, Brushes.Red, 4, 4)
            Finally
                _set.Unlock()
            End Try
        End Sub

        Private Sub UpdateScrollRanges(ws As IWorksheet)
            Dim lastRow = ws.XL.LastRowUsed(XLCellsUsedOptions.Contents)
            Dim lastCol = ws.XL.LastColumnUsed(XLCellsUsedOptions.Contents)
            Dim maxR = Math.Max(If(lastRow Is Nothing, 0, lastRow.RowNumber()) + 50, 100)
            Dim maxC = Math.Max(If(lastCol Is Nothing, 0, lastCol.ColumnNumber()) + 10, 26)
            If _vs.Maximum <> maxR Then _vs.Maximum = maxR
            If _hs.Maximum <> maxC Then _hs.Maximum = maxC
            _vs.LargeChange = 10
            _hs.LargeChange = 3
        End Sub

        Private Sub DrawHeadings(g As Graphics, ws As IWorksheet, x0 As Single, y0 As Single)
            Dim fnt = _renderer.GetFont(ws.Workbook.XL.Style.Font)
            Dim sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim hdr As New SolidBrush(System.Drawing.Color.FromArgb(240, 240, 240))
            Dim act As New SolidBrush(System.Drawing.Color.FromArgb(211, 222, 236))
            Dim right As Single = If(_colBands.Count = 0, x0, _colBands.Last().Pos + _colBands.Last().Size)
            Dim bottom As Single = If(_rowBands.Count = 0, y0, _rowBands.Last().Pos + _rowBands.Last().Size)
            g.FillRectangle(hdr, 0, 0, right, y0)
            g.FillRectangle(hdr, 0, 0, x0, bottom)
            For Each cb In _colBands
                If cb.Index = ws.ActiveColumn Then g.FillRectangle(act, cb.Pos, 0, cb.Size, y0)
                g.DrawRectangle(Pens.Silver, cb.Pos, 0, cb.Size, y0)
                g.DrawString(IRange.ColumnLetters(cb.Index), fnt, Brushes.Black, New RectangleF(cb.Pos, 0, cb.Size, y0), sf)
            Next
            For Each rb In _rowBands
                If rb.Index = ws.ActiveRow Then g.FillRectangle(act, 0, rb.Pos, x0, rb.Size)
                g.DrawRectangle(Pens.Silver, 0, rb.Pos, x0, rb.Size)
                g.DrawString((rb.Index + 1).ToString(), fnt, Brushes.Black, New RectangleF(0, rb.Pos, x0, rb.Size), sf)
            Next
            hdr.Dispose() : act.Dispose()
        End Sub

        Private Sub DrawFreezeLines(g As Graphics, ws As IWorksheet)
            Dim wi = ws.WindowInfo
            Dim fr = _rowBands.Where(Function(b) b.Index < wi.FrozenRows).ToList()
            Dim fc = _colBands.Where(Function(b) b.Index < wi.FrozenColumns).ToList()
            If fr.Count > 0 Then
                Dim y = fr.Last().Pos + fr.Last().Size
                g.DrawLine(Pens.Gray, 0, y, GridRect.Width, y)
            End If
            If fc.Count > 0 Then
                Dim x = fc.Last().Pos + fc.Last().Size
                g.DrawLine(Pens.Gray, x, 0, x, GridRect.Height)
            End If
        End Sub

        Private Sub DrawSelection(g As Graphics, ws As IWorksheet)
            Dim r = CellBounds(ws.ActiveRow, ws.ActiveColumn)
            If Not r.HasValue Then Return
            Using p As New Pen(System.Drawing.Color.FromArgb(33, 115, 70), 2)
                g.DrawRectangle(p, r.Value.X, r.Value.Y, r.Value.Width, r.Value.Height)
            End Using
        End Sub

        ''' <summary>Where a cell is drawn, in pixels; Nothing when it is scrolled out of view.</summary>
        Private Function CellBounds(row As Integer, col As Integer) As RectangleF?
            Dim rb = _rowBands.FindIndex(Function(b) b.Index = row)
            Dim cb = _colBands.FindIndex(Function(b) b.Index = col)
            If rb < 0 OrElse cb < 0 Then Return Nothing
            Return New RectangleF(_colBands(cb).Pos, _rowBands(rb).Pos, _colBands(cb).Size, _rowBands(rb).Size)
        End Function

        Private Sub DrawTabs(g As Graphics)
            _tabRects.Clear()
            Dim top As Integer = ClientSize.Height - TabBarHeight
            g.FillRectangle(SystemBrushes.Control, 0, top, ClientSize.Width, TabBarHeight)
            Dim x As Integer = 6
            Dim active = ActiveWorksheet
            Using bold As New Font(Font, FontStyle.Bold)
                For Each s In _book.OrderedSheets()
                    Dim f = If(s Is active, bold, Font)
                    Dim w = CInt(g.MeasureString(s.Name, f).Width) + 16
                    Dim r As New Rectangle(x, top, w, TabBarHeight - 3)
                    g.FillRectangle(If(s Is active, Brushes.White, SystemBrushes.ControlLight), r)
                    g.DrawRectangle(SystemPens.ControlDark, r)
                    TextRenderer.DrawText(g, s.Name, f, r, System.Drawing.Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                    _tabRects.Add(New KeyValuePair(Of Rectangle, IWorksheet)(r, s))
                    x += w + 2
                    If x > ClientSize.Width \ 2 Then Exit For
                Next
            End Using
        End Sub
#End Region

#Region "Mouse, keys and editing"
        Private Function HitCell(p As Point, ByRef row As Integer, ByRef col As Integer) As Boolean
            Dim x As Single = p.X, y As Single = p.Y
            Dim ri = _rowBands.FindIndex(Function(b) y >= b.Pos AndAlso y < b.Pos + b.Size)
            Dim ci = _colBands.FindIndex(Function(b) x >= b.Pos AndAlso x < b.Pos + b.Size)
            If ri < 0 OrElse ci < 0 Then Return False
            row = _rowBands(ri).Index
            col = _colBands(ci).Index
            Return True
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If _editor.Visible Then CommitEdit(_editor.Text)
            For Each kv In _tabRects
                If kv.Key.Contains(e.Location) Then
                    ActiveWorksheet = kv.Value
                    Return
                End If
            Next
            Dim ws = ActiveWorksheet
            If ws Is Nothing OrElse Not GridRect.Contains(e.Location) Then Return
            Dim r, c As Integer
            If Not HitCell(e.Location, r, c) Then Return
            ' A merged area selects its top-left cell.
            Dim xc = ws.XL.Cell(r + 1, c + 1)
            If xc.IsMerged() Then
                Dim m = xc.MergedRange()
                r = m.RangeAddress.FirstAddress.RowNumber - 1
                c = m.RangeAddress.FirstAddress.ColumnNumber - 1
                xc = ws.XL.Cell(r + 1, c + 1)
            End If
            ws.ActiveRow = r
            ws.ActiveColumn = c
            UpdateFormulaBar()
            Invalidate()
            If e.Button = MouseButtons.Left AndAlso xc.HasHyperlink Then FollowLink(xc.GetHyperlink())
        End Sub

        ''' <summary>Goes to an internal link's sheet and cell, such as 'TOC'!$A$1.</summary>
        Private Sub FollowLink(link As ClosedXML.Excel.XLHyperlink)
            Dim target As String = link.InternalAddress
            If String.IsNullOrEmpty(target) Then
                If link.IsExternal AndAlso link.ExternalAddress IsNot Nothing Then
                    Try
                        Diagnostics.Process.Start(link.ExternalAddress.ToString())
                    Catch
                    End Try
                End If
                Return
            End If
            Dim sheetName As String = Nothing, cellPart As String = target
            Dim bang = target.LastIndexOf("!"c)
            If bang >= 0 Then
                sheetName = target.Substring(0, bang).Trim("'"c).Replace("''", "'")
                cellPart = target.Substring(bang + 1)
            End If
            Dim ws = If(sheetName Is Nothing, ActiveWorksheet, _book.FindSheet(sheetName))
            If ws Is Nothing Then Return
            Try
                Dim cell = ws.Cells(cellPart)
                ws.ActiveRow = cell.Row
                ws.ActiveColumn = cell.Column
                _scroll(ws) = New Point(Math.Max(0, cell.Column - 1), Math.Max(0, cell.Row - 2))
            Catch
            End Try
            ActiveWorksheet = ws
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If GridRect.Contains(e.Location) Then BeginEdit(Nothing)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollTo(Math.Max(0, _vs.Value - Math.Sign(e.Delta) * 3), -1)
        End Sub

        Private Sub ScrollTo(row As Integer, col As Integer)
            If row >= 0 Then _vs.Value = Math.Min(row, _vs.Maximum)
            If col >= 0 Then _hs.Value = Math.Min(col, _hs.Maximum)
            CancelEdit()
            Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Enter : Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Dim ws = ActiveWorksheet
            If ws Is Nothing Then Return
            Select Case e.KeyCode
                Case Keys.Up : MoveActive(-1, 0)
                Case Keys.Down, Keys.Enter : MoveActive(1, 0)
                Case Keys.Left : MoveActive(0, -1)
                Case Keys.Right, Keys.Tab : MoveActive(0, If(e.Shift, -1, 1))
                Case Keys.PageDown : MoveActive(20, 0)
                Case Keys.PageUp : MoveActive(-20, 0)
                Case Keys.F2 : BeginEdit(Nothing)
                Case Keys.Delete
                    If Not _editor.Visible Then CommitEdit("")
                Case Else : Return
            End Select
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not Char.IsControl(e.KeyChar) AndAlso Not _editor.Visible Then
                BeginEdit(e.KeyChar.ToString())
                e.Handled = True
            End If
        End Sub

        Private Sub MoveActive(dr As Integer, dc As Integer)
            Dim ws = ActiveWorksheet
            Dim r = ws.ActiveRow, c = ws.ActiveColumn
            Do
                r = Math.Max(0, Math.Min(IRange.MaxRow, r + Math.Sign(dr) * If(dr = 0, 0, 1)))
                c = Math.Max(0, Math.Min(IRange.MaxCol, c + Math.Sign(dc)))
                If dr <> 0 Then dr -= Math.Sign(dr)
                If dc <> 0 Then dc -= Math.Sign(dc)
                ' Skip hidden rows and columns.
                While r < IRange.MaxRow AndAlso SheetRenderer.RowPoints(ws, r) = 0 : r += 1 : End While
                While c < IRange.MaxCol AndAlso SheetRenderer.ColumnPoints(ws, c) = 0 : c += 1 : End While
            Loop While dr <> 0 OrElse dc <> 0
            ws.ActiveRow = r
            ws.ActiveColumn = c
            ' Keep the active cell in view.
            Dim wi = ws.WindowInfo
            If r >= wi.FrozenRows Then
                If r < _vs.Value Then _vs.Value = r
                If _rowBands.Count > 2 AndAlso r > _rowBands.Last().Index - 1 Then _vs.Value = Math.Min(_vs.Maximum, _vs.Value + (r - _rowBands.Last().Index + 1))
            End If
            If c >= wi.FrozenColumns Then
                If c < _hs.Value Then _hs.Value = c
                If _colBands.Count > 2 AndAlso c > _colBands.Last().Index - 1 Then _hs.Value = Math.Min(_hs.Maximum, _hs.Value + (c - _colBands.Last().Index + 1))
            End If
            UpdateFormulaBar()
            Invalidate()
        End Sub

        Private Sub BeginEdit(initial As String)
            Dim ws = ActiveWorksheet
            If ws Is Nothing Then Return
            Dim b = CellBounds(ws.ActiveRow, ws.ActiveColumn)
            If Not b.HasValue Then Return
            _editRow = ws.ActiveRow
            _editCol = ws.ActiveColumn
            _editor.SetBounds(CInt(b.Value.X), CInt(b.Value.Y), Math.Max(60, CInt(b.Value.Width)), Math.Max(18, CInt(b.Value.Height)))
            _editor.Text = If(initial, ws.Cells(_editRow, _editCol).Formula)
            _editor.Visible = True
            _editor.Focus()
            _editor.SelectionStart = _editor.Text.Length
        End Sub

        Private Sub CancelEdit()
            If _editor.Visible Then
                _editor.Visible = False
                Focus()
            End If
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                CommitEdit(_editor.Text)
                MoveActive(If(e.KeyCode = Keys.Enter, 1, 0), If(e.KeyCode = Keys.Tab, 1, 0))
                e.Handled = True
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.Escape Then
                CancelEdit()
                e.Handled = True
            End If
        End Sub

        ''' <summary>Writes an entry into the active cell (as typed: formula, number or text); dependants recompute.</summary>
        Friend Sub CommitEdit(text As String)
            Dim ws = ActiveWorksheet
            If ws Is Nothing Then Return
            Dim r = If(_editor.Visible, _editRow, ws.ActiveRow), c = If(_editor.Visible, _editCol, ws.ActiveColumn)
            _editor.Visible = False
            If _set IsNot Nothing Then _set.GetLock()
            Try
                ws.Cells(r, c).Formula = text
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Entry", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If _set IsNot Nothing Then _set.ReleaseLock()
            End Try
            UpdateFormulaBar()
            Invalidate()
        End Sub

        Friend Sub UpdateFormulaBar()
            If _formulaBar Is Nothing Then Return
            Dim ws = ActiveWorksheet
            If ws Is Nothing Then
                _formulaBar.ShowCell("", "")
            Else
                Dim cell = ws.Cells(ws.ActiveRow, ws.ActiveColumn)
                _formulaBar.ShowCell(cell.Address.Replace("$", ""), cell.Formula)
            End If
        End Sub
#End Region

#Region "Printing"
        Public Sub PrintPreview()
            Dim doc = MakeDocument()
            If doc Is Nothing Then Return
            If Not PrinterInstalled() Then
                Using f As New PagePreviewForm(doc.DocumentName, doc.RenderPages())
                    f.ShowDialog(FindForm())
                End Using
                Return
            End If
            Using dlg As New PrintPreviewDialog()
                dlg.Document = doc
                dlg.Width = 900
                dlg.Height = 700
                dlg.ShowDialog(FindForm())
            End Using
        End Sub

        Public Sub Print(showDialog As Boolean)
            Dim doc = MakeDocument()
            If doc Is Nothing Then Return
            If Not PrinterInstalled() Then
                MessageBox.Show(FindForm(), "No printer is installed.", "Print", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If showDialog Then
                Using dlg As New PrintDialog()
                    dlg.Document = doc
                    dlg.UseEXDialog = True
                    If dlg.ShowDialog(FindForm()) <> System.Windows.Forms.DialogResult.OK Then Return
                End Using
            End If
            doc.Print()
        End Sub

        Private Shared Function PrinterInstalled() As Boolean
            Try
                Return System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0
            Catch
                Return False
            End Try
        End Function

        Friend Function MakeDocument() As SheetPrintDocument
            Dim ws = ActiveWorksheet
            If ws Is Nothing Then Return Nothing
            Return New SheetPrintDocument(ws, New SheetRenderer())
        End Function
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                AttachSet(Nothing)
                _retry.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Shows the active cell's address and formula; Enter writes the text into the cell.</summary>
    Public Class FormulaBar
        Inherits UserControl

        Private ReadOnly _address As New Label()
        Private ReadOnly _text As New TextBox()
        Private _view As WorkbookView

        Public Sub New()
            Height = 22
            _address.Dock = DockStyle.Left
            _address.Width = 70
            _address.TextAlign = ContentAlignment.MiddleCenter
            _address.BorderStyle = BorderStyle.FixedSingle
            _text.Dock = DockStyle.Fill
            Controls.Add(_text)
            Controls.Add(_address)
            AddHandler _text.KeyDown, AddressOf Text_KeyDown
        End Sub

        Friend Property View As WorkbookView
            Get
                Return _view
            End Get
            Set(value As WorkbookView)
                _view = value
            End Set
        End Property

        Friend Sub ShowCell(address As String, formula As String)
            _address.Text = address
            _text.Text = formula
        End Sub

        Private Sub Text_KeyDown(sender As Object, e As KeyEventArgs)
            FindView()
            If _view Is Nothing Then Return
            If e.KeyCode = Keys.Enter Then
                _view.CommitEdit(_text.Text)
                _view.Focus()
                e.Handled = True
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.Escape Then
                _view.UpdateFormulaBar()
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then FindView()
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            FindView()
        End Sub

        ''' <summary>Without an explicit link, the bar serves the first WorkbookView beside it.</summary>
        Private Sub FindView()
            If _view IsNot Nothing OrElse Parent Is Nothing Then Return
            Dim found = Search(Parent)
            If found IsNot Nothing AndAlso found.FormulaBar Is Nothing Then found.FormulaBar = Me
        End Sub

        Private Shared Function Search(c As Control) As WorkbookView
            For Each child As Control In c.Controls
                Dim v = TryCast(child, WorkbookView)
                If v IsNot Nothing Then Return v
                v = Search(child)
                If v IsNot Nothing Then Return v
            Next
            Return Nothing
        End Function
    End Class

End Namespace
