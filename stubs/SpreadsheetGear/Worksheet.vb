' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Sheets and what hangs off a sheet: names, page setup, window info, hyperlinks, page breaks.

Imports ClosedXML.Excel

Namespace SpreadsheetGear

    ''' <summary>A sheet of a workbook. Every sheet is an IWorksheet.</summary>
    Public Interface ISheet
        Property Name As String
        ReadOnly Property Index As Integer
        ReadOnly Property Workbook As IWorkbook
        Function CopyAfter(sheet As ISheet) As ISheet
        Function CopyBefore(sheet As ISheet) As ISheet
        Sub Delete()
        Sub MoveAfter(sheet As ISheet)
        Sub MoveBefore(sheet As ISheet)
        Sub [Select]()
    End Interface

    ''' <summary>
    ''' Unlike SpreadsheetGear, where IWorksheet and the other I-prefixed types here (all but
    ''' ISheet) are interfaces, in this stub they are sealed classes with Friend constructors. Code
    ''' outside this assembly therefore cannot implement, subclass or construct them, and only this
    ''' assembly can create instances. Each sheet object wraps a ClosedXML IXLWorksheet held in XL.
    ''' </summary>
    Public NotInheritable Class IWorksheet
        Implements ISheet

        Friend ReadOnly XL As IXLWorksheet
        Private ReadOnly _wb As IWorkbook
        Private ReadOnly _names As INames
        Private ReadOnly _pageSetup As IPageSetup
        Private ReadOnly _windowInfo As IWorksheetWindowInfo
        Private ReadOnly _hyperlinks As IHyperlinks
        Private ReadOnly _pageBreaks As IHPageBreaks
        Private ReadOnly _shapes As Shapes.IShapes
        Friend IsDeleted As Boolean
        Friend ActiveRow As Integer
        Friend ActiveColumn As Integer

        Friend Sub New(wb As IWorkbook, xs As IXLWorksheet)
            _wb = wb
            XL = xs
            _names = New INames(wb, Me)
            _pageSetup = New IPageSetup(Me)
            _windowInfo = New IWorksheetWindowInfo(Me)
            _hyperlinks = New IHyperlinks(Me)
            _pageBreaks = New IHPageBreaks(Me)
            _shapes = New Shapes.IShapes(Me)
        End Sub

        Public Property Name As String Implements ISheet.Name
            Get
                Return XL.Name
            End Get
            Set(value As String)
                Dim n As String = SafeName(_wb, value, Me)
                If n <> XL.Name Then
                    XL.Name = n
                    _wb.RelinkFormulas(n)
                End If
            End Set
        End Property

        ''' <summary>Excel's sheet-name rules: no []:*?/\, at most 31 characters, unique in the workbook.</summary>
        Friend Shared Function SafeName(wb As IWorkbook, wanted As String, self As IWorksheet) As String
            Dim n As String = If(wanted, "")
            For Each ch In "[]:*?/\"
                n = n.Replace(ch, "_"c)
            Next
            n = n.Trim("'"c).Trim()
            If n.Length = 0 Then n = "Sheet"
            If n.Length > 31 Then n = n.Substring(0, 31)
            Dim baseName As String = n
            Dim k As Integer = 2
            Do
                Dim other As IWorksheet = wb.FindSheet(n)
                If other Is Nothing OrElse other Is self Then Exit Do
                Dim suffix As String = "(" & k & ")"
                n = If(baseName.Length + suffix.Length > 31, baseName.Substring(0, 31 - suffix.Length), baseName) & suffix
                k += 1
            Loop
            Return n
        End Function

        Public ReadOnly Property Index As Integer Implements ISheet.Index
            Get
                Return XL.Position - 1
            End Get
        End Property

        Public ReadOnly Property Workbook As IWorkbook Implements ISheet.Workbook
            Get
                Return _wb
            End Get
        End Property

        Public ReadOnly Property WorkbookSet As IWorkbookSet
            Get
                Return _wb.WorkbookSet
            End Get
        End Property

        ''' <summary>All cells of the sheet; index it with (row, column) counted from zero, or with "A1" text or a name.</summary>
        Public ReadOnly Property Cells As IRange
            Get
                Return New IRange(Me, 0, 0, IRange.MaxRow, IRange.MaxCol)
            End Get
        End Property

        Public ReadOnly Property Range As IRange
            Get
                Return Cells
            End Get
        End Property

        Public ReadOnly Property UsedRange As IRange
            Get
                Dim used = XL.RangeUsed(XLCellsUsedOptions.All)
                If used Is Nothing Then Return New IRange(Me, 0, 0, 0, 0)
                Dim a = used.RangeAddress
                Return New IRange(Me, 0, 0, a.LastAddress.RowNumber - 1, a.LastAddress.ColumnNumber - 1)
            End Get
        End Property

        Public ReadOnly Property Names As INames
            Get
                Return _names
            End Get
        End Property
        Public ReadOnly Property PageSetup As IPageSetup
            Get
                Return _pageSetup
            End Get
        End Property
        Public ReadOnly Property WindowInfo As IWorksheetWindowInfo
            Get
                Return _windowInfo
            End Get
        End Property
        Public ReadOnly Property Hyperlinks As IHyperlinks
            Get
                Return _hyperlinks
            End Get
        End Property
        Public ReadOnly Property HPageBreaks As IHPageBreaks
            Get
                Return _pageBreaks
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes.IShapes
            Get
                Return _shapes
            End Get
        End Property

        Public Sub Delete() Implements ISheet.Delete
            If IsDeleted Then Return
            If _wb.XL.Worksheets.Count <= 1 Then Throw New InvalidOperationException("A workbook must keep at least one sheet.")
            If _wb.ActiveSheetWrapper Is Me Then _wb.ActiveSheetWrapper = Nothing
            _wb.Forget(XL)
            XL.Delete()
            IsDeleted = True
        End Sub

        ''' <summary>Makes this the workbook's active sheet.</summary>
        Public Sub [Select]() Implements ISheet.Select
            _wb.ActiveSheetWrapper = Me
            Try
                XL.SetTabActive()
            Catch
            End Try
        End Sub

        Public Sub MoveAfter(sheet As ISheet) Implements ISheet.MoveAfter
            MoveTo(CType(sheet, IWorksheet), True)
        End Sub

        Public Sub MoveBefore(sheet As ISheet) Implements ISheet.MoveBefore
            MoveTo(CType(sheet, IWorksheet), False)
        End Sub

        Private Sub MoveTo(target As IWorksheet, after As Boolean)
            If target Is Me OrElse target.Workbook IsNot _wb Then Return
            Dim order = _wb.OrderedSheets()
            order.Remove(Me)
            Dim i As Integer = order.IndexOf(target)
            order.Insert(If(after, i + 1, i), Me)
            For k As Integer = 0 To order.Count - 1
                If order(k).XL.Position <> k + 1 Then order(k).XL.Position = k + 1
            Next
        End Sub

        Public Function CopyBefore(sheet As ISheet) As ISheet Implements ISheet.CopyBefore
            Return CopyNear(CType(sheet, IWorksheet), False)
        End Function

        Public Function CopyAfter(sheet As ISheet) As ISheet Implements ISheet.CopyAfter
            Return CopyNear(CType(sheet, IWorksheet), True)
        End Function

        ''' <summary>Copies this sheet into the target's workbook (which may be in another set), beside the target.</summary>
        Private Function CopyNear(target As IWorksheet, after As Boolean) As IWorksheet
            Dim destWb As IWorkbook = target.Workbook
            Dim newName As String = SafeName(destWb, Name, Nothing)
            Dim xs As IXLWorksheet = XL.CopyTo(destWb.XL, newName)
            ' Workbook-level names the sheet's formulas may use travel with it when missing.
            If destWb IsNot _wb Then
                For Each dn In _wb.XL.DefinedNames.ToList()
                    Dim existing As IXLDefinedName = Nothing
                    If Not destWb.XL.DefinedNames.TryGetValue(dn.Name, existing) Then
                        Try
                            destWb.XL.DefinedNames.Add(dn.Name, dn.RefersTo)
                        Catch
                        End Try
                    End If
                Next
            End If
            Dim copy As IWorksheet = destWb.Wrap(xs)
            copy.MoveTo(target, after)
            Return copy
        End Function
    End Class

    Public NotInheritable Class IName
        Private ReadOnly _owner As INames
        Private ReadOnly _name As String

        Friend Sub New(owner As INames, name As String)
            _owner = owner
            _name = name
        End Sub

        ''' <summary>A sheet-level name is given with its sheet, as 'Sched A'!Rate (quoted when the sheet name needs it), as Excel does.</summary>
        Public ReadOnly Property Name As String
            Get
                If _owner.Sheet Is Nothing Then Return _name
                Dim sheet As String = _owner.Sheet.Name
                If Not sheet.All(Function(ch) Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "."c) Then sheet = "'" & sheet.Replace("'", "''") & "'"
                Return sheet & "!" & _name
            End Get
        End Property

        Public ReadOnly Property RefersTo As String
            Get
                Dim dn = _owner.Find(_name)
                Return If(dn Is Nothing, "", "=" & dn.RefersTo)
            End Get
        End Property

        Public ReadOnly Property RefersToRange As IRange
            Get
                Return _owner.Resolve(_name)
            End Get
        End Property

        Public Sub Delete()
            _owner.Remove(_name)
        End Sub
    End Class

    ''' <summary>Defined names of a workbook (sheet = Nothing) or of one sheet.</summary>
    Public NotInheritable Class INames
        Implements IEnumerable(Of IName)
        Private ReadOnly _wb As IWorkbook
        Private ReadOnly _sheet As IWorksheet

        Friend Sub New(wb As IWorkbook, sheet As IWorksheet)
            _wb = wb
            _sheet = sheet
        End Sub

        Friend ReadOnly Property Sheet As IWorksheet
            Get
                Return _sheet
            End Get
        End Property

        Private ReadOnly Property Store As IXLDefinedNames
            Get
                Return If(_sheet Is Nothing, _wb.XL.DefinedNames, _sheet.XL.DefinedNames)
            End Get
        End Property

        Friend Function Find(name As String) As IXLDefinedName
            Dim dn As IXLDefinedName = Nothing
            If Store.TryGetValue(name, dn) Then Return dn
            Return Nothing
        End Function

        Friend Sub Remove(name As String)
            If Find(name) IsNot Nothing Then Store.Delete(name)
        End Sub

        Friend Function Resolve(name As String) As IRange
            Dim dn = Find(name)
            If dn Is Nothing Then Return Nothing
            Return IRange.FromDefinedName(_wb, dn)
        End Function

        ''' <summary>Adds a name; "=$B$9" given to a sheet's names refers to that sheet.</summary>
        Public Function Add(name As String, refersTo As String) As IName
            Dim target As String = If(refersTo, "").Trim()
            If target.StartsWith("=") Then target = target.Substring(1)
            If _sheet IsNot Nothing AndAlso Not target.Contains("!") AndAlso IRange.TryParseAddress(target, Nothing) Then
                target = "'" & _sheet.Name.Replace("'", "''") & "'!" & target
            End If
            Remove(name)
            Store.Add(name, target)
            _wb.RelinkFormulas(name)
            Return New IName(Me, name)
        End Function

        Default Public ReadOnly Property Item(name As String) As IName
            Get
                If Find(name) Is Nothing Then Return Nothing
                Return New IName(Me, name)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Store.Count()
            End Get
        End Property

        ''' <summary>Enumerates a snapshot, so names may be deleted while enumerating.</summary>
        Public Function GetEnumerator() As IEnumerator(Of IName) Implements IEnumerable(Of IName).GetEnumerator
            Return Store.Select(Function(d) New IName(Me, d.Name)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Page setup. Margins are in points (1/72 inch); ClosedXML keeps inches.</summary>
    Public NotInheritable Class IPageSetup
        Private ReadOnly _ws As IWorksheet
        Private _titleRows As String = ""
        Private _titleColumns As String = ""

        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        Private ReadOnly Property PS As IXLPageSetup
            Get
                Return _ws.XL.PageSetup
            End Get
        End Property

        Public Property Orientation As PageOrientation
            Get
                Return If(PS.PageOrientation = XLPageOrientation.Landscape, PageOrientation.Landscape, PageOrientation.Portrait)
            End Get
            Set(value As PageOrientation)
                PS.PageOrientation = If(value = PageOrientation.Landscape, XLPageOrientation.Landscape, XLPageOrientation.Portrait)
            End Set
        End Property

        Public Property LeftMargin As Double
            Get
                Return PS.Margins.Left * 72
            End Get
            Set(value As Double)
                PS.Margins.Left = value / 72
            End Set
        End Property
        Public Property RightMargin As Double
            Get
                Return PS.Margins.Right * 72
            End Get
            Set(value As Double)
                PS.Margins.Right = value / 72
            End Set
        End Property
        Public Property TopMargin As Double
            Get
                Return PS.Margins.Top * 72
            End Get
            Set(value As Double)
                PS.Margins.Top = value / 72
            End Set
        End Property
        Public Property BottomMargin As Double
            Get
                Return PS.Margins.Bottom * 72
            End Get
            Set(value As Double)
                PS.Margins.Bottom = value / 72
            End Set
        End Property

        ''' <summary>Rows repeated on every page; a cell range such as $A$1:$A$9 means rows 1 to 9.</summary>
        Public Property PrintTitleRows As String
            Get
                Return _titleRows
            End Get
            Set(value As String)
                _titleRows = If(value, "")
                Dim a As IRange.Area = Nothing
                If IRange.TryParseAddress(_titleRows, a) Then
                    PS.SetRowsToRepeatAtTop(a.R1 + 1, Math.Min(a.R2, IRange.MaxRow) + 1)
                End If
            End Set
        End Property

        Public Property PrintTitleColumns As String
            Get
                Return _titleColumns
            End Get
            Set(value As String)
                _titleColumns = If(value, "")
                Dim a As IRange.Area = Nothing
                If IRange.TryParseAddress(_titleColumns, a) Then
                    PS.SetColumnsToRepeatAtLeft(a.C1 + 1, Math.Min(a.C2, IRange.MaxCol) + 1)
                End If
            End Set
        End Property

        Friend ReadOnly Property TitleRowArea As IRange.Area
            Get
                Dim a As IRange.Area = Nothing
                If IRange.TryParseAddress(_titleRows, a) Then Return a
                Return Nothing
            End Get
        End Property
        Friend ReadOnly Property TitleColumnArea As IRange.Area
            Get
                Dim a As IRange.Area = Nothing
                If IRange.TryParseAddress(_titleColumns, a) Then Return a
                Return Nothing
            End Get
        End Property
    End Class

    Public NotInheritable Class IWorksheetWindowInfo
        Private ReadOnly _ws As IWorksheet
        Private _freeze As Boolean

        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        Public Property DisplayGridlines As Boolean
            Get
                Return _ws.XL.ShowGridLines
            End Get
            Set(value As Boolean)
                _ws.XL.ShowGridLines = value
            End Set
        End Property

        Public Property DisplayHeadings As Boolean
            Get
                Return _ws.XL.ShowRowColHeaders
            End Get
            Set(value As Boolean)
                _ws.XL.ShowRowColHeaders = value
            End Set
        End Property

        Public Property DisplayZeros As Boolean
            Get
                Return _ws.XL.ShowZeros
            End Get
            Set(value As Boolean)
                _ws.XL.ShowZeros = value
            End Set
        End Property

        ''' <summary>Freezes the rows above and the columns left of the active cell.</summary>
        Public Property FreezePanes As Boolean
            Get
                Return _freeze
            End Get
            Set(value As Boolean)
                _freeze = value
                If value Then
                    FrozenRows = _ws.ActiveRow
                    FrozenColumns = _ws.ActiveColumn
                    _ws.XL.SheetView.Freeze(FrozenRows, FrozenColumns)
                Else
                    FrozenRows = 0
                    FrozenColumns = 0
                    _ws.XL.SheetView.SplitRow = 0
                    _ws.XL.SheetView.SplitColumn = 0
                End If
            End Set
        End Property

        Friend FrozenRows As Integer
        Friend FrozenColumns As Integer

        Public ReadOnly Property ActiveCell As IRange
            Get
                Return New IRange(_ws, _ws.ActiveRow, _ws.ActiveColumn, _ws.ActiveRow, _ws.ActiveColumn)
            End Get
        End Property

        ''' <summary>Points from the left edge of the sheet to the left edge of the (fractional) column.</summary>
        Public Function ColumnToPoints(column As Double) As Double
            Dim whole As Integer = CInt(Math.Floor(column))
            Dim total As Double = 0
            For c As Integer = 0 To whole - 1
                total += IRange.ColumnWidthPoints(_ws, c)
            Next
            Return total + (column - whole) * IRange.ColumnWidthPoints(_ws, whole)
        End Function

        Public Function RowToPoints(row As Double) As Double
            Dim whole As Integer = CInt(Math.Floor(row))
            Dim total As Double = 0
            For r As Integer = 0 To whole - 1
                total += IRange.RowHeightPoints(_ws, r)
            Next
            Return total + (row - whole) * IRange.RowHeightPoints(_ws, whole)
        End Function
    End Class

    Public NotInheritable Class IHyperlink
        Friend Sub New(range As IRange, address As String, subAddress As String)
            Me.Range = range
            Me.Address = address
            Me.SubAddress = subAddress
        End Sub
        Public ReadOnly Property Range As IRange
        Public ReadOnly Property Address As String
        Public ReadOnly Property SubAddress As String
    End Class

    Public NotInheritable Class IHyperlinks
        Private ReadOnly _ws As IWorksheet
        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        ''' <summary>Adds a link at the anchor. An empty address with a subAddress such as 'Sheet'!$A$1 links inside the workbook.</summary>
        Public Function Add(anchor As IRange, address As String, subAddress As String, screenTip As String, textToDisplay As String) As IHyperlink
            Dim cell = _ws.XL.Cell(anchor.Row + 1, anchor.Column + 1)
            If Not String.IsNullOrEmpty(textToDisplay) Then anchor.Value = textToDisplay
            Dim link As XLHyperlink
            If Not String.IsNullOrEmpty(address) Then
                link = New XLHyperlink(New Uri(address, UriKind.RelativeOrAbsolute), If(screenTip, ""))
                If Not String.IsNullOrEmpty(subAddress) Then link.InternalAddress = subAddress
            Else
                link = New XLHyperlink(If(subAddress, ""), If(screenTip, ""))
            End If
            cell.SetHyperlink(link)
            cell.Style.Font.FontColor = XLColor.Blue
            cell.Style.Font.Underline = XLFontUnderlineValues.Single
            Return New IHyperlink(anchor, address, subAddress)
        End Function
    End Class

    Public NotInheritable Class IHPageBreak
        Friend Sub New(location As IRange)
            Me.Location = location
        End Sub
        Public ReadOnly Property Location As IRange
    End Class

    Public NotInheritable Class IHPageBreaks
        Private ReadOnly _ws As IWorksheet
        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        ''' <summary>Adds a manual page break above the given cell's row.</summary>
        Public Function Add(location As IRange) As IHPageBreak
            If location.Row > 0 AndAlso Not _ws.XL.PageSetup.RowBreaks.Contains(location.Row) Then
                _ws.XL.PageSetup.AddHorizontalPageBreak(location.Row)
            End If
            Return New IHPageBreak(location)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _ws.XL.PageSetup.RowBreaks.Count
            End Get
        End Property
    End Class

End Namespace
