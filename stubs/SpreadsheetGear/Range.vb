' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' IRange: a rectangle of one sheet, rows and columns counted from zero (ClosedXML counts from
' one; the conversion happens here only). Indexers are relative to the range's top-left cell,
' negative offsets included.

Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace SpreadsheetGear

    Public NotInheritable Class IRange
        Friend Const MaxRow As Integer = 1048575
        Friend Const MaxCol As Integer = 16383

        Friend Enum RangeKind
            Cells
            Rows
            Columns
        End Enum

        ''' <summary>A parsed A1 area, zero-based.</summary>
        Friend Class Area
            Public R1, C1, R2, C2 As Integer
        End Class

        Friend ReadOnly Sheet As IWorksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(sheet As IWorksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As RangeKind = RangeKind.Cells)
            Me.Sheet = sheet
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
            If Me.R1 < 0 OrElse Me.C1 < 0 OrElse Me.R2 > MaxRow OrElse Me.C2 > MaxCol Then
                Throw New ArgumentOutOfRangeException("row/column", String.Format("Cell ({0},{1}) is outside the sheet.", r1, c1))
            End If
            Me.Kind = kind
        End Sub

#Region "Addressing"
        Friend Shared Function ColumnLetters(col As Integer) As String
            Dim s As String = ""
            Dim n As Integer = col + 1
            While n > 0
                Dim m As Integer = (n - 1) Mod 26
                s = ChrW(65 + m) & s
                n = (n - 1) \ 26
            End While
            Return s
        End Function

        Private Shared ReadOnly AddressRx As New Regex(
            "^\$?(?<c1>[A-Za-z]{1,3})?\$?(?<r1>\d+)?(:\$?(?<c2>[A-Za-z]{1,3})?\$?(?<r2>\d+)?)?$", RegexOptions.Compiled)

        Private Shared Function ColumnIndex(letters As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In letters.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n - 1
        End Function

        ''' <summary>Parses A1, $A$1, A1:B2, A:C or 3:5 (an optional 'Sheet'! prefix is ignored).</summary>
        Friend Shared Function TryParseAddress(text As String, ByRef area As Area) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Dim t As String = text.Trim()
            If t.StartsWith("=") Then t = t.Substring(1)
            Dim bang As Integer = t.LastIndexOf("!"c)
            If bang >= 0 Then t = t.Substring(bang + 1)
            Dim m = AddressRx.Match(t)
            If Not m.Success Then Return False
            Dim c1 = m.Groups("c1").Value, r1 = m.Groups("r1").Value
            Dim c2 = m.Groups("c2").Value, r2 = m.Groups("r2").Value
            Dim hasSecond As Boolean = t.Contains(":")
            If c1 = "" AndAlso r1 = "" Then Return False
            If Not hasSecond Then
                If c1 = "" OrElse r1 = "" Then Return False
                c2 = c1 : r2 = r1
            End If
            If (c1 = "") <> (c2 = "") OrElse (r1 = "") <> (r2 = "") Then Return False
            Dim a As New Area()
            a.C1 = If(c1 = "", 0, ColumnIndex(c1))
            a.C2 = If(c2 = "", MaxCol, ColumnIndex(c2))
            a.R1 = If(r1 = "", 0, Integer.Parse(r1) - 1)
            a.R2 = If(r2 = "", MaxRow, Integer.Parse(r2) - 1)
            If a.C2 > MaxCol OrElse a.R2 > MaxRow OrElse a.R1 < 0 OrElse a.C1 < 0 Then Return False
            area = a
            Return True
        End Function

        Friend Shared Function FromDefinedName(wb As IWorkbook, dn As IXLDefinedName) As IRange
            Dim xr = dn.Ranges.FirstOrDefault()
            If xr Is Nothing Then Return Nothing
            Dim ws = wb.Wrap(xr.Worksheet)
            Dim a = xr.RangeAddress
            Return New IRange(ws, a.FirstAddress.RowNumber - 1, a.FirstAddress.ColumnNumber - 1,
                              a.LastAddress.RowNumber - 1, a.LastAddress.ColumnNumber - 1)
        End Function

        ''' <summary>Absolute A1 address such as $B$3 or $B$3:$D$9 ($B:$B for whole columns).</summary>
        Public ReadOnly Property Address As String
            Get
                If R1 = 0 AndAlso R2 = MaxRow AndAlso Not (C1 = 0 AndAlso C2 = MaxCol) Then
                    Return "$" & ColumnLetters(C1) & ":$" & ColumnLetters(C2)
                End If
                If C1 = 0 AndAlso C2 = MaxCol AndAlso Not (R1 = 0 AndAlso R2 = MaxRow) Then
                    Return "$" & (R1 + 1) & ":$" & (R2 + 1)
                End If
                Dim s As String = "$" & ColumnLetters(C1) & "$" & (R1 + 1)
                If R2 <> R1 OrElse C2 <> C1 Then s &= ":$" & ColumnLetters(C2) & "$" & (R2 + 1)
                Return s
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(Sheet, R1 + row, C1 + column, R1 + row, C1 + column)
            End Get
        End Property

        Default Public ReadOnly Property Item(row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer) As IRange
            Get
                Return New IRange(Sheet, R1 + row1, C1 + column1, R1 + row2, C1 + column2)
            End Get
        End Property

        ''' <summary>An address (relative to this range's top-left cell) or a defined name (sheet, then workbook).</summary>
        Default Public ReadOnly Property Item(address As String) As IRange
            Get
                Dim a As Area = Nothing
                If TryParseAddress(address, a) Then
                    If a.R2 = MaxRow AndAlso a.R1 = 0 Then Return New IRange(Sheet, a.R1, C1 + a.C1, a.R2, C1 + a.C2)
                    If a.C2 = MaxCol AndAlso a.C1 = 0 Then Return New IRange(Sheet, R1 + a.R1, a.C1, R1 + a.R2, a.C2)
                    Return New IRange(Sheet, R1 + a.R1, C1 + a.C1, R1 + a.R2, C1 + a.C2)
                End If
                Dim name As String = address.Trim()
                Dim sheetPart As IWorksheet = Sheet
                Dim bang As Integer = name.LastIndexOf("!"c)
                If bang > 0 Then
                    sheetPart = Sheet.Workbook.FindSheet(name.Substring(0, bang).Trim("'"c))
                    name = name.Substring(bang + 1)
                    If sheetPart Is Nothing Then Return Nothing
                End If
                Dim r As IRange = sheetPart.Names.Resolve(name)
                If r Is Nothing Then r = Sheet.Workbook.Names.Resolve(name)
                If r Is Nothing Then Throw New ArgumentException("Not an address or a defined name: " & address)
                Return r
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property
        Public ReadOnly Property RowCount As Integer
            Get
                Return R2 - R1 + 1
            End Get
        End Property
        Public ReadOnly Property ColumnCount As Integer
            Get
                Return C2 - C1 + 1
            End Get
        End Property
        Public ReadOnly Property Worksheet As IWorksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Cells As IRange
            Get
                Return New IRange(Sheet, R1, C1, R2, C2)
            End Get
        End Property
        Public ReadOnly Property Rows As IRange
            Get
                Return New IRange(Sheet, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property
        Public ReadOnly Property Columns As IRange
            Get
                Return New IRange(Sheet, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property
        Public ReadOnly Property EntireColumn As IRange
            Get
                Return New IRange(Sheet, 0, C1, MaxRow, C2, RangeKind.Columns)
            End Get
        End Property
        Public ReadOnly Property EntireRow As IRange
            Get
                Return New IRange(Sheet, R1, 0, R2, MaxCol, RangeKind.Rows)
            End Get
        End Property

        Private ReadOnly Property FullRows As Boolean
            Get
                Return C1 = 0 AndAlso C2 = MaxCol
            End Get
        End Property
        Private ReadOnly Property FullColumns As Boolean
            Get
                Return R1 = 0 AndAlso R2 = MaxRow
            End Get
        End Property

        Friend ReadOnly Property XLRange As IXLRange
            Get
                Return Sheet.XL.Range(R1 + 1, C1 + 1, R2 + 1, C2 + 1)
            End Get
        End Property

        Friend ReadOnly Property TopLeft As IXLCell
            Get
                Return Sheet.XL.Cell(R1 + 1, C1 + 1)
            End Get
        End Property

        ''' <summary>The style to write to: the sheet's, whole rows', whole columns' or the cells'.</summary>
        Friend ReadOnly Property StyleTarget As IXLStyle
            Get
                If FullRows AndAlso FullColumns Then Return Sheet.XL.Style
                If FullRows Then Return Sheet.XL.Rows(R1 + 1, R2 + 1).Style
                If FullColumns Then Return Sheet.XL.Columns(C1 + 1, C2 + 1).Style
                Return XLRange.Style
            End Get
        End Property
#End Region

#Region "Values and formulas"
        ''' <summary>The top-left cell's value: Double, String, Boolean, Nothing, or an error text such as #DIV/0!.</summary>
        Public Property Value As Object
            Get
                Return ToObject(Computed(TopLeft))
            End Get
            Set(v As Object)
                Dim s As String = TryCast(v, String)
                If s IsNot Nothing Then
                    If s.Length > 1 AndAlso s.StartsWith("=") Then
                        SetFormula(s)
                    ElseIf s.StartsWith("'") Then
                        SetCells(CType(s.Substring(1), XLCellValue))
                    ElseIf s.Length = 0 Then
                        ' An empty string leaves the cell empty, as SpreadsheetGear and Excel do.
                        SetCells(Blank.Value)
                    ElseIf Regex.IsMatch(s, "^-?[0-9]+(\.[0-9]+)?$") Then
                        ' A plain number entered as text is stored as a number, as SpreadsheetGear
                        ' enters it (QuickBooks report amounts reach the sheet as "7440.00").
                        SetCells(CType(Double.Parse(s, CultureInfo.InvariantCulture), XLCellValue))
                    Else
                        SetCells(CType(s, XLCellValue))
                    End If
                Else
                    SetCells(FromObject(v))
                End If
            End Set
        End Property

        ''' <summary>The cell's computed value. A cell in a circular reference reads 0, as in SpreadsheetGear
        ''' and Excel, and the formulas that refer to it are computed with that 0.</summary>
        Friend Shared Function Computed(c As IXLCell) As XLCellValue
            Try
                Return c.Value
            Catch ex As InvalidOperationException When ex.Message.Contains("cycle")
                ' ClosedXML stops at the cell of the cycle its message names: that cell takes 0 and
                ' counts as calculated; its chain, left standing at the cycle and still marked as in
                ' one (the next recalculation would fail at once), is reset, and the calculation goes on.
                Dim m As Match = Regex.Match(ex.Message, "'\$(.*)'!\$([A-Z]+[0-9]+) is part of a cycle")
                Dim cell As Object = c.Worksheet.Workbook.Worksheet(m.Groups(1).Value).Cell(m.Groups(2).Value)
                cell.GetType().GetMethod("SetOnlyValue", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cell, {CType(0.0, XLCellValue)})
                Dim formula As Object = cell.GetType().GetProperty("Formula", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(cell)
                formula.GetType().GetProperty("IsDirty", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(formula, False)
                Dim wb As Object = c.Worksheet.Workbook
                Dim engine As Object = wb.GetType().GetProperty("CalcEngine", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wb)
                Dim chain As Object = engine.GetType().GetField("_chain", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(engine)
                chain.GetType().GetMethod("Reset", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chain, Nothing)
                chain.GetType().GetProperty("IsCurrentInCycle", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(chain, False)
                Return Computed(c)
            End Try
        End Function

        Friend Shared Function ToObject(v As XLCellValue) As Object
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.Error : Return ErrorText(v.GetError())
                Case Else : Return v.GetUnifiedNumber()
            End Select
        End Function

        Friend Shared Function ErrorText(e As XLError) As String
            Select Case e
                Case XLError.DivisionByZero : Return "#DIV/0!"
                Case XLError.NameNotRecognized : Return "#NAME?"
                Case XLError.NoValueAvailable : Return "#N/A"
                Case XLError.NullValue : Return "#NULL!"
                Case XLError.NumberInvalid : Return "#NUM!"
                Case XLError.CellReference : Return "#REF!"
                Case Else : Return "#VALUE!"
            End Select
        End Function

        Friend Shared Function FromObject(v As Object) As XLCellValue
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Blank.Value
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Boolean Then Return CBool(v)
            If TypeOf v Is DateTime Then Return CDate(v)
            If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan)
            If TypeOf v Is Char Then Return CStr(v)
            If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal OrElse TypeOf v Is Integer OrElse
               TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is UInteger OrElse
               TypeOf v Is ULong OrElse TypeOf v Is UShort OrElse TypeOf v Is SByte Then
                Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
            End If
            Return v.ToString()
        End Function

        Private Sub SetCells(v As XLCellValue)
            If R1 = R2 AndAlso C1 = C2 Then
                TopLeft.Value = v
            Else
                XLRange.Value = v
            End If
        End Sub

        Private Sub SetFormula(text As String)
            Dim f As String = text.Substring(1)
            If R1 = R2 AndAlso C1 = C2 Then
                TopLeft.FormulaA1 = f
            Else
                XLRange.FormulaA1 = f
            End If
        End Sub

        ''' <summary>"=..." for a formula cell, otherwise the entered value as text. Setting parses like typing.</summary>
        Public Property Formula As String
            Get
                Dim c = TopLeft
                If c.HasFormula Then Return "=" & c.FormulaA1
                Dim v = c.Value
                If v.IsBlank Then Return ""
                If v.IsNumber Then Return v.GetNumber().ToString("R", CultureInfo.InvariantCulture)
                If v.IsBoolean Then Return If(v.GetBoolean(), "TRUE", "FALSE")
                Return v.ToString()
            End Get
            Set(entry As String)
                Me.Value = ParseEntry(entry)
            End Set
        End Property

        ''' <summary>What a typed entry means: a formula, a number, TRUE/FALSE, or text.</summary>
        Friend Shared Function ParseEntry(text As Object) As Object
            If text Is Nothing OrElse TypeOf text Is DBNull Then Return Nothing
            If Not TypeOf text Is String Then Return text
            Dim s As String = CStr(text)
            If s = "" Then Return Nothing
            If s.StartsWith("=") OrElse s.StartsWith("'") Then Return s
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, d) Then Return d
            If s.EndsWith("%") AndAlso Double.TryParse(s.TrimEnd("%"c), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d / 100
            If String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(s, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            Return s
        End Function

        Public ReadOnly Property HasFormula As Boolean
            Get
                Return TopLeft.HasFormula
            End Get
        End Property

        ''' <summary>The top-left cell's value as formatted for display.</summary>
        Public ReadOnly Property Text As String
            Get
                Return CellText(TopLeft)
            End Get
        End Property

        Friend Shared Function CellText(c As IXLCell) As String
            Try
                Dim v = Computed(c)
                If v.IsError Then Return ErrorText(v.GetError())
                Return c.GetFormattedString()
            Catch ex As Exception
                Return "#VALUE!"
            End Try
        End Function
#End Region

#Region "Formatting"
        Public Property NumberFormat As String
            Get
                Return TopLeft.Style.NumberFormat.Format
            End Get
            Set(value As String)
                StyleTarget.NumberFormat.Format = If(value, "General")
            End Set
        End Property

        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Borders As IBorders
            Get
                Return New IBorders(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Interior As IInterior
            Get
                Return New IInterior(Me)
            End Get
        End Property

        Public Property HorizontalAlignment As HAlign
            Get
                Return Styling.FromXL(TopLeft.Style.Alignment.Horizontal)
            End Get
            Set(value As HAlign)
                StyleTarget.Alignment.Horizontal = Styling.ToXL(value)
            End Set
        End Property

        Public Property VerticalAlignment As VAlign
            Get
                Return Styling.FromXL(TopLeft.Style.Alignment.Vertical)
            End Get
            Set(value As VAlign)
                StyleTarget.Alignment.Vertical = Styling.ToXL(value)
            End Set
        End Property

        Public Property WrapText As Boolean
            Get
                Return TopLeft.Style.Alignment.WrapText
            End Get
            Set(value As Boolean)
                StyleTarget.Alignment.WrapText = value
            End Set
        End Property

        ''' <summary>Copies the named style's settings onto the range (a stand-in-side style record).</summary>
        Public Property Style As IStyle
            Get
                ' Reading Style always gives Nothing in this stub. SpreadsheetGear returns the
                ' range's style.
                Return Nothing
            End Get
            Set(value As IStyle)
                If value IsNot Nothing Then value.ApplyTo(StyleTarget, Me)
            End Set
        End Property

        Public Property ColumnWidth As Double
            Get
                Return Sheet.XL.Column(C1 + 1).Width
            End Get
            Set(value As Double)
                Sheet.XL.Columns(C1 + 1, C2 + 1).Width = value
            End Set
        End Property

        Public Property RowHeight As Double
            Get
                Return Sheet.XL.Row(R1 + 1).Height
            End Get
            Set(value As Double)
                Sheet.XL.Rows(R1 + 1, R2 + 1).Height = value
            End Set
        End Property

        ''' <summary>Whole rows or whole columns hidden; a partial range hides its columns unless it spans all columns.</summary>
        Public Property Hidden As Boolean
            Get
                If FullRows OrElse Kind = RangeKind.Rows Then Return Sheet.XL.Row(R1 + 1).IsHidden
                Return Sheet.XL.Column(C1 + 1).IsHidden
            End Get
            Set(value As Boolean)
                If FullRows OrElse (Kind = RangeKind.Rows AndAlso Not FullColumns) Then
                    For r As Integer = R1 To R2
                        If value Then Sheet.XL.Row(r + 1).Hide() Else Sheet.XL.Row(r + 1).Unhide()
                    Next
                Else
                    For c As Integer = C1 To C2
                        If value Then Sheet.XL.Column(c + 1).Hide() Else Sheet.XL.Column(c + 1).Unhide()
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property MergeCells As Boolean
            Get
                Return TopLeft.IsMerged()
            End Get
        End Property

        Public Sub Merge()
            If R1 = R2 AndAlso C1 = C2 Then Return
            Dim mine = XLRange
            For Each m In Sheet.XL.MergedRanges.ToList()
                If m.Intersects(mine) Then m.Unmerge()
            Next
            mine.Merge(False)
        End Sub

        Public Sub UnMerge()
            Dim mine = XLRange
            For Each m In Sheet.XL.MergedRanges.ToList()
                If m.Intersects(mine) Then m.Unmerge()
            Next
        End Sub

        ''' <summary>Fits column widths (Columns or plain ranges) or row heights (Rows) to the contents.</summary>
        Public Sub AutoFit()
            Dim used = Sheet.XL.LastRowUsed()
            Dim lastRow As Integer = If(used Is Nothing, 1, used.RowNumber())
            If Kind = RangeKind.Rows Then
                For r As Integer = R1 To Math.Min(R2, lastRow - 1)
                    Sheet.XL.Row(r + 1).AdjustToContents()
                Next
            Else
                Dim lastCol = Sheet.XL.LastColumnUsed()
                Dim lastC As Integer = If(lastCol Is Nothing, 1, lastCol.ColumnNumber())
                For c As Integer = C1 To Math.Min(C2, lastC - 1)
                    Sheet.XL.Column(c + 1).AdjustToContents(R1 + 1, Math.Max(R1 + 1, Math.Min(R2 + 1, lastRow)))
                Next
            End If
        End Sub
#End Region

#Region "Actions"
        Public Sub Clear()
            If FullRows AndAlso FullColumns Then
                Dim used = Sheet.XL.RangeUsed(XLCellsUsedOptions.All)
                If used IsNot Nothing Then used.Clear(XLClearOptions.All)
                Return
            End If
            XLRange.Clear(XLClearOptions.All)
        End Sub

        Public Sub ClearContents()
            XLRange.Clear(XLClearOptions.Contents)
        End Sub

        ''' <summary>Deletes whole columns or rows (shifting what follows), or the cells shifting up.</summary>
        Public Sub Delete()
            If FullColumns Then
                Sheet.XL.Columns(C1 + 1, C2 + 1).Delete()
            ElseIf FullRows Then
                Sheet.XL.Rows(R1 + 1, R2 + 1).Delete()
            Else
                XLRange.Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
        End Sub

        ''' <summary>Copies values, formulas and formats to the destination's top-left cell.</summary>
        Public Sub Copy(destination As IRange, pasteType As PasteType, pasteOperation As PasteOperation, skipBlanks As Boolean, transpose As Boolean)
            ' The paste type, paste operation, skip-blanks and transpose arguments are ignored
            ' here, so this is a plain copy like the one-argument overload. SpreadsheetGear
            ' applies them as a paste special.
            XLRange.CopyTo(destination.TopLeft)
        End Sub

        Public Sub Copy(destination As IRange)
            XLRange.CopyTo(destination.TopLeft)
        End Sub

        ''' <summary>Makes the top-left cell the sheet's active cell.</summary>
        Public Sub [Select]()
            ' Only the active cell moves to the top-left cell in this stub. SpreadsheetGear's
            ' Select also makes the whole range the selection.
            Sheet.ActiveRow = R1
            Sheet.ActiveColumn = C1
        End Sub

        Public Sub Activate()
            [Select]()
        End Sub
#End Region

        Friend Shared Function ColumnWidthPoints(ws As IWorksheet, c As Integer) As Double
            Dim col = ws.XL.Column(c + 1)
            If col.IsHidden Then Return 0
            ' Excel's width is in characters of the default font; about 7 pixels (5.25 points) each plus padding.
            Return col.Width * 5.25 + 3.75
        End Function

        Friend Shared Function RowHeightPoints(ws As IWorksheet, r As Integer) As Double
            Dim row = ws.XL.Row(r + 1)
            If row.IsHidden Then Return 0
            Return row.Height
        End Function
    End Class

End Namespace
