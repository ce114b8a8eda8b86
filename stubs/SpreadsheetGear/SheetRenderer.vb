' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Draws a block of a sheet's cells (computed values with their formats, fills, fonts, borders,
' merges, text overflow and pie charts). Positions are given in device units; K is the number of
' device units per point. No page unit or transform is used, because libgdiplus (Mono) places
' text wrongly under a page unit other than the pixel. Used by the WorkbookView and by printing.

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ClosedXML.Excel

Namespace SpreadsheetGear.Windows.Forms

    ''' <summary>A row or column placed on the drawing: its index, start and size in points.</summary>
    Friend Structure Band
        Public Index As Integer
        Public Pos As Single
        Public Size As Single
        Public Sub New(index As Integer, pos As Single, size As Single)
            Me.Index = index : Me.Pos = pos : Me.Size = size
        End Sub
    End Structure

    Friend NotInheritable Class SheetRenderer
        Private ReadOnly _fonts As New Dictionary(Of String, Font)
        Private Shared ReadOnly GridPen As New Pen(System.Drawing.Color.FromArgb(218, 220, 224), 1)
        ''' <summary>Device units (pixels) per point.</summary>
        Public K As Single = 96.0F / 72.0F
        Private Shared ReadOnly PieColors As System.Drawing.Color() = {
            System.Drawing.Color.FromArgb(79, 129, 189), System.Drawing.Color.FromArgb(192, 80, 77), System.Drawing.Color.FromArgb(155, 187, 89),
            System.Drawing.Color.FromArgb(128, 100, 162), System.Drawing.Color.FromArgb(75, 172, 198), System.Drawing.Color.FromArgb(247, 150, 70)}

        Public Shared Function ColumnPoints(ws As IWorksheet, c As Integer) As Single
            Return CSng(IRange.ColumnWidthPoints(ws, c))
        End Function

        Public Shared Function RowPoints(ws As IWorksheet, r As Integer) As Single
            Return CSng(IRange.RowHeightPoints(ws, r))
        End Function

        Public Function GetFont(f As IXLFont) As Font
            Dim style As FontStyle = FontStyle.Regular
            If f.Bold Then style = style Or FontStyle.Bold
            If f.Italic Then style = style Or FontStyle.Italic
            If f.Underline <> XLFontUnderlineValues.None Then style = style Or FontStyle.Underline
            If f.Strikethrough Then style = style Or FontStyle.Strikeout
            Dim size As Single = CSng(If(f.FontSize > 0, f.FontSize, 10)) * K
            Dim key As String = f.FontName & "|" & size & "|" & CInt(style)
            Dim fnt As Font = Nothing
            If Not _fonts.TryGetValue(key, fnt) Then
                Try
                    fnt = New Font(f.FontName, size, style, GraphicsUnit.Pixel)
                Catch
                    fnt = New Font(FontFamily.GenericSansSerif, size, style, GraphicsUnit.Pixel)
                End Try
                _fonts(key) = fnt
            End If
            Return fnt
        End Function

        Public Shared Function ToColor(c As XLColor, wb As XLWorkbook, fallback As System.Drawing.Color) As System.Drawing.Color
            Try
                If c Is Nothing Then Return fallback
                Select Case c.ColorType
                    Case XLColorType.Color : Return c.Color
                    Case XLColorType.Indexed
                        If c.Indexed = 64 OrElse c.Indexed = 65 Then Return fallback
                        Return c.Color
                    Case XLColorType.Theme : Return wb.Theme.ResolveThemeColor(c.ThemeColor).Color
                End Select
            Catch
            End Try
            Return fallback
        End Function

        ''' <summary>Draws the cells at the given rows and columns, then the sheet's charts.</summary>
        Public Sub Draw(g As Graphics, ws As IWorksheet, rows As List(Of Band), cols As List(Of Band),
                        showGrid As Boolean, showZeros As Boolean, scale As Single, Optional chartOffset As PointF? = Nothing)
            K = scale
            If rows.Count = 0 OrElse cols.Count = 0 Then Return
            Dim xs = ws.XL
            Dim wb = ws.Workbook.XL
            Dim nr = rows.Count, nc = cols.Count
            Dim cells(nr - 1, nc - 1) As IXLCell
            Dim texts(nr - 1, nc - 1) As String
            Dim isNum(nr - 1, nc - 1) As Boolean
            Dim rowIndex As New Dictionary(Of Integer, Integer)
            Dim colIndex As New Dictionary(Of Integer, Integer)
            For i As Integer = 0 To nr - 1 : rowIndex(rows(i).Index) = i : Next
            For j As Integer = 0 To nc - 1 : colIndex(cols(j).Index) = j : Next
            For i As Integer = 0 To nr - 1
                For j As Integer = 0 To nc - 1
                    Dim c = xs.Cell(rows(i).Index + 1, cols(j).Index + 1)
                    cells(i, j) = c
                    Dim v As XLCellValue
                    Try
                        v = IRange.Computed(c)
                    Catch
                        v = XLError.IncompatibleValue
                    End Try
                    If v.IsBlank Then
                        texts(i, j) = ""
                    ElseIf v.IsNumber AndAlso v.GetNumber() = 0 AndAlso Not showZeros Then
                        texts(i, j) = ""
                    Else
                        texts(i, j) = IRange.CellText(c)
                        isNum(i, j) = v.IsNumber OrElse v.IsDateTime OrElse v.IsTimeSpan
                    End If
                Next
            Next
            ' Merged areas that touch the block, in block coordinates.
            Dim merges As New List(Of Rectangle)
            Dim inMerge(nr - 1, nc - 1) As Boolean
            For Each m In xs.MergedRanges
                Dim a = m.RangeAddress
                Dim mi1 As Integer = -1, mi2 As Integer = -1, mj1 As Integer = -1, mj2 As Integer = -1
                For i As Integer = 0 To nr - 1
                    Dim r = rows(i).Index + 1
                    If r >= a.FirstAddress.RowNumber AndAlso r <= a.LastAddress.RowNumber Then
                        If mi1 < 0 Then mi1 = i
                        mi2 = i
                    End If
                Next
                For j As Integer = 0 To nc - 1
                    Dim c = cols(j).Index + 1
                    If c >= a.FirstAddress.ColumnNumber AndAlso c <= a.LastAddress.ColumnNumber Then
                        If mj1 < 0 Then mj1 = j
                        mj2 = j
                    End If
                Next
                If mi1 < 0 OrElse mj1 < 0 Then Continue For
                merges.Add(New Rectangle(mj1, mi1, mj2 - mj1 + 1, mi2 - mi1 + 1))
                For i As Integer = mi1 To mi2
                    For j As Integer = mj1 To mj2
                        inMerge(i, j) = True
                    Next
                Next
                ' The merged area shows the top-left cell's text and format.
                Dim tl = xs.Cell(a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber)
                cells(mi1, mj1) = tl
                Dim tv = tl.Value
                texts(mi1, mj1) = If(tv.IsBlank, "", IRange.CellText(tl))
                isNum(mi1, mj1) = tv.IsNumber
            Next
            Dim blockRect As New RectangleF(cols(0).Pos, rows(0).Pos, cols(nc - 1).Pos + cols(nc - 1).Size - cols(0).Pos, rows(nr - 1).Pos + rows(nr - 1).Size - rows(0).Pos)

            ' 1. fills
            For i As Integer = 0 To nr - 1
                For j As Integer = 0 To nc - 1
                    Dim fill = cells(i, j).Style.Fill
                    If fill.PatternType = XLFillPatternValues.None Then Continue For
                    Dim col = ToColor(If(fill.PatternType = XLFillPatternValues.Solid, fill.BackgroundColor, fill.PatternColor), wb, System.Drawing.Color.Empty)
                    If col.IsEmpty OrElse col.A = 0 Then Continue For
                    Using b As New SolidBrush(col)
                        g.FillRectangle(b, CellRect(rows, cols, i, j, merges))
                    End Using
                Next
            Next
            ' 2. gridlines
            If showGrid Then
                For Each rb In rows
                    g.DrawLine(GridPen, blockRect.Left, rb.Pos + rb.Size, blockRect.Right, rb.Pos + rb.Size)
                Next
                For Each cb In cols
                    g.DrawLine(GridPen, cb.Pos + cb.Size, blockRect.Top, cb.Pos + cb.Size, blockRect.Bottom)
                Next
                ' Merged areas hide the inner gridlines.
                For Each m In merges
                    Dim r = MergeRect(rows, cols, m)
                    r.Inflate(-1, -1)
                    Dim fillCol = System.Drawing.Color.White
                    Dim fill = cells(m.Top, m.Left).Style.Fill
                    If fill.PatternType <> XLFillPatternValues.None Then fillCol = ToColor(fill.BackgroundColor, wb, System.Drawing.Color.White)
                    Using b As New SolidBrush(fillCol)
                        g.FillRectangle(b, r)
                    End Using
                Next
            End If
            ' 3. text
            For i As Integer = 0 To nr - 1
                For j As Integer = 0 To nc - 1
                    Dim t = texts(i, j)
                    If String.IsNullOrEmpty(t) Then Continue For
                    Dim mergeHere As Rectangle? = Nothing
                    If inMerge(i, j) Then
                        For Each m In merges
                            If m.Left = j AndAlso m.Top = i Then mergeHere = m
                        Next
                        If Not mergeHere.HasValue Then Continue For
                    End If
                    Dim rect As RectangleF = If(mergeHere.HasValue, MergeRect(rows, cols, mergeHere.Value), CellRect(rows, cols, i, j, Nothing))
                    DrawText(g, ws, cells(i, j), t, isNum(i, j), rect, rows, cols, i, j, texts, inMerge, mergeHere.HasValue)
                Next
            Next
            ' 4. borders
            For i As Integer = 0 To nr - 1
                For j As Integer = 0 To nc - 1
                    Dim b = cells(i, j).Style.Border
                    Dim r = CellRect(rows, cols, i, j, Nothing)
                    DrawBorder(g, wb, b.TopBorder, b.TopBorderColor, r.Left, r.Top, r.Right, r.Top, True)
                    DrawBorder(g, wb, b.BottomBorder, b.BottomBorderColor, r.Left, r.Bottom, r.Right, r.Bottom, True)
                    DrawBorder(g, wb, b.LeftBorder, b.LeftBorderColor, r.Left, r.Top, r.Left, r.Bottom, False)
                    DrawBorder(g, wb, b.RightBorder, b.RightBorderColor, r.Right, r.Top, r.Right, r.Bottom, False)
                Next
            Next
            ' 5. charts
            If chartOffset.HasValue Then
                ' Each shape is drawn as a pie of its chart's first series, whatever the chart's
                ' type, unlike SpreadsheetGear's WorkbookView, which also draws the other chart
                ' types.
                For Each shape In ws.Shapes
                    DrawPie(g, ws, shape, New RectangleF(CSng(shape.Left) * K + chartOffset.Value.X, CSng(shape.Top) * K + chartOffset.Value.Y, CSng(shape.Width) * K, CSng(shape.Height) * K))
                Next
            End If
        End Sub

        Private Shared Function CellRect(rows As List(Of Band), cols As List(Of Band), i As Integer, j As Integer, merges As List(Of Rectangle)) As RectangleF
            If merges IsNot Nothing Then
                For Each m In merges
                    If m.Contains(j, i) Then Return MergeRect(rows, cols, m)
                Next
            End If
            Return New RectangleF(cols(j).Pos, rows(i).Pos, cols(j).Size, rows(i).Size)
        End Function

        Private Shared Function MergeRect(rows As List(Of Band), cols As List(Of Band), m As Rectangle) As RectangleF
            Dim l = cols(m.Left).Pos, t = rows(m.Top).Pos
            Dim r = cols(m.Right - 1).Pos + cols(m.Right - 1).Size
            Dim b = rows(m.Bottom - 1).Pos + rows(m.Bottom - 1).Size
            Return New RectangleF(l, t, r - l, b - t)
        End Function

        Private Sub DrawText(g As Graphics, ws As IWorksheet, cell As IXLCell, text As String, numeric As Boolean, rect As RectangleF,
                             rows As List(Of Band), cols As List(Of Band), i As Integer, j As Integer,
                             texts As String(,), inMerge As Boolean(,), merged As Boolean)
            Dim st = cell.Style
            Dim fnt = GetFont(st.Font)
            Dim h = st.Alignment.Horizontal
            Dim wrap As Boolean = st.Alignment.WrapText
            Dim fmt As New StringFormat(StringFormatFlags.NoClip)
            If Not wrap Then fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.NoWrap
            fmt.Trimming = StringTrimming.None
            Select Case h
                Case XLAlignmentHorizontalValues.Center, XLAlignmentHorizontalValues.CenterContinuous : fmt.Alignment = StringAlignment.Center
                Case XLAlignmentHorizontalValues.Right : fmt.Alignment = StringAlignment.Far
                Case XLAlignmentHorizontalValues.Left, XLAlignmentHorizontalValues.Justify, XLAlignmentHorizontalValues.Fill : fmt.Alignment = StringAlignment.Near
                Case Else : fmt.Alignment = If(numeric, StringAlignment.Far, StringAlignment.Near)
            End Select
            Select Case st.Alignment.Vertical
                Case XLAlignmentVerticalValues.Top : fmt.LineAlignment = StringAlignment.Near
                Case XLAlignmentVerticalValues.Center, XLAlignmentVerticalValues.Justify, XLAlignmentVerticalValues.Distributed : fmt.LineAlignment = StringAlignment.Center
                Case Else : fmt.LineAlignment = StringAlignment.Far
            End Select
            If fmt.Alignment = StringAlignment.Near AndAlso st.Alignment.Indent > 0 Then
                rect = New RectangleF(rect.Left + st.Alignment.Indent * 9 * K, rect.Top, Math.Max(1, rect.Width - st.Alignment.Indent * 9 * K), rect.Height)
            End If
            Dim textRect As New RectangleF(rect.Left + 1.5F * K, rect.Top + 0.5F * K, Math.Max(1, rect.Width - 3 * K), Math.Max(1, rect.Height - K))
            Dim clip As RectangleF = rect
            If Not wrap AndAlso Not merged AndAlso Not numeric Then
                ' Text runs on over empty neighbours, as in Excel.
                If fmt.Alignment = StringAlignment.Near Then
                    Dim nx = j + 1
                    While nx < cols.Count AndAlso String.IsNullOrEmpty(texts(i, nx)) AndAlso Not inMerge(i, nx)
                        clip.Width = cols(nx).Pos + cols(nx).Size - clip.Left
                        nx += 1
                    End While
                    textRect.Width = clip.Width + 1000
                ElseIf fmt.Alignment = StringAlignment.Far Then
                    Dim px = j - 1
                    While px >= 0 AndAlso String.IsNullOrEmpty(texts(i, px)) AndAlso Not inMerge(i, px)
                        clip = New RectangleF(cols(px).Pos, clip.Top, clip.Right - cols(px).Pos, clip.Height)
                        px -= 1
                    End While
                End If
            ElseIf numeric AndAlso Not wrap Then
                Dim size = g.MeasureString(text, fnt)
                If size.Width > rect.Width + 2 Then text = New String("#"c, Math.Max(1, CInt(rect.Width / Math.Max(1, g.MeasureString("#", fnt).Width))))
            End If
            Dim color = ToColor(st.Font.FontColor, ws.Workbook.XL, System.Drawing.Color.Black)
            If cell.HasHyperlink AndAlso st.Font.FontColor.ColorType = XLColorType.Theme Then color = System.Drawing.Color.Blue
            Dim saved = g.Clip
            g.SetClip(clip, CombineMode.Intersect)
            Using b As New SolidBrush(color)
                g.DrawString(text, fnt, b, textRect, fmt)
            End Using
            g.Clip = saved
        End Sub

        Private Sub DrawBorder(g As Graphics, wb As XLWorkbook, style As XLBorderStyleValues, color As XLColor,
                                      x1 As Single, y1 As Single, x2 As Single, y2 As Single, horizontal As Boolean)
            If style = XLBorderStyleValues.None Then Return
            Dim col = ToColor(color, wb, System.Drawing.Color.Black)
            Select Case style
                Case XLBorderStyleValues.Double
                    Dim gap As Single = Math.Max(2, 1.5F * K)
                    Using p As New Pen(col, 1)
                        If horizontal Then
                            g.DrawLine(p, x1, y1 - gap, x2, y2 - gap)
                            g.DrawLine(p, x1, y1, x2, y2)
                        Else
                            g.DrawLine(p, x1 - gap, y1, x2 - gap, y2)
                            g.DrawLine(p, x1, y1, x2, y2)
                        End If
                    End Using
                Case Else
                    Dim w As Single = Math.Max(1, 0.75F * K)
                    If style = XLBorderStyleValues.Medium OrElse style = XLBorderStyleValues.MediumDashed OrElse style = XLBorderStyleValues.MediumDashDot Then w = 1.5F * K
                    If style = XLBorderStyleValues.Thick Then w = 2.25F * K
                    Using p As New Pen(col, w)
                        Select Case style
                            Case XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed : p.DashStyle = DashStyle.Dash
                            Case XLBorderStyleValues.Dotted, XLBorderStyleValues.Hair : p.DashStyle = DashStyle.Dot
                            Case XLBorderStyleValues.DashDot, XLBorderStyleValues.MediumDashDot, XLBorderStyleValues.SlantDashDot : p.DashStyle = DashStyle.DashDot
                            Case XLBorderStyleValues.DashDotDot, XLBorderStyleValues.MediumDashDotDot : p.DashStyle = DashStyle.DashDotDot
                        End Select
                        g.DrawLine(p, x1, y1, x2, y2)
                    End Using
            End Select
        End Sub

        ''' <summary>An (exploded) pie of the chart's first series, with data labels and a legend.</summary>
        Private Sub DrawPie(g As Graphics, ws As IWorksheet, shape As Shapes.IShape, area As RectangleF)
            Dim ch = shape.Chart
            Dim bg = ch.ChartArea.Format.Fill.BackColor
            Using b As New SolidBrush(If(bg.Assigned AndAlso bg.RGB.A > 0, CType(bg.RGB, System.Drawing.Color), System.Drawing.Color.White))
                g.FillRectangle(b, area)
            End Using
            If ch.ChartArea.Format.Line.Visible Then g.DrawRectangle(Pens.Gray, area.X, area.Y, area.Width, area.Height)
            If ch.SeriesCollection.Count = 0 Then Return
            Dim s = ch.SeriesCollection(0)
            Dim vals As New List(Of Double), labels As New List(Of String), valueTexts As New List(Of String)
            Dim cats = s.CategoryRange()
            For idx As Integer = 0 To s.ValuesRange.RowCount * s.ValuesRange.ColumnCount - 1
                Dim cell As IRange = If(s.ValuesRange.ColumnCount = 1, s.ValuesRange(idx, 0), s.ValuesRange(0, idx))
                Dim v = cell.Value
                vals.Add(If(v IsNot Nothing AndAlso IsNumeric(v), Math.Abs(CDbl(v)), 0))
                valueTexts.Add(cell.Text)
                Dim label As String = ""
                If cats IsNot Nothing Then label = If(cats.ColumnCount = 1, cats(idx, 0).Text, cats(0, idx).Text)
                labels.Add(label)
            Next
            Dim total = vals.Sum()
            If total <= 0 Then Return
            Dim fnt = GetFont(ws.XL.Style.Font)
            Dim legendWidth As Single = If(ch.HasLegend, Math.Min(area.Width * 0.4F, 160 * K), 0)
            Dim d As Single = Math.Min(area.Width - legendWidth, area.Height) * 0.7F
            Dim cx = area.X + (area.Width - legendWidth) / 2, cy = area.Y + area.Height / 2
            Dim explode As Single = d / 2 * s.Explosion / 100.0F
            Dim start As Single = -90
            For idx As Integer = 0 To vals.Count - 1
                Dim sweep = CSng(vals(idx) / total * 360)
                Dim mid = (start + sweep / 2) * Math.PI / 180
                Dim ox = CSng(Math.Cos(mid) * explode), oy = CSng(Math.Sin(mid) * explode)
                Dim p = s.Points.Peek(idx)
                Dim col = PieColors(idx Mod PieColors.Length)
                If p IsNot Nothing AndAlso p.Format.Fill.ForeColor.Assigned Then col = p.Format.Fill.ForeColor.RGB
                If sweep > 0 Then
                    Using b As New SolidBrush(col)
                        g.FillPie(b, cx - d / 2 + ox, cy - d / 2 + oy, d, d, start, sweep)
                    End Using
                    g.DrawPie(Pens.White, cx - d / 2 + ox, cy - d / 2 + oy, d, d, start, sweep)
                End If
                If s.HasDataLabels AndAlso (p Is Nothing OrElse p.HasDataLabel) Then
                    Dim parts As New List(Of String)
                    If s.DataLabels.ShowValue Then parts.Add(valueTexts(idx).Trim())
                    If s.DataLabels.ShowPercentage Then parts.Add((vals(idx) / total).ToString("0%"))
                    Dim lbl = String.Join(" ", parts)
                    Dim lx = CSng(cx + ox + Math.Cos(mid) * (d / 2 + 14 * K)), ly = CSng(cy + oy + Math.Sin(mid) * (d / 2 + 10 * K))
                    Dim sz = g.MeasureString(lbl, fnt)
                    g.DrawString(lbl, fnt, Brushes.Black, lx - sz.Width / 2, ly - sz.Height / 2)
                End If
                start += sweep
            Next
            If ch.HasLegend Then
                Dim ly As Single = area.Y + 10 * K
                For idx As Integer = 0 To vals.Count - 1
                    Dim p = s.Points.Peek(idx)
                    Dim col = PieColors(idx Mod PieColors.Length)
                    If p IsNot Nothing AndAlso p.Format.Fill.ForeColor.Assigned Then col = p.Format.Fill.ForeColor.RGB
                    Using b As New SolidBrush(col)
                        g.FillRectangle(b, area.Right - legendWidth + 4 * K, ly + 2 * K, 7 * K, 7 * K)
                    End Using
                    g.DrawString(labels(idx), fnt, Brushes.Black, area.Right - legendWidth + 14 * K, ly)
                    ly += fnt.GetHeight(g) + 2
                Next
            End If
        End Sub
    End Class

End Namespace
