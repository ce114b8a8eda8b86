' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Saving: .xlsx through ClosedXML, .csv and tab-delimited .txt from the active sheet's formatted
' text, and .xls (Excel8) by walking the ClosedXML model into an NPOI HSSF workbook.

Imports System.IO
Imports System.Text
Imports ClosedXML.Excel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace SpreadsheetGear

    Friend Module FileWriter

        Function FormatFromName(filename As String) As FileFormat
            Select Case Path.GetExtension(filename).ToLowerInvariant()
                Case ".xls" : Return FileFormat.Excel8
                Case ".csv" : Return FileFormat.CSV
                Case ".txt" : Return FileFormat.Text
                Case Else : Return FileFormat.OpenXMLWorkbook
            End Select
        End Function

        Sub Save(wb As IWorkbook, filename As String, format As FileFormat)
            Using fs As New FileStream(filename, FileMode.Create, FileAccess.Write)
                Save(wb, fs, format)
            End Using
        End Sub

        Sub Save(wb As IWorkbook, stream As Stream, format As FileFormat)
            Select Case format
                Case FileFormat.CSV : WriteDelimited(wb.ActiveWorksheet, stream, ","c)
                Case FileFormat.Text : WriteDelimited(wb.ActiveWorksheet, stream, ControlChars.Tab)
                Case FileFormat.Excel8 : WriteXls(wb, stream)
                Case Else : wb.XL.SaveAs(stream)
            End Select
        End Sub

        ''' <summary>One line per row of the used range, each cell's displayed text; quoted where needed.</summary>
        Private Sub WriteDelimited(ws As IWorksheet, stream As Stream, sep As Char)
            Dim used = ws.XL.RangeUsed()
            Using w As New StreamWriter(stream, New UTF8Encoding(False), 4096, True)
                If used Is Nothing Then Return
                Dim lastRow = used.RangeAddress.LastAddress.RowNumber
                Dim lastCol = used.RangeAddress.LastAddress.ColumnNumber
                For r As Integer = 1 To lastRow
                    Dim parts As New List(Of String)
                    For c As Integer = 1 To lastCol
                        Dim t As String = IRange.CellText(ws.XL.Cell(r, c))
                        If t.IndexOf(sep) >= 0 OrElse t.Contains("""") OrElse t.Contains(vbLf) OrElse t.Contains(vbCr) Then
                            t = """" & t.Replace("""", """""") & """"
                        End If
                        parts.Add(t)
                    Next
                    w.Write(String.Join(sep, parts))
                    w.Write(vbCrLf)
                Next
            End Using
        End Sub

#Region "Excel8 (.xls) through NPOI HSSF"
        Private Sub WriteXls(wb As IWorkbook, stream As Stream)
            Dim hw As New HSSFWorkbook()
            Dim styles As New Dictionary(Of String, ICellStyle)
            Dim fonts As New Dictionary(Of String, NPOI.SS.UserModel.IFont)
            Dim sheets = wb.OrderedSheets()
            For Each ws In sheets
                hw.CreateSheet(ws.Name)
            Next
            ' Names first, so formulas using them parse.
            For Each dn In wb.XL.DefinedNames
                AddXlsName(hw, dn.Name, dn.RefersTo, -1)
            Next
            For i As Integer = 0 To sheets.Count - 1
                For Each dn In sheets(i).XL.DefinedNames
                    AddXlsName(hw, dn.Name, dn.RefersTo, i)
                Next
            Next
            For i As Integer = 0 To sheets.Count - 1
                WriteXlsSheet(hw, CType(hw.GetSheetAt(i), HSSFSheet), sheets(i), styles, fonts)
            Next
            Dim active = wb.ActiveWorksheet
            If active IsNot Nothing Then
                hw.SetActiveSheet(active.Index)
                hw.SetSelectedTab(active.Index)
            End If
            hw.Write(stream, True)
        End Sub

        Private Sub AddXlsName(hw As HSSFWorkbook, name As String, refersTo As String, sheetIndex As Integer)
            Try
                Dim n = hw.CreateName()
                n.NameName = name
                If sheetIndex >= 0 Then n.SheetIndex = sheetIndex
                n.RefersToFormula = refersTo.TrimStart("="c)
            Catch
            End Try
        End Sub

        Private Sub WriteXlsSheet(hw As HSSFWorkbook, hs As HSSFSheet, ws As IWorksheet,
                                  styles As Dictionary(Of String, ICellStyle), fonts As Dictionary(Of String, NPOI.SS.UserModel.IFont))
            Dim xs = ws.XL
            hs.DisplayGridlines = xs.ShowGridLines
            hs.DisplayRowColHeadings = xs.ShowRowColHeaders
            hs.DisplayZeros = xs.ShowZeros
            hs.ForceFormulaRecalculation = True
            Dim used = xs.RangeUsed(XLCellsUsedOptions.All)
            Dim lastCol As Integer = If(used Is Nothing, 0, used.RangeAddress.LastAddress.ColumnNumber)
            For c As Integer = 1 To Math.Max(lastCol, 1)
                Dim col = xs.Column(c)
                hs.SetColumnWidth(c - 1, CInt(Math.Min(255, col.Width) * 256))
                If col.IsHidden Then hs.SetColumnHidden(c - 1, True)
            Next
            For Each cell In xs.CellsUsed(XLCellsUsedOptions.All)
                Dim r As Integer = cell.Address.RowNumber - 1
                Dim c As Integer = cell.Address.ColumnNumber - 1
                Dim hr = If(hs.GetRow(r), hs.CreateRow(r))
                Dim hc = hr.CreateCell(c)
                hc.CellStyle = XlsStyle(hw, cell.Style, styles, fonts)
                Dim v As XLCellValue
                Try
                    v = cell.Value
                Catch
                    v = Blank.Value
                End Try
                Dim wroteFormula As Boolean = False
                If cell.HasFormula Then
                    Try
                        ' A formula that NPOI cannot parse is not written as a formula: the cell
                        ' then gets its last computed value as a constant. SpreadsheetGear writes
                        ' the formula itself to the .xls.
                        hc.SetCellFormula(cell.FormulaA1)
                        wroteFormula = True
                    Catch
                    End Try
                End If
                If Not wroteFormula Then
                    Select Case v.Type
                        Case XLDataType.Number : hc.SetCellValue(v.GetNumber())
                        Case XLDataType.Text : hc.SetCellValue(v.GetText())
                        Case XLDataType.Boolean : hc.SetCellValue(v.GetBoolean())
                        Case XLDataType.DateTime, XLDataType.TimeSpan : hc.SetCellValue(v.GetUnifiedNumber())
                        ' Every constant error cell is written as #VALUE! in this stub, whatever
                        ' its own error (#DIV/0!, #N/A and so on). SpreadsheetGear keeps each
                        ' cell's own error.
                        Case XLDataType.Error : hc.SetCellErrorValue(FormulaError.VALUE.Code)
                    End Select
                End If
            Next
            For Each row In xs.RowsUsed(XLCellsUsedOptions.All)
                Dim hr = If(hs.GetRow(row.RowNumber() - 1), hs.CreateRow(row.RowNumber() - 1))
                If row.IsHidden Then hr.ZeroHeight = True
                If Math.Abs(row.Height - xs.RowHeight) > 0.01 Then hr.HeightInPoints = CSng(row.Height)
            Next
            For Each m In xs.MergedRanges
                Dim a = m.RangeAddress
                Try
                    hs.AddMergedRegion(New CellRangeAddress(a.FirstAddress.RowNumber - 1, a.LastAddress.RowNumber - 1,
                                                            a.FirstAddress.ColumnNumber - 1, a.LastAddress.ColumnNumber - 1))
                Catch
                End Try
            Next
            ' Page setup.
            Dim ps = xs.PageSetup
            hs.PrintSetup.Landscape = ps.PageOrientation = XLPageOrientation.Landscape
            hs.SetMargin(MarginType.LeftMargin, ps.Margins.Left)
            hs.SetMargin(MarginType.RightMargin, ps.Margins.Right)
            hs.SetMargin(MarginType.TopMargin, ps.Margins.Top)
            hs.SetMargin(MarginType.BottomMargin, ps.Margins.Bottom)
            For Each b In ps.RowBreaks
                hs.SetRowBreak(b - 1)
            Next
            Dim titles = ws.PageSetup.TitleRowArea
            If titles IsNot Nothing Then
                Try
                    hs.RepeatingRows = New CellRangeAddress(titles.R1, titles.R2, -1, -1)
                Catch
                End Try
            End If
            If ws.WindowInfo.FreezePanes Then
                hs.CreateFreezePane(ws.WindowInfo.FrozenColumns, ws.WindowInfo.FrozenRows)
            End If
        End Sub

        Private Function XlsStyle(hw As HSSFWorkbook, st As IXLStyle, styles As Dictionary(Of String, ICellStyle), fonts As Dictionary(Of String, NPOI.SS.UserModel.IFont)) As ICellStyle
            Dim fmt As String = st.NumberFormat.Format
            Dim fmtId As Integer = st.NumberFormat.NumberFormatId
            Dim fnt = st.Font
            Dim fontColor As Integer = If(fnt.FontColor.ColorType = XLColorType.Color, fnt.FontColor.Color.ToArgb(), 0)
            Dim fill As Integer = If(st.Fill.PatternType <> XLFillPatternValues.None AndAlso st.Fill.BackgroundColor.ColorType = XLColorType.Color,
                                     st.Fill.BackgroundColor.Color.ToArgb(), 0)
            Dim b = st.Border
            ' Only these settings reach the .xls: font name, size, bold, italic, underline and
            ' colour, the number format, horizontal and vertical alignment, wrapping, the four
            ' edge border line styles and a solid fill. Border colours, diagonal borders, indent,
            ' rotation and strikethrough are dropped, where SpreadsheetGear keeps them.
            Dim fontKey As String = String.Join("|", fnt.FontName, fnt.FontSize, fnt.Bold, fnt.Italic, fnt.Underline, fontColor)
            Dim key As String = String.Join("|", fontKey, fmt, fmtId, st.Alignment.Horizontal, st.Alignment.Vertical, st.Alignment.WrapText,
                                            b.TopBorder, b.BottomBorder, b.LeftBorder, b.RightBorder, fill)
            Dim cs As ICellStyle = Nothing
            If styles.TryGetValue(key, cs) Then Return cs
            cs = hw.CreateCellStyle()
            Dim hf As NPOI.SS.UserModel.IFont = Nothing
            If Not fonts.TryGetValue(fontKey, hf) Then
                hf = hw.CreateFont()
                hf.FontName = fnt.FontName
                hf.FontHeightInPoints = fnt.FontSize
                hf.IsBold = fnt.Bold
                hf.IsItalic = fnt.Italic
                hf.Underline = If(fnt.Underline = XLFontUnderlineValues.None, FontUnderlineType.None,
                                  If(fnt.Underline = XLFontUnderlineValues.Double, FontUnderlineType.Double, FontUnderlineType.Single))
                If fontColor <> 0 Then hf.Color = PaletteIndex(hw, fontColor)
                fonts(fontKey) = hf
            End If
            cs.SetFont(hf)
            If Not String.IsNullOrEmpty(fmt) Then
                cs.DataFormat = hw.CreateDataFormat().GetFormat(fmt)
            ElseIf fmtId > 0 AndAlso fmtId < 50 Then
                cs.DataFormat = CShort(fmtId)
            End If
            Select Case st.Alignment.Horizontal
                Case XLAlignmentHorizontalValues.Left : cs.Alignment = HorizontalAlignment.Left
                Case XLAlignmentHorizontalValues.Center : cs.Alignment = HorizontalAlignment.Center
                Case XLAlignmentHorizontalValues.Right : cs.Alignment = HorizontalAlignment.Right
                Case XLAlignmentHorizontalValues.CenterContinuous : cs.Alignment = HorizontalAlignment.CenterSelection
                Case XLAlignmentHorizontalValues.Justify : cs.Alignment = HorizontalAlignment.Justify
            End Select
            Select Case st.Alignment.Vertical
                Case XLAlignmentVerticalValues.Top : cs.VerticalAlignment = VerticalAlignment.Top
                Case XLAlignmentVerticalValues.Center : cs.VerticalAlignment = VerticalAlignment.Center
                Case Else : cs.VerticalAlignment = VerticalAlignment.Bottom
            End Select
            cs.WrapText = st.Alignment.WrapText
            cs.BorderTop = XlsBorder(b.TopBorder)
            cs.BorderBottom = XlsBorder(b.BottomBorder)
            cs.BorderLeft = XlsBorder(b.LeftBorder)
            cs.BorderRight = XlsBorder(b.RightBorder)
            If fill <> 0 Then
                cs.FillForegroundColor = PaletteIndex(hw, fill)
                cs.FillPattern = FillPattern.SolidForeground
            End If
            styles(key) = cs
            Return cs
        End Function

        Private Function PaletteIndex(hw As HSSFWorkbook, argb As Integer) As Short
            Dim p = hw.GetCustomPalette()
            Dim r = CByte((argb >> 16) And 255), g = CByte((argb >> 8) And 255), bl = CByte(argb And 255)
            Dim c = p.FindSimilarColor(r, g, bl)
            Return If(c Is Nothing, CShort(8), c.Indexed)
        End Function

        Private Function XlsBorder(s As XLBorderStyleValues) As BorderStyle
            Select Case s
                Case XLBorderStyleValues.Thin : Return BorderStyle.Thin
                Case XLBorderStyleValues.Double : Return BorderStyle.Double
                Case XLBorderStyleValues.Thick : Return BorderStyle.Thick
                Case XLBorderStyleValues.Medium : Return BorderStyle.Medium
                Case XLBorderStyleValues.Dashed : Return BorderStyle.Dashed
                Case XLBorderStyleValues.Dotted : Return BorderStyle.Dotted
                Case XLBorderStyleValues.DashDot : Return BorderStyle.DashDot
                Case XLBorderStyleValues.DashDotDot : Return BorderStyle.DashDotDot
                Case XLBorderStyleValues.SlantDashDot : Return BorderStyle.SlantedDashDot
                Case XLBorderStyleValues.Hair : Return BorderStyle.Hair
                Case XLBorderStyleValues.None : Return BorderStyle.None
                Case Else : Return BorderStyle.Thin
            End Select
        End Function
#End Region

    End Module

End Namespace
