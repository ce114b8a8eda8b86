' Abstract base for one worksheet of the cost proposal, holding the sheet, its layout rows and its
' naming properties. Build drives output by calling Calculate, ClearSheet, WriteHeader,
' BuildWorksheet, WriteTitle, FinishFormat and SetGridlines in that order, and subclasses fill in
' the empty hooks. Subclasses write cells through helpers that turn zero-based row and column
' numbers into addresses and formula strings. Named workbook styles are created lazily from
' StyleFlags combinations, and a per-schedule dictionary records cell addresses by name. Builder
' must be set before anything reads Caption, Model or the TOC link.
Imports SpreadsheetGear

Public MustInherit Class Schedule
    '=======================================================================================================
    '
    'Name
    '
    '=======================================================================================================
    Protected _Name As String
    '=======================================================================================================
    '
    'Properties
    '
    '=======================================================================================================
    Protected _Title As String
    Protected _ShortTitle As String
    Protected _Description As String
    ''' <summary>
    ''' Defaults to 100 and is replaced by LoadInfo when the schedule's XML element has a CalcOrder
    ''' attribute.
    ''' </summary>
    Protected _CalcOrder As Integer = 100
    ''' <summary>
    ''' When false, FinishFormat skips auto-fitting rows and columns.
    ''' </summary>
    Protected _AutoFormat As Boolean = True
    Protected _Builder As CostProposalBuilder
    Protected _Sequence As Integer
    Protected _HasMultiples As Boolean
    ''' <summary>
    ''' Set to True only as the last step of Build.
    ''' </summary>
    Protected _Built As Boolean
    '=======================================================================================================
    '
    'Worksheet we'll be writing to and its layout rows
    '
    '=======================================================================================================
    Protected ws As SpreadsheetGear.IWorksheet
    ''' <summary>
    ''' Row indexes are zero-based, as in SpreadsheetGear's Cells. Row 0 holds the TOC link and rows
    ''' 4 and 7 stay empty as spacers.
    ''' </summary>
    Protected TitleRow As Integer = 1
    Protected CompanyNameRow As Integer = 2
    Protected LocationRow As Integer = 3
    Protected DescriptionRow As Integer = 5
    Protected DateRangeRow As Integer = 6
    Protected HeaderRow = 8
    ''' <summary>
    ''' Data starts on the row right under the header, and GetSplitRow also uses this row as the
    ''' freeze point.
    ''' </summary>
    Protected FirstDataRow = 9
    Public Sub New(Optional ByVal Name As String = "")
        ' With no name given, the runtime class name is used, so each subclass built with
        ' MyBase.New() is named after its own class.
        If String.IsNullOrEmpty(Name) Then
            _Name = Me.GetType.Name
        Else
            _Name = Name
        End If

    End Sub
    '=======================================================================================================
    '
    'Builder and Model lookup properties
    '
    '=======================================================================================================
    Public Property Builder() As CostProposalBuilder
        Get
            Return _Builder
        End Get
        Set(ByVal value As CostProposalBuilder)
            _Builder = value
        End Set
    End Property
    Public ReadOnly Property Model() As CostModel
        Get
            Return Builder.Model
        End Get
    End Property
    '=======================================================================================================
    '
    'List of schedules affected by the values in this schedule.  VB name should be
    'used for built-in schedules.  Names of custom schedules should be surrounded by brackets,
    'such as "[My Custom Schedule]".
    '
    '=======================================================================================================
    Public Overridable ReadOnly Property AffectsSchedules() As String()
        Get
            Return {}
        End Get
    End Property
    '=======================================================================================================
    '
    'Worksheet we'll be writing to
    '
    '=======================================================================================================
    Public Property Worksheet() As SpreadsheetGear.IWorksheet
        Get
            Return ws
        End Get
        Set(ByVal value As SpreadsheetGear.IWorksheet)
            ws = value
        End Set
    End Property
    '=======================================================================================================
    '
    'Unique key for the schedule, in case of multiples
    '
    '=======================================================================================================
    Public Overridable ReadOnly Property Key() As String
        Get
            ' The sequence number is appended even for single schedules. Name "SchedB" with
            ' Sequence 0 gives "SchedB0".
            Return Name & Sequence
        End Get
    End Property
    '=======================================================================================================
    '
    'Name, Title, Caption, Description, CalcOrder properties
    'With lookup by Name and Sequence
    '
    '=======================================================================================================
    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Overridable Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property
    Public Overridable Property ShortTitle() As String
        Get
            ' When no short title is set, the full Title is used.
            If String.IsNullOrEmpty(_ShortTitle) Then
                Return Title
            Else
                Return _ShortTitle
            End If
        End Get
        Set(ByVal value As String)
            _ShortTitle = value
        End Set
    End Property
    Public Overridable Property CalcOrder() As Integer
        Get
            Return _CalcOrder
        End Get
        Set(ByVal value As Integer)
            _CalcOrder = value
        End Set
    End Property
    Public Property Description() As String
        Get
            ' When no description is set, the Title is used.
            If String.IsNullOrEmpty(_Description) Then
                Return Title
            Else
                Return _Description
            End If
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Public Property HasMultiples() As Boolean
        Get
            Return _HasMultiples
        End Get
        Set(ByVal value As Boolean)
            _HasMultiples = value
        End Set
    End Property
    Public Overridable ReadOnly Property Caption() As String
        Get
            Dim Value As String = Builder.NameToCaption(Name, False)
            ' Sequence is zero-based but displayed one-based, so the first of several copies ends
            ' in " (1)".
            If HasMultiples Then
                Return Value & " (" & Sequence + 1 & ")"
            Else
                Return Value
            End If
        End Get
    End Property
    Public Overridable ReadOnly Property FullCaption() As String
        Get
            ' Same as Caption except for the second argument passed to NameToCaption.
            Dim Value As String = Builder.NameToCaption(Name, True)
            If HasMultiples Then
                Return Value & " (" & Sequence + 1 & ")"
            Else
                Return Value
            End If
        End Get
    End Property
    Public Property Sequence() As Integer
        Get
            Return _Sequence
        End Get
        Set(ByVal value As Integer)
            _Sequence = value
        End Set
    End Property
    Public Property Built() As Boolean
        Get
            Return _Built
        End Get
        Set(ByVal value As Boolean)
            _Built = value
        End Set
    End Property
    'For multiples, such as B-1 and B-2, some might want to calculate differently
    'based on whether they're in the G&A pool or the maintenance pool.
    Public ReadOnly Property RateType() As RateTypeEnum
        Get
            ' This property is not overridable, so every schedule reports None.
            Return RateTypeEnum.None
        End Get
    End Property

    '=======================================================================================================
    '
    'Whether to show gridlines on the worksheet.  The default is false, which means if you
    'want to show gridlines for a particular schedule, you'd have to override this to "True".
    '
    '=======================================================================================================
    Public Overridable ReadOnly Property ShowGridlines() As Boolean
        Get
            Return False
        End Get
    End Property

    '=======================================================================================================
    '
    'Processing methods
    '
    '=======================================================================================================
    Public Overridable Sub Build()
        ' Calculate runs before the sheet is cleared. WriteTitle runs after BuildWorksheet because
        ' it sizes its merged title cells from the columns the data already uses. Auto-fit comes
        ' after all content is written.
        Calculate()
        ClearSheet()
        WriteHeader()
        BuildWorksheet()
        WriteTitle()
        FinishFormat()
        SetGridlines()
        Built = True
    End Sub
    Public Overridable Sub ClearSheet()
        ' Sheet-level names are removed along with the cells, so a rebuild can add the same names
        ' again.
        ws.UsedRange.Clear()
        For Each n As SpreadsheetGear.IName In ws.Names
            n.Delete()
        Next

    End Sub
    Public Overridable Sub Calculate()
    End Sub
    Public Overridable Sub WriteHeader()
    End Sub
    Public Overridable Sub BuildWorksheet()
    End Sub
    Public Overridable Sub FinishFormat()
        If _AutoFormat Then AutoFitAll()
    End Sub
    Public Overridable Sub SetGridlines()
        ' Each sheet's gridline display follows ShowGridlines, which is False unless a subclass
        ' overrides it.
        ws.WindowInfo.DisplayGridlines = ShowGridlines
    End Sub
    Public Sub AutoFitAll()
        ws.UsedRange.Rows.AutoFit()
        ws.UsedRange.Columns.AutoFit()
    End Sub

    Protected Overridable Sub AddTOCLink()
        ws.Hyperlinks.Add(ws.Cells(0, 0), "", adr(Builder.GetScheduleByKey("_TOC")), _
                          "Table of Contents", "TOC")
        ws.Cells(0, 0).HorizontalAlignment = HAlign.Left
        ws.Cells(0, 0).Font.Size = 7.5
    End Sub

    Protected Overridable Sub WriteTitle()
        ' The width is captured before the TOC link is added and is never narrower than 3. For a
        ' sheet whose used range covers three columns, the title merges run from FirstCol to
        ' column 3.
        Dim maxcol As Integer = Math.Max(ws.UsedRange.ColumnCount, 3)
        ' Write the TOC link
        AddTOCLink()
        ' The caption goes on the right of the merged title row. The next three rows hold formulas
        ' on the workbook names CompanyName, Location and DateRange, so every sheet shows the same
        ' values.
        ws.Cells(TitleRow, FirstCol).Value = FullCaption
        ws.Cells(TitleRow, FirstCol).Font.Bold = True
        ws.Cells(TitleRow, FirstCol, TitleRow, maxcol).Merge()
        ws.Cells(TitleRow, FirstCol, TitleRow, maxcol).HorizontalAlignment = HAlign.Right
        ws.Cells(CompanyNameRow, FirstCol).Formula = "=CompanyName"
        ws.Cells(CompanyNameRow, FirstCol).Font.Bold = True
        ws.Cells(CompanyNameRow, FirstCol, CompanyNameRow, maxcol).Merge()
        ws.Cells(CompanyNameRow, FirstCol, CompanyNameRow, maxcol).HorizontalAlignment = HAlign.Center
        ws.Cells(LocationRow, FirstCol).Formula = "=Location"
        ws.Cells(LocationRow, FirstCol).Font.Bold = True
        ws.Cells(LocationRow, FirstCol, LocationRow, maxcol).Merge()
        ws.Cells(LocationRow, FirstCol, LocationRow, maxcol).HorizontalAlignment = HAlign.Center
        ws.Cells(DateRangeRow, FirstCol).Formula = "=DateRange"
        ws.Cells(DateRangeRow, FirstCol).Font.Bold = True
        ws.Cells(DateRangeRow, FirstCol, DateRangeRow, maxcol).Merge()
        ws.Cells(DateRangeRow, FirstCol, DateRangeRow, maxcol).HorizontalAlignment = HAlign.Center
        ws.Cells(DescriptionRow, FirstCol).Value = Title
        ws.Cells(DescriptionRow, FirstCol).Font.Bold = True
        ws.Cells(DescriptionRow, FirstCol, DescriptionRow, maxcol).Merge()
        ws.Cells(DescriptionRow, FirstCol, DescriptionRow, maxcol).WrapText = True
        ws.Cells(DescriptionRow, FirstCol, DescriptionRow, maxcol).HorizontalAlignment = HAlign.Center

    End Sub
    '=======================================================================================================
    '
    'Common cell references and formulas
    '
    '=======================================================================================================
    'Convenience methods that replace ws.Cells(row, col).Address with adr(row,col), for
    'local address or adr(sheet,row,col) for some other sheet:
    Protected Function adr(ByVal Row As Integer, ByVal Column As Integer) As String
        ' Local address on this schedule's sheet, without a sheet prefix.
        Return ws.Cells(Row, Column).Address
    End Function
    Protected Function adr(ByVal Sheet As SpreadsheetGear.IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        ' The sheet name is wrapped in single quotes so names with spaces or dashes still parse in
        ' a formula.
        Return String.Format("'{0}'!{1}", Sheet.Name, Sheet.Cells(Row, Column).Address)
    End Function
    Protected Function adr(ByVal Sheet As SpreadsheetGear.IWorksheet) As String
        ' Used as a hyperlink target, this points at the top-left cell of the given sheet.
        Return adr(Sheet, 0, 0)
    End Function
    Protected Function adr(ByVal Schedule As Schedule) As String
        Return adr(Schedule.Worksheet)
    End Function
    Protected Function adr(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        Return ws.Cells(R1, C1, R2, C2).Address
    End Function
    Protected Function adr(ByVal Sheet As SpreadsheetGear.IWorksheet, ByVal Address As String) As String
        Return String.Format("'{0}'!{1}", Sheet.Name, Address)
    End Function
    'Most common formulas
    Protected Function fSum(ByVal R1 As Integer, ByVal C1 As Integer, _
        Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1)
        ' A missing or smaller end point collapses to the start. fSum(9, 2) sums the single cell
        ' at row 9, column 2, and fSum(9, 2, 12, 2) sums rows 9 through 12 of that column.
        If R2 < R1 Then R2 = R1
        If C2 < C1 Then C2 = C1
        Return String.Format("=SUM({0})", ws.Cells(R1, C1, R2, C2).Address)
    End Function
    '------ANOTHER SUM FUNCTION------
    '>>>>>>We are Overloading the fSum Function<<<<<<<<
    'Takes a list of integers and returns cell addresses
    Protected Function fSum(ByVal Row As Integer, ByVal Cols As List(Of Integer)) As String
        ' Returns an empty string when there is nothing to sum. A run of consecutive columns
        ' becomes one SUM range: [1, 2, 3] on row 9 gives a SUM over columns 1 to 3. A gapped list
        ' such as [1, 3, 5] becomes "=" followed by the three addresses joined with "+".
        If Row < 0 OrElse Cols Is Nothing OrElse Cols.Count = 0 Then
            Return String.Empty
        ElseIf IsContiguous(Cols) Then
            Return fSum(Row, Cols(0), Row, Cols(Cols.Count - 1))
        Else
            Dim sb As New System.Text.StringBuilder
            sb.Append("=")
            For c = 0 To Cols.Count - 1
                If c > 0 Then sb.Append("+")
                sb.Append(ws.Cells(Row, Cols(c)).Address)
            Next
            Return sb.ToString

        End If
    End Function
    '-----THE CLASS 'SUM' FUNCTION-------
    'Once check returns false this code is executed
    'Below initiates the loop with a separator for each integer, excluding first cell
    'Example: '+C10+C20+C30'
    'We are only appending the appropriate row identifier, column number is given
    Protected Function fSum(ByVal Rows As List(Of Integer), ByVal Col As Integer) As String
        ' This is the column-wise twin of the previous overload. Rows [9, 10, 11] give one SUM
        ' range, while [9, 20] gives the two addresses joined with "+".
        If Col < 0 OrElse Rows Is Nothing OrElse Rows.Count = 0 Then
            Return String.Empty
        ElseIf IsContiguous(Rows) Then
            Return fSum(Rows(0), Col, Rows(Rows.Count - 1), Col)
        Else
            Dim sb As New System.Text.StringBuilder
            sb.Append("=")
            For r As Integer = 0 To Rows.Count - 1
                If r > 0 Then sb.Append("+")
                sb.Append(ws.Cells(Rows(r), Col).Address)
            Next
            Return sb.ToString
        End If
    End Function
    '--------UPDATED 'fADD' FUNCTION--------
    'R1, C1 is the 'base' cell that is always added to the other cell
    'R2, C2 defaults to the base cell when not given
    Protected Overloads Function fAdd(ByVal R1 As Integer, ByVal C1 As Integer, _
        Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1)
        ' Only the omitted half of the second cell is copied from the first. fAdd(9, 2, 12) adds
        ' row 9 and row 12 of column 2, and fAdd(9, 2) adds the cell to itself.
        If R2 < 0 Then R2 = R1 'catch in case R2 doesn't equal anything
        If C2 < 0 Then C2 = C1 '^
        Return String.Format("={0}+{1}", ws.Cells(R1, C1).Address, ws.Cells(R2, C2).Address)

    End Function
    Protected Function fDiff(ByVal R1 As Integer, ByVal C1 As Integer, _
        Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1)
        ' Defaults work as in fAdd. fDiff(9, 2, 10) subtracts the cell at row 10 from the cell at
        ' row 9 in column 2.
        If R2 < 0 Then R2 = R1
        If C2 < 0 Then C2 = C1
        Return String.Format("={0}-{1}", ws.Cells(R1, C1).Address, ws.Cells(R2, C2).Address)
    End Function
    Protected Function fDiv(ByVal R1 As Integer, ByVal C1 As Integer, _
        ByVal R2 As Integer, ByVal C2 As Integer)
        ' The second cell is the divisor. The IF returns 0 instead of a division error when the
        ' divisor is zero, which SchedA relies on for pools whose base is still 0.
        Return String.Format("=if({1}=0,0,{0}/{1})", _
            ws.Cells(R1, C1).Address, ws.Cells(R2, C2).Address)
    End Function
    Protected Function fMult(ByVal R1 As Integer, ByVal C1 As Integer, _
    ByVal R2 As Integer, ByVal C2 As Integer)
        Return String.Format("={0}*{1}", _
            ws.Cells(R1, C1).Address, ws.Cells(R2, C2).Address)
    End Function
    Protected Function fRef(ByVal Row As Integer, ByVal Column As Integer) As String
        ' The cross-sheet overloads prefix the quoted sheet name, and the range overload yields an
        ' "=" plus a multi-cell address.
        Return "=" & adr(Row, Column)
    End Function
    Protected Function fRef(ByVal Sheet As SpreadsheetGear.IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        Return "=" & adr(Sheet, Row, Column)
    End Function
    Protected Function fRef(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        Return "=" & adr(R1, C1, R2, C2)
    End Function
    Protected Function fRef(ByVal Sheet As SpreadsheetGear.IWorksheet, ByVal Address As String) As String
        Return "=" & adr(Sheet, Address)
    End Function
    Public Function Indent(ByVal Text As String, ByVal Level As Integer) As String

        If Level <= 0 Then
            Return Text
        Else
            Dim sb As New System.Text.StringBuilder
            ' Each level adds four spaces, so Level 1 prefixes four spaces and a zero or negative
            ' level returns the text unchanged.
            sb.Append(" "c, Level * 4)
            sb.Append(Text)
            Return sb.ToString
        End If

    End Function
    Public Function RefKey(ByVal Format As String, ByVal ParamArray Parms() As Object) As String
        'This could get fancy, but for now it's a plain format.
        Return String.Format(Format, Parms)
    End Function
    Public Function fNamedRef(ByVal Sheet As SpreadsheetGear.IWorksheet, ByVal Format As String, ByVal ParamArray Parms() As Object) As String
        ' Builds a cross-sheet reference to a named cell. The format "ClaimedBase{0}" with a
        ' pool's RefName becomes "=" plus the quoted sheet name, "!", "ClaimedBase" and the
        ' RefName.
        Return "='" & Sheet.Name & "'!" & RefKey(Format, Parms)
    End Function
    '=======================================================================================================
    '
    'Style routines
    '
    '=======================================================================================================
    Default Public ReadOnly Property Style(ByVal Flags As StyleFlags) As Object
        Get
            ' The style's name is the flag value's text, so each distinct combination of flags
            ' maps to one workbook style, created on first use and then shared by every sheet in
            ' the workbook.
            Dim SName As String = Flags.ToString
            If Worksheet.Workbook.Styles(SName) Is Nothing Then
                AddStyle(SName, Flags)
            End If
            Return Worksheet.Workbook.Styles(SName)
        End Get
    End Property
    Public Sub SetStyle(ByVal Range As SpreadsheetGear.IRange, ByVal Style As StyleFlags)
        Dim SName As String = Style.ToString
        ' Same lookup-or-create rule as the default Style property, applied directly to a range.
        If Worksheet.Workbook.Styles(SName) Is Nothing Then
            AddStyle(SName, Style)
        End If
        Range.Style = Worksheet.Workbook.Styles(SName)

    End Sub
    Public Sub SetStyle(ByVal Row As Integer, ByVal Column As Integer, ByVal Style As StyleFlags)
        SetStyle(ws.Cells(Row, Column), Style)
    End Sub
    Public Sub SetStyle(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer, ByVal Style As StyleFlags)
        SetStyle(ws.Cells(R1, C1, R2, C2), Style)
    End Sub
    Public Sub AddStyle(ByVal Name As String, ByVal Flags As StyleFlags)
        ' Add the style to the workbook
        Dim s As SpreadsheetGear.IStyle = Worksheet.Workbook.Styles.Add(Name)
        ' Set the individual flags
        If (Flags And StyleFlags.Bold) <> 0 Then s.Font.Bold = True
        If (Flags And StyleFlags.Italic) <> 0 Then s.Font.Italic = True
        If (Flags And StyleFlags.Underline) <> 0 Then s.Font.Underline = UnderlineStyle.Single

        ' Checks run in a fixed order, so when conflicting flags are combined the later one wins.
        ' Left with Right gives Right, Currency with Percentage gives Percentage, and Total
        ' overrides the single top border set by Subtotal with its own top and double bottom
        ' borders.
        If (Flags And StyleFlags.Left) <> 0 Then s.HorizontalAlignment = HAlign.Left
        If (Flags And StyleFlags.Center) <> 0 Then s.HorizontalAlignment = HAlign.Center
        If (Flags And StyleFlags.Right) <> 0 Then s.HorizontalAlignment = HAlign.Right

        If (Flags And StyleFlags.Top) <> 0 Then s.VerticalAlignment = VAlign.Top
        If (Flags And StyleFlags.Middle) <> 0 Then s.VerticalAlignment = VAlign.Center
        If (Flags And StyleFlags.Bottom) <> 0 Then s.VerticalAlignment = VAlign.Bottom

        If (Flags And StyleFlags.Currency) <> 0 Then s.NumberFormat = FormatStrings.Currency
        If (Flags And StyleFlags.Percentage) <> 0 Then s.NumberFormat = FormatStrings.Percentage
        If (Flags And StyleFlags.Date) <> 0 Then s.NumberFormat = FormatStrings.StandardDate

        If (Flags And StyleFlags.Subtotal) <> 0 Then s.Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
        If (Flags And StyleFlags.Total) <> 0 Then
            s.Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
            s.Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        End If
    End Sub
    '=======================================================================================================
    '
    'Alter schedule parameters from the interface
    '
    '=======================================================================================================
    Public Sub LoadInfo()
        ' Nothing happens unless a Builder with ScheduleInfo is set and the schedule has a name.
        ' The "s" prefix in the XPath is resolved through the builder's namespace manager.
        If _Builder IsNot Nothing AndAlso _Builder.ScheduleInfo IsNot Nothing _
             AndAlso Not String.IsNullOrEmpty(Name) Then
            Dim xSchedule As System.Xml.XmlElement = _Builder.ScheduleInfo.SelectSingleNode( _
                 String.Format("s:Schedule[@Name='{0}']", Name), _Builder.NamespaceManager)
            If xSchedule IsNot Nothing Then
                ' A CalcOrder attribute that is not an integer makes Integer.Parse throw.
                If xSchedule.HasAttribute("CalcOrder") Then _CalcOrder = Integer.Parse(xSchedule.GetAttribute("CalcOrder"))
                ' Missing child elements set these to "". The ShortTitle and Description getters
                ' then fall back to Title.
                Title = XMLUtil.NodeValue(xSchedule, "s:Title", _Builder.NamespaceManager, "")
                ShortTitle = XMLUtil.NodeValue(xSchedule, "s:ShortTitle", _Builder.NamespaceManager, "")
                Description = XMLUtil.NodeValue(xSchedule, "s:Description", _Builder.NamespaceManager, "")
            End If
        End If

    End Sub
    '=======================================================================================================
    '
    'Utility functions
    '
    '=======================================================================================================
    Protected Function IsContiguous(ByVal List As List(Of Integer)) As Boolean
        Dim Result As Boolean = True
        ' True only when each item is exactly one more than the one before. [3, 4, 5] passes, [3,
        ' 2, 1] and [3, 5] fail, and a list of zero or one item passes.
        For I As Integer = 1 To List.Count - 1
            If List(I) <> List(I - 1) + 1 Then ' is not contiguous
                Result = False
                Exit For
            End If
        Next
        Return Result
    End Function
    '=======================================================================================================
    '
    'Keep track of references to cells.  Because we have Add Refs, I'm wondering if we even need a GetRef
    'We can Add to the Builder's ref list and get it from there.
    '
    '=======================================================================================================
    Protected CellRefs As Dictionary(Of String, String)
    Protected FirstRow As Integer = 1
    Protected FirstCol As Integer = 1
    Protected r As Integer = 0
    Public Sub AddRef(ByVal Name As String, ByVal Row As Integer, ByVal Col As Integer)
        ' The dictionary is created on the first AddRef. Adding an existing name replaces its
        ' address instead of throwing.
        If CellRefs Is Nothing Then CellRefs = New Dictionary(Of String, String)
        If CellRefs.ContainsKey(Name) Then
            CellRefs.Item(Name) = adr(Row, Col)
        Else
            CellRefs.Add(Name, adr(Row, Col))
        End If
    End Sub
    ''' <summary>
    ''' Collects the local addresses of every key that starts with Pattern. The result is an empty
    ''' list when nothing has been added or nothing matches.
    ''' </summary>
    Public Function GetRefs(ByVal Pattern As String) As List(Of String)
        Dim Result As New List(Of String)
        If CellRefs IsNot Nothing Then
            For Each k As String In CellRefs.Keys
                If k.StartsWith(Pattern) Then
                    Result.Add(CellRefs(k))
                End If
            Next

        End If
        Return Result
    End Function
    Public Function GetRef(ByVal Name As String, _
                            Optional ByVal Local As Boolean = True) As String
        ' An unknown name gives an empty string. The non-local form prefixes the schedule's
        ' Caption, in quotes, as the sheet name.
        If CellRefs Is Nothing OrElse Not CellRefs.ContainsKey(Name) Then
            Return String.Empty
        ElseIf Local Then
            Return CellRefs.Item(Name)
        Else
            Return String.Format("'{0}'!{1}", Caption, CellRefs.Item(Name))
        End If
    End Function
    '=======================================================================================================
    '
    'Highlight cells with formulas and clear the highlight
    '
    '=======================================================================================================
    Public Overridable Sub Highlight()
        Dim FormulaColor As SpreadsheetGear.Drawing.Color = SpreadsheetGear.Drawing.Color.FromArgb(255, 235, 156)
        Dim SumColor As SpreadsheetGear.Drawing.Color = SpreadsheetGear.Drawing.Color.FromArgb(149, 196, 201)
        ' Formulas containing an arithmetic operator or SUM after the "=" get the second colour,
        ' and plain references such as "=CompanyName" get the first. The IF formulas from fDiv
        ' contain "/" and so get the second colour.
        Dim rxSum As New System.Text.RegularExpressions.Regex( _
            "=.*(\+|\-|\/|\*|SUM)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        For r As Integer = 0 To ws.UsedRange.RowCount
            For c As Integer = 0 To ws.UsedRange.ColumnCount
                If ws.Cells(r, c).HasFormula Then
                    If rxSum.IsMatch(ws.Cells(r, c).Formula) Then
                        ws.Cells(r, c).Interior.Color = SumColor
                    Else
                        ws.Cells(r, c).Interior.Color = FormulaColor
                    End If
                End If
            Next
        Next
    End Sub
    Public Overridable Sub ClearHighlight()
        ' An alpha of 0 makes the fill transparent, removing the highlight.
        ws.UsedRange.Interior.Color = SpreadsheetGear.Drawing.Color.FromArgb(0, 255, 255, 255)
    End Sub

    'What was this for, anyway?
    Public Overridable Sub WriteNA(Optional ByVal Row As Integer = 12, _
            Optional ByVal StartCol As Integer = 1, Optional ByVal EndCol As Integer = 6)
        ' An end column before the start is pushed to one past it, so the merged block always
        ' spans at least two cells. The defaults merge row 12 from column 1 to column 6.
        If EndCol < StartCol Then EndCol = StartCol + 1
        ws.Cells(Row, StartCol).Value = "N/A"
        ws.Cells(Row, StartCol, Row, EndCol).Font.Bold = True
        ' The marker's font is twice the size set in My.Settings.FontSize.
        ws.Cells(Row, StartCol, Row, EndCol).Font.Size = My.Settings.FontSize * 2
        ws.Cells(Row, StartCol, Row, EndCol).HorizontalAlignment = HAlign.Center
        ws.Cells(Row, StartCol, Row, EndCol).Merge()
    End Sub
    '=======================================================================================================
    '
    'Freeze panes and get/set row and col
    '
    '=======================================================================================================
    Public Sub FreezePanes()
        If Not ws.WindowInfo.FreezePanes Then
            ' Only a selection still at the top-left corner is moved, to the cell from GetSplitRow
            ' and GetSplitCol, before freezing. A cell the user has already picked is left as it
            ' is.
            If ws.WindowInfo.ActiveCell.Row = 0 AndAlso Worksheet.WindowInfo.ActiveCell.Column = 0 Then
                Worksheet.Cells(adr(GetSplitRow, GetSplitCol)).Select()
            End If
            Worksheet.WindowInfo.FreezePanes = True
        End If
    End Sub
    Public Sub UnfreezePanes()
        If ws.WindowInfo.FreezePanes Then

            ws.WindowInfo.FreezePanes = False
        End If

    End Sub
    Public ReadOnly Property PanesFrozen() As Boolean
        Get
            Return ws.WindowInfo.FreezePanes
        End Get
    End Property
    Protected Overridable Function GetSplitRow() As Integer
        ' Subclasses override these to change where FreezePanes places the selection. The defaults
        ' are the first data row and column 1.
        Return FirstDataRow
    End Function
    Protected Overridable Function GetSplitCol() As Integer
        Return 1
    End Function
End Class
