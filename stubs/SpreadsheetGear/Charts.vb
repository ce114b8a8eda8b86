' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Charts are kept in this stand-in's own model (ClosedXML has no chart API); the WorkbookView
' draws pie charts from it. They are not written to saved files.

Namespace SpreadsheetGear.Shapes

    ''' <summary>
    ''' Keeps charts as an in-memory model. Each worksheet's IShapes list owns the shapes that
    ''' AddChart creates, and each shape owns one IChart. SetSourceData rebuilds that chart's
    ''' series, one sub-range per column or per row. Points are made the first time they are
    ''' indexed, while Peek reads them without making any. IColorFormat records through Assigned
    ''' whether RGB was ever set.
    ''' </summary>
    Public NotInheritable Class IShapes
        Implements IEnumerable(Of IShape)
        Private ReadOnly _ws As IWorksheet
        Friend ReadOnly List As New List(Of IShape)

        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        ''' <summary>Adds a chart at the given position and size, in points.</summary>
        Public Function AddChart(left As Double, top As Double, width As Double, height As Double) As IShape
            Dim s As New IShape(_ws, left, top, width, height)
            List.Add(s)
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IShape) Implements IEnumerable(Of IShape).GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class IShape
        Private ReadOnly _ws As IWorksheet
        Private ReadOnly _chart As Charts.IChart

        Friend Sub New(ws As IWorksheet, left As Double, top As Double, width As Double, height As Double)
            _ws = ws
            Me.Left = left : Me.Top = top : Me.Width = width : Me.Height = height
            _chart = New Charts.IChart(ws)
        End Sub

        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double

        Public ReadOnly Property Chart As Charts.IChart
            Get
                Return _chart
            End Get
        End Property

        Public Sub Delete()
            _ws.Shapes.List.Remove(Me)
        End Sub
    End Class

    Public NotInheritable Class IColorFormat
        Friend Assigned As Boolean
        Private _rgb As Color
        Public Property RGB As Color
            Get
                Return _rgb
            End Get
            Set(value As Color)
                _rgb = value
                Assigned = True
            End Set
        End Property
    End Class

    Public NotInheritable Class IFillFormat
        Public ReadOnly Property ForeColor As New IColorFormat()
        Public ReadOnly Property BackColor As New IColorFormat()
        Public Property Visible As Boolean = True
    End Class

    Public NotInheritable Class ILineFormat
        Public ReadOnly Property ForeColor As New IColorFormat()
        Public Property Visible As Boolean = True
    End Class

End Namespace

Namespace SpreadsheetGear.Charts

    Public NotInheritable Class IChartFormat
        Public ReadOnly Property Fill As New Shapes.IFillFormat()
        Public ReadOnly Property Line As New Shapes.ILineFormat()
    End Class

    Public NotInheritable Class IChartArea
        Public ReadOnly Property Format As New IChartFormat()
    End Class

    Public NotInheritable Class IChart
        Private ReadOnly _ws As IWorksheet
        Private ReadOnly _series As New ISeriesCollection()

        Friend Sub New(ws As IWorksheet)
            _ws = ws
        End Sub

        Public Property ChartType As ChartType = ChartType.Pie
        Public Property HasLegend As Boolean
        Public ReadOnly Property ChartArea As New IChartArea()

        Public ReadOnly Property SeriesCollection As ISeriesCollection
            Get
                Return _series
            End Get
        End Property

        ''' <summary>One series per column (RowCol.Columns) or per row of the source range.</summary>
        Public Sub SetSourceData(source As IRange, rowCol As RowCol)
            _series.List.Clear()
            If rowCol = RowCol.Columns Then
                For c As Integer = 0 To source.ColumnCount - 1
                    _series.List.Add(New ISeries(_ws, source(0, c, source.RowCount - 1, c)))
                Next
            Else
                For r As Integer = 0 To source.RowCount - 1
                    _series.List.Add(New ISeries(_ws, source(r, 0, r, source.ColumnCount - 1)))
                Next
            End If
        End Sub
    End Class

    Public NotInheritable Class ISeriesCollection
        Friend ReadOnly List As New List(Of ISeries)
        Default Public ReadOnly Property Item(index As Integer) As ISeries
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public NotInheritable Class IDataLabels
        Public Property ShowValue As Boolean = True
        Public Property ShowPercentage As Boolean
        Public Property ShowCategoryName As Boolean
    End Class

    Public NotInheritable Class ISeries
        Private ReadOnly _ws As IWorksheet
        Private ReadOnly _points As IPoints

        Friend Sub New(ws As IWorksheet, values As IRange)
            _ws = ws
            Me.ValuesRange = values
            _points = New IPoints(Me)
        End Sub

        Friend ReadOnly ValuesRange As IRange
        Public Property XValues As Object
        Public Property HasDataLabels As Boolean
        Public ReadOnly Property DataLabels As New IDataLabels()
        Public Property Explosion As Integer

        Public ReadOnly Property Points As IPoints
            Get
                Return _points
            End Get
        End Property

        ''' <summary>The category labels: the cells XValues refers to (e.g. "=$B$5:$B$9").</summary>
        Friend Function CategoryRange() As IRange
            Dim s As String = TryCast(XValues, String)
            If String.IsNullOrEmpty(s) Then Return Nothing
            Try
                Return _ws.Cells(s.TrimStart("="c))
            Catch
                Return Nothing
            End Try
        End Function
    End Class

    Public NotInheritable Class IPoints
        Private ReadOnly _series As ISeries
        Private ReadOnly _points As New Dictionary(Of Integer, IPoint)
        Friend Sub New(series As ISeries)
            _series = series
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As IPoint
            Get
                Dim p As IPoint = Nothing
                If Not _points.TryGetValue(index, p) Then
                    p = New IPoint()
                    _points(index) = p
                End If
                Return p
            End Get
        End Property
        Friend Function Peek(index As Integer) As IPoint
            Dim p As IPoint = Nothing
            _points.TryGetValue(index, p)
            Return p
        End Function
    End Class

    Public NotInheritable Class IPoint
        Public ReadOnly Property Format As New IChartFormat()
        Public Property HasDataLabel As Boolean = True
    End Class

End Namespace
