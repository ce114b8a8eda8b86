' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Factory, workbook sets, workbooks and their collections. In this stand-in the I* types are
' concrete classes (the program only consumes them); ISheet alone is an interface, implemented by
' IWorksheet, because the program casts freely between the two.

Imports System.IO
Imports System.Threading
Imports ClosedXML.Excel

Namespace SpreadsheetGear

    ''' <summary>
    ''' Wraps ClosedXML workbooks in SpreadsheetGear-shaped classes. A workbook set owns the shared
    ''' list of workbooks and a Monitor-based lock. The lock's depth count lets only the outermost
    ''' release raise Released. IWorkbooks adds or opens ClosedXML workbooks into that list and
    ''' names each one by the current count. Each IWorkbook keeps a dictionary so that one ClosedXML
    ''' sheet always maps to the same IWorksheet wrapper. Indexing and enumeration rebuild the sheet
    ''' list from ClosedXML positions on each call, name lookups ignore case, and saving is handed
    ''' to FileWriter.
    ''' </summary>
    Public NotInheritable Class Factory
        Private Sub New()
        End Sub
        Public Shared Function GetWorkbookSet() As IWorkbookSet
            Return New IWorkbookSet()
        End Function
        ''' <summary>
        ''' The culture argument is ignored in this stub, unlike SpreadsheetGear, where the new
        ''' workbook set takes on the given culture.
        ''' </summary>
        Public Shared Function GetWorkbookSet(culture As Globalization.CultureInfo) As IWorkbookSet
            Return New IWorkbookSet()
        End Function
    End Class

    ''' <summary>A set of workbooks sharing defaults and one re-entrant lock.</summary>
    Public NotInheritable Class IWorkbookSet
        Private ReadOnly _lock As New Object()
        Private _lockDepth As Integer
        Friend ReadOnly Books As New List(Of IWorkbook)
        Private ReadOnly _workbooks As IWorkbooks

        ''' <summary>Raised when the outermost lock is released, so views can repaint.</summary>
        Friend Event Released As EventHandler

        Friend Sub New()
            _workbooks = New IWorkbooks(Me)
        End Sub

        Public Property DefaultFontName As String = "Arial"
        Public Property DefaultFontSize As Double = 10
        Public Property SheetsInNewWorkbook As Integer = 1

        Public ReadOnly Property Workbooks As IWorkbooks
            Get
                Return _workbooks
            End Get
        End Property

        Friend ReadOnly Property SyncRoot As Object
            Get
                Return _lock
            End Get
        End Property

        Public Sub GetLock()
            Monitor.Enter(_lock)
            _lockDepth += 1
        End Sub

        Public Sub ReleaseLock()
            If Not Monitor.IsEntered(_lock) Then Return
            _lockDepth -= 1
            Dim outer As Boolean = _lockDepth = 0
            Monitor.Exit(_lock)
            If outer Then RaiseEvent Released(Me, EventArgs.Empty)
        End Sub

        Friend Function TryLock(timeoutMs As Integer) As Boolean
            If Monitor.TryEnter(_lock, timeoutMs) Then
                _lockDepth += 1
                Return True
            End If
            Return False
        End Function

        Friend Sub Unlock()
            _lockDepth -= 1
            Monitor.Exit(_lock)
        End Sub
    End Class

    Public NotInheritable Class IWorkbooks
        Implements IEnumerable(Of IWorkbook)
        Private ReadOnly _set As IWorkbookSet

        Friend Sub New(owner As IWorkbookSet)
            _set = owner
        End Sub

        Public Function Add() As IWorkbook
            Dim xl As New XLWorkbook()
            xl.Style.Font.FontName = _set.DefaultFontName
            xl.Style.Font.FontSize = _set.DefaultFontSize
            Dim n As Integer = Math.Max(1, _set.SheetsInNewWorkbook)
            For i As Integer = 1 To n
                xl.Worksheets.Add("Sheet" & i)
            Next
            Dim wb As New IWorkbook(_set, xl, "Book" & (_set.Books.Count + 1))
            _set.Books.Add(wb)
            Return wb
        End Function

        Public Function OpenFromStream(stream As Stream) As IWorkbook
            If stream Is Nothing Then
                Throw New ArgumentNullException("stream", "No workbook stream was given (is the embedded template missing?).")
            End If
            Dim xl As New XLWorkbook(stream)
            Dim wb As New IWorkbook(_set, xl, "Book" & (_set.Books.Count + 1))
            _set.Books.Add(wb)
            Return wb
        End Function

        Public Function Open(filename As String) As IWorkbook
            Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim wb As IWorkbook = OpenFromStream(fs)
                wb.FullName = filename
                Return wb
            End Using
        End Function

        Default Public ReadOnly Property Item(index As Integer) As IWorkbook
            Get
                Return _set.Books(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _set.Books.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IWorkbook) Implements IEnumerable(Of IWorkbook).GetEnumerator
            Return _set.Books.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class IWorkbook
        Friend ReadOnly XL As XLWorkbook
        Private ReadOnly _set As IWorkbookSet
        Private ReadOnly _sheetMap As New Dictionary(Of IXLWorksheet, IWorksheet)
        Private ReadOnly _worksheets As IWorksheets
        Private ReadOnly _sheets As ISheets
        Private ReadOnly _names As INames
        Private ReadOnly _styles As IStyles
        Private ReadOnly _windowInfo As New IWorkbookWindowInfo()
        Friend ActiveSheetWrapper As IWorksheet

        Friend Sub New(owner As IWorkbookSet, xl As XLWorkbook, name As String)
            _set = owner
            Me.XL = xl
            Me.Name = name
            _worksheets = New IWorksheets(Me)
            _sheets = New ISheets(Me)
            _names = New INames(Me, Nothing)
            _styles = New IStyles(Me)
        End Sub

        Public Property Name As String
        Public Property FullName As String
        Public Property PrecisionAsDisplayed As Boolean

        Public ReadOnly Property WorkbookSet As IWorkbookSet
            Get
                Return _set
            End Get
        End Property
        Public ReadOnly Property Worksheets As IWorksheets
            Get
                Return _worksheets
            End Get
        End Property
        Public ReadOnly Property Sheets As ISheets
            Get
                Return _sheets
            End Get
        End Property
        Public ReadOnly Property Names As INames
            Get
                Return _names
            End Get
        End Property
        Public ReadOnly Property Styles As IStyles
            Get
                Return _styles
            End Get
        End Property
        Public ReadOnly Property WindowInfo As IWorkbookWindowInfo
            Get
                Return _windowInfo
            End Get
        End Property

        ''' <summary>The active sheet (the first one unless another was selected).</summary>
        Public ReadOnly Property ActiveWorksheet As IWorksheet
            Get
                If ActiveSheetWrapper IsNot Nothing AndAlso Not ActiveSheetWrapper.IsDeleted Then Return ActiveSheetWrapper
                Dim all = OrderedSheets()
                If all.Count = 0 Then Return Nothing
                Return all(0)
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As ISheet
            Get
                Return ActiveWorksheet
            End Get
        End Property

        ''' <summary>The one wrapper for a ClosedXML sheet: the same object comes back on every call.</summary>
        Friend Function Wrap(xs As IXLWorksheet) As IWorksheet
            If xs Is Nothing Then Return Nothing
            Dim w As IWorksheet = Nothing
            If Not _sheetMap.TryGetValue(xs, w) Then
                w = New IWorksheet(Me, xs)
                _sheetMap(xs) = w
            End If
            Return w
        End Function

        Friend Sub Forget(xs As IXLWorksheet)
            _sheetMap.Remove(xs)
        End Sub

        Friend Function OrderedSheets() As List(Of IWorksheet)
            Return XL.Worksheets.OrderBy(Function(s) s.Position).Select(Function(s) Wrap(s)).ToList()
        End Function

        Friend Function FindSheet(name As String) As IWorksheet
            For Each s In OrderedSheets()
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets again every formula that mentions the token (a name or sheet name just defined), so
        ''' ClosedXML links the formula to it and later changes recompute it.
        ''' </summary>
        Friend Sub RelinkFormulas(token As String)
            If String.IsNullOrEmpty(token) Then Return
            For Each xs In XL.Worksheets
                For Each c In xs.CellsUsed(XLCellsUsedOptions.Contents, Function(x) x.HasFormula)
                    Dim f As String = c.FormulaA1
                    If f.IndexOf(token, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        c.FormulaA1 = f
                    End If
                Next
            Next
        End Sub

        Public Sub SaveAs(filename As String, format As FileFormat)
            FileWriter.Save(Me, filename, format)
            FullName = filename
        End Sub

        Public Sub Save()
            If String.IsNullOrEmpty(FullName) Then Throw New InvalidOperationException("The workbook has no file name.")
            SaveAs(FullName, FileWriter.FormatFromName(FullName))
        End Sub

        Public Sub SaveToStream(stream As Stream, format As FileFormat)
            FileWriter.Save(Me, stream, format)
        End Sub

        Public Sub Close()
            _set.Books.Remove(Me)
        End Sub
    End Class

    Public NotInheritable Class IWorkbookWindowInfo
        Public Property DisplayWorkbookTabs As Boolean = True
        Public Property DisplayHorizontalScrollBar As Boolean = True
        Public Property DisplayVerticalScrollBar As Boolean = True
    End Class

    Public NotInheritable Class IWorksheets
        Implements IEnumerable(Of IWorksheet)
        Private ReadOnly _wb As IWorkbook

        Friend Sub New(wb As IWorkbook)
            _wb = wb
        End Sub

        ''' <summary>Appends a new empty sheet named SheetN.</summary>
        Public Function Add() As IWorksheet
            Dim n As Integer = _wb.XL.Worksheets.Count + 1
            While _wb.FindSheet("Sheet" & n) IsNot Nothing
                n += 1
            End While
            Dim xs = _wb.XL.Worksheets.Add("Sheet" & n)
            Return _wb.Wrap(xs)
        End Function

        Default Public ReadOnly Property Item(index As Integer) As IWorksheet
            Get
                Return _wb.OrderedSheets()(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As IWorksheet
            Get
                Return _wb.FindSheet(name)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _wb.XL.Worksheets.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IWorksheet) Implements IEnumerable(Of IWorksheet).GetEnumerator
            Return _wb.OrderedSheets().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class ISheets
        Implements IEnumerable(Of ISheet)
        Private ReadOnly _wb As IWorkbook

        Friend Sub New(wb As IWorkbook)
            _wb = wb
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As ISheet
            Get
                Return _wb.OrderedSheets()(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As ISheet
            Get
                Return _wb.FindSheet(name)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _wb.XL.Worksheets.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ISheet) Implements IEnumerable(Of ISheet).GetEnumerator
            Return _wb.OrderedSheets().Cast(Of ISheet)().ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
