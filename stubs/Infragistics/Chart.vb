' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraChart: appearance bags and a GDI+ column / pie chart drawn from a DataTable.

Imports System.Data
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles

Namespace Infragistics.UltraChart.Shared.Styles

    Public Enum AxisIntervalType
        Auto = 0
    End Enum

    Public Enum AxisLabelLayoutBehaviors
        Auto = 1
    End Enum

    Public Enum AxisTickStyle
        Smart = 2
    End Enum

    ''' <summary>
    ''' Only five chart types exist in this stub. Infragistics' ChartType also has others, such as
    ''' line and area charts.
    ''' </summary>
    Public Enum ChartType
        ColumnChart = 2
        PieChart = 4
        ColumnChart3D = 10
        PieChart3D = 11
        DoughnutChart = 12
    End Enum

    Public Enum ColorModels
        CustomSkin = 3
    End Enum

    Public Enum LineDrawStyle
        Dot = 2
    End Enum

    Public Enum PaintElementType
        None = 0
    End Enum

    Public Enum TextOrientation
        Horizontal = 0
        VerticalLeftFacing = 1
    End Enum

End Namespace

Namespace Infragistics.UltraChart.Resources.Appearance

    Public Class PaintElement
        Public Sub New()
        End Sub
        Public Property ElementType As PaintElementType
        Public Property Fill As Color
    End Class

    ''' <summary>
    ''' This GradientEffect has no settings, and nothing reads Effects in this stub, so adding one
    ''' changes no drawing. Columns always get a fixed horizontal gradient and pie slices a solid
    ''' fill. In Infragistics, a gradient effect shades the chart's elements.
    ''' </summary>
    Public Class GradientEffect
        Public Sub New()
        End Sub
    End Class

    Public Class EffectsCollection
        Private ReadOnly _list As New List(Of Object)
        Public Sub Add(effect As Object)
            _list.Add(effect)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
    End Class

    Public Class EffectsAppearance
        Public ReadOnly Property Effects As New EffectsCollection()
    End Class

    Public Class LabelLayoutAppearance
        Public Property Behavior As AxisLabelLayoutBehaviors
    End Class

    Public Class AxisSeriesLabelAppearance
        Public Property Font As Font
        Public Property FontColor As Color
        Public Property HorizontalAlign As StringAlignment
        Public Property VerticalAlign As StringAlignment
        Public ReadOnly Property Layout As New LabelLayoutAppearance()
        Public Property Orientation As TextOrientation
        Public Property FormatString As String
        Public Property Visible As Boolean = True
    End Class

    Public Class AxisLabelAppearance
        Public ReadOnly Property SeriesLabels As New AxisSeriesLabelAppearance()
        Public Property ItemFormatString As String
        Public Property Font As Font
        Public Property FontColor As Color = Color.Black
        Public Property HorizontalAlign As StringAlignment
        Public Property VerticalAlign As StringAlignment
        Public ReadOnly Property Layout As New LabelLayoutAppearance()
        Public Property Orientation As TextOrientation
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>
    ''' Nothing in this stub's drawing reads these gridline settings. The grid is always a dotted
    ''' Gainsboro line at each Y step. Infragistics draws the gridlines with the colour, style,
    ''' alpha and visibility set here.
    ''' </summary>
    Public Class GridlinesAppearance
        Public Property AlphaLevel As Byte = 255
        Public Property Color As Color = Color.Gainsboro
        Public Property DrawStyle As LineDrawStyle
        Public Property Visible As Boolean = True
    End Class

    Public Class AxisItem
        Public ReadOnly Property Labels As New AxisLabelAppearance()
        Public ReadOnly Property MajorGridLines As New GridlinesAppearance()
        Public ReadOnly Property MinorGridLines As New GridlinesAppearance() With {.Visible = False}
        Public Property LineThickness As Integer = 1
        Public Property TickmarkStyle As AxisTickStyle
        Public Property TickmarkIntervalType As AxisIntervalType
        Public Property TickmarkInterval As Double
        Public Property Visible As Boolean = True
    End Class

    Public Class AxisAppearance
        Public ReadOnly Property X As New AxisItem()
        Public ReadOnly Property X2 As New AxisItem() With {.Visible = False}
        Public ReadOnly Property Y As New AxisItem()
        Public ReadOnly Property Y2 As New AxisItem() With {.Visible = False}
        Public ReadOnly Property Z As New AxisItem() With {.Visible = False}
        Public ReadOnly Property Z2 As New AxisItem() With {.Visible = False}
        Public Property BackColor As Color = Color.Transparent
        ''' <summary>
        ''' The axis BackColor and PE are not painted by this stub; only the control's BackColor
        ''' fills the background. Infragistics fills the axis area from them.
        ''' </summary>
        Public Property PE As PaintElement
    End Class

    Public Class ChartTextAppearance
        Public Sub New()
        End Sub
        Public Property ItemFormatString As String
        Public Property Visible As Boolean
        Public Property ChartTextFont As Font
        Public Property Column As Integer = -2
        Public Property Row As Integer = -2
    End Class

    Public Class ChartTextCollection
        Implements IEnumerable(Of ChartTextAppearance)
        Private ReadOnly _list As New List(Of ChartTextAppearance)
        Public Function Add(item As ChartTextAppearance) As Integer
            _list.Add(item)
            Return _list.Count - 1
        End Function
        Public Sub Clear()
            _list.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ChartTextAppearance
            Get
                Return _list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ChartTextAppearance) Implements IEnumerable(Of ChartTextAppearance).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class ColumnChart3DAppearance
        Public Property ColumnSpacing As Integer
    End Class

    Public Class ColumnChartAppearance
        Inherits ColumnChart3DAppearance
        Public Sub New()
        End Sub
        Public ReadOnly Property ChartText As New ChartTextCollection()
    End Class

    Public Class PieLabelAppearance
        Public Property Visible As Boolean = True
        Public Property FormatString As String
    End Class

    Public Class PieChartAppearance
        Public ReadOnly Property ChartText As New ChartTextCollection()
        Public ReadOnly Property Labels As New PieLabelAppearance()
    End Class

    Public Class TitleAppearance
        Public Property Text As String
        Public Property FontSizeBestFit As Boolean
        Public Property HorizontalAlign As StringAlignment = StringAlignment.Near
        Public Property Font As Font
        Public Property Visible As Boolean = True
    End Class

    Public Class TooltipAppearance
        Public Property FormatString As String
        Public Property HighlightFillColor As Color
        Public Property HighlightOutlineColor As Color
    End Class

    Public Class LegendAppearance
        Public Property Visible As Boolean
    End Class

    ''' <summary>
    ''' ModelStyle and AlphaLevel are ignored in this stub, and series and slices always take the
    ''' fixed Palette colours. In Infragistics, these settings choose the colour model and
    ''' transparency.
    ''' </summary>
    Public Class ColorAppearance
        Public Property AlphaLevel As Byte = 255
        Public Property ModelStyle As ColorModels
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinChart

    ''' <summary>
    ''' Draws DataSource (DataTable/DataView/list): column charts (rows = categories from the first text
    ''' column, numeric columns = series) or a pie (first numeric column, labelled by the first text column).
    ''' </summary>
    Public Class UltraChart
        Inherits Control
        Implements ISupportInitialize

        Private _chartType As ChartType = ChartType.ColumnChart
        Private _dataSource As Object
        Private _columnChart As ColumnChartAppearance = New ColumnChartAppearance()
        Private _pieChart As PieChartAppearance = New PieChartAppearance()

        Private ReadOnly _hits As New List(Of KeyValuePair(Of GraphicsPath, String))
        Private ReadOnly _tip As New ToolTip()
        Private _tipText As String

        Private Sub AddHit(path As GraphicsPath, value As Double, label As String, series As String)
            Dim fmt As String = If(String.IsNullOrEmpty(_tooltips.FormatString), "<DATA_VALUE:#,##0.##>", _tooltips.FormatString)
            Dim text As String = FormatValue(value, fmt).Replace("<ITEM_LABEL>", label).Replace("<SERIES_LABEL>", series)
            _hits.Add(New KeyValuePair(Of GraphicsPath, String)(path, text))
        End Sub

        ''' <summary>Shows Tooltips.FormatString for the column or slice under the mouse.</summary>
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim text As String = Nothing
            For Each h As KeyValuePair(Of GraphicsPath, String) In _hits
                If h.Key.IsVisible(e.Location) Then text = h.Value : Exit For
            Next
            If text <> _tipText Then
                _tipText = text
                _tip.SetToolTip(Me, text)
            End If
        End Sub

        Private Shared ReadOnly Palette As Color() = {Color.FromArgb(79, 129, 189), Color.FromArgb(192, 80, 77), Color.FromArgb(155, 187, 89),
            Color.FromArgb(128, 100, 162), Color.FromArgb(75, 172, 198), Color.FromArgb(247, 150, 70), Color.FromArgb(44, 77, 117),
            Color.FromArgb(119, 44, 42), Color.FromArgb(95, 117, 48), Color.FromArgb(77, 59, 98), Color.FromArgb(39, 106, 124), Color.FromArgb(182, 87, 8)}

        Public Sub New()
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            Me.BackColor = Color.White
        End Sub

        Public Property ChartType As ChartType
            Get
                Return _chartType
            End Get
            Set(value As ChartType)
                _chartType = value
                Invalidate()
            End Set
        End Property
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Invalidate()
            End Set
        End Property
        Public Property ColumnChart As ColumnChartAppearance
            Get
                Return _columnChart
            End Get
            Set(value As ColumnChartAppearance)
                _columnChart = If(value, New ColumnChartAppearance())
                Invalidate()
            End Set
        End Property
        Public Property PieChart As PieChartAppearance
            Get
                Return _pieChart
            End Get
            Set(value As PieChartAppearance)
                _pieChart = If(value, New PieChartAppearance())
                Invalidate()
            End Set
        End Property
        Public ReadOnly Property Axis As New AxisAppearance()
        Public ReadOnly Property TitleTop As New TitleAppearance()
        Public ReadOnly Property Tooltips As New TooltipAppearance()
        Public ReadOnly Property Legend As New LegendAppearance()
        Public ReadOnly Property ColorModel As New ColorAppearance()
        Public ReadOnly Property Effects As New EffectsAppearance()

        ''' <summary>Back to a column chart; the column chart's chart-text entries are kept.</summary>
        Public Sub ResetChartType()
            _chartType = ChartType.ColumnChart
            Invalidate()
        End Sub
        Public Sub ResetData()
            Invalidate()
        End Sub
        Public Sub ResetDataSource()
            _dataSource = Nothing
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ' ------------------------------------------------------------ data

        Private Class ChartData
            Public Labels As New List(Of String)
            Public SeriesNames As New List(Of String)
            Public Values As New List(Of Double())   ' one array per row (category), one value per series
        End Class

        Private Function ReadData() As ChartData
            Dim d As New ChartData()
            Dim table As DataTable = Nothing
            Dim rows As IEnumerable = Nothing
            If TypeOf _dataSource Is DataTable Then
                table = CType(_dataSource, DataTable)
                rows = table.DefaultView
            ElseIf TypeOf _dataSource Is DataView Then
                table = CType(_dataSource, DataView).Table
                rows = CType(_dataSource, DataView)
            ElseIf TypeOf _dataSource Is DataSet AndAlso CType(_dataSource, DataSet).Tables.Count > 0 Then
                table = CType(_dataSource, DataSet).Tables(0)
                rows = table.DefaultView
            ElseIf TypeOf _dataSource Is IList Then
                rows = CType(_dataSource, IList)
            End If
            If rows Is Nothing Then Return d
            Dim props As PropertyDescriptorCollection = Infragistics.Win.BindingHelper.GetItemProperties(_dataSource, Nothing)
            If props Is Nothing OrElse props.Count = 0 Then Return d
            Dim labelProp As PropertyDescriptor = Nothing
            Dim numeric As New List(Of PropertyDescriptor)
            For Each pd As PropertyDescriptor In props
                If IsNumericType(pd.PropertyType) Then
                    numeric.Add(pd)
                ElseIf labelProp Is Nothing Then
                    labelProp = pd
                End If
            Next
            For Each pd As PropertyDescriptor In numeric
                d.SeriesNames.Add(If(String.IsNullOrEmpty(pd.DisplayName), pd.Name, pd.DisplayName))
            Next
            For Each item As Object In rows
                Dim lbl As String = ""
                If labelProp IsNot Nothing Then lbl = Convert.ToString(labelProp.GetValue(item))
                d.Labels.Add(lbl)
                Dim vals(numeric.Count - 1) As Double
                For i As Integer = 0 To numeric.Count - 1
                    Dim o As Object = numeric(i).GetValue(item)
                    If o IsNot Nothing AndAlso Not TypeOf o Is DBNull Then vals(i) = Convert.ToDouble(o, CultureInfo.InvariantCulture)
                Next
                d.Values.Add(vals)
            Next
            Return d
        End Function

        Private Shared Function IsNumericType(t As Type) As Boolean
            Dim u As Type = Nullable.GetUnderlyingType(t)
            If u IsNot Nothing Then t = u
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, TypeCode.Byte
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>Formats with an Infragistics-style string such as "&lt;DATA_VALUE:$#,##0&gt;" or a plain .NET format.</summary>
        Friend Shared Function FormatValue(value As Double, fmt As String) As String
            If String.IsNullOrEmpty(fmt) Then Return value.ToString("#,##0.##", CultureInfo.CurrentCulture)
            Dim result As String = fmt
            Dim found As Boolean = False
            Dim i As Integer = result.IndexOf("<DATA_VALUE", StringComparison.OrdinalIgnoreCase)
            While i >= 0
                Dim j As Integer = result.IndexOf(">"c, i)
                If j < 0 Then Exit While
                Dim token As String = result.Substring(i + 1, j - i - 1)
                Dim colon As Integer = token.IndexOf(":"c)
                Dim f As String = If(colon >= 0, token.Substring(colon + 1), "#,##0.##")
                Dim s As String
                Try
                    s = value.ToString(f, CultureInfo.CurrentCulture)
                Catch ex As Exception
                    s = value.ToString(CultureInfo.CurrentCulture)
                End Try
                result = result.Substring(0, i) & s & result.Substring(j + 1)
                found = True
                i = result.IndexOf("<DATA_VALUE", i + s.Length, StringComparison.OrdinalIgnoreCase)
            End While
            If found Then Return result
            If fmt.Contains("<") Then Return value.ToString("#,##0.##", CultureInfo.CurrentCulture)
            Try
                Return value.ToString(fmt, CultureInfo.CurrentCulture)
            Catch ex As Exception
                Return value.ToString(CultureInfo.CurrentCulture)
            End Try
        End Function

        ' ------------------------------------------------------------ drawing

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(Me.BackColor)
            For Each h As KeyValuePair(Of GraphicsPath, String) In _hits
                h.Key.Dispose()
            Next
            _hits.Clear()
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim area As Rectangle = Me.ClientRectangle
            area.Inflate(-6, -6)
            If area.Width < 20 OrElse area.Height < 20 Then Return
            area = DrawTitle(g, area)
            Dim data As ChartData
            Try
                data = ReadData()
            Catch ex As Exception
                data = New ChartData()
            End Try
            If data.Values.Count = 0 OrElse data.SeriesNames.Count = 0 Then Return
            ' PieChart3D and DoughnutChart are drawn here as the same flat, full pie, and
            ' ColumnChart3D as flat columns. Infragistics draws those types in 3D, and draws the
            ' doughnut with a hole in its centre.
            If _chartType = ChartType.PieChart OrElse _chartType = ChartType.PieChart3D OrElse _chartType = ChartType.DoughnutChart Then
                DrawPie(g, area, data)
            Else
                DrawColumns(g, area, data)
            End If
        End Sub

        Private Function DrawTitle(g As Graphics, area As Rectangle) As Rectangle
            If String.IsNullOrEmpty(_titleTop.Text) OrElse Not _titleTop.Visible Then Return area
            ' FontSizeBestFit only swaps in a fixed 12-point size here, and the title is always
            ' bold whatever the Font's style. In Infragistics, best fit sizes the title text to
            ' the space it has.
            Using f As New Font(If(_titleTop.Font, Me.Font).FontFamily, If(_titleTop.FontSizeBestFit, 12.0F, If(_titleTop.Font, Me.Font).Size), FontStyle.Bold)
                Dim h As Integer = CInt(g.MeasureString(_titleTop.Text, f).Height) + 4
                Using sf As New StringFormat() With {.Alignment = _titleTop.HorizontalAlign, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                    g.DrawString(_titleTop.Text, f, Brushes.Black, New RectangleF(area.X, area.Y, area.Width, h), sf)
                End Using
                Return New Rectangle(area.X, area.Y + h, area.Width, Math.Max(0, area.Height - h))
            End Using
        End Function

        Private Function DrawLegend(g As Graphics, area As Rectangle, names As List(Of String)) As Rectangle
            ' The legend always takes up to a third of the width on the right, and nothing but
            ' Visible is read from it. Columns list series names; a pie lists its row labels.
            If Not _legend.Visible OrElse names.Count = 0 Then Return area
            Dim w As Integer = 0
            For Each n As String In names
                w = Math.Max(w, CInt(g.MeasureString(n, Me.Font).Width))
            Next
            w = Math.Min(w + 22, area.Width \ 3)
            Dim x As Integer = area.Right - w
            Dim y As Integer = area.Y + 4
            Dim lineH As Integer = Me.Font.Height + 4
            For i As Integer = 0 To names.Count - 1
                If y + lineH > area.Bottom Then Exit For
                Using b As New SolidBrush(Palette(i Mod Palette.Length))
                    g.FillRectangle(b, x, y + 2, 12, 12)
                End Using
                Using sf As New StringFormat() With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                    g.DrawString(names(i), Me.Font, Brushes.Black, New RectangleF(x + 16, y, w - 16, lineH), sf)
                End Using
                y += lineH
            Next
            Return New Rectangle(area.X, area.Y, Math.Max(0, area.Width - w - 6), area.Height)
        End Function

        Private Sub DrawColumns(g As Graphics, area As Rectangle, data As ChartData)
            area = DrawLegend(g, area, data.SeriesNames)
            Dim maxV As Double = 0, minV As Double = 0
            For Each vals As Double() In data.Values
                For Each v As Double In vals
                    maxV = Math.Max(maxV, v)
                    minV = Math.Min(minV, v)
                Next
            Next
            If maxV = minV Then maxV = minV + 1
            ' The Y step always comes from NiceStep, so TickmarkInterval, TickmarkIntervalType and
            ' TickmarkStyle are ignored here. Infragistics honours a manual interval.
            Dim stepV As Double = NiceStep((maxV - minV) / 5)
            maxV = Math.Ceiling(maxV / stepV) * stepV
            minV = Math.Floor(minV / stepV) * stepV
            ' Only Axis.Y.Labels.ItemFormatString is used. Label fonts, colours, alignment,
            ' orientation and visibility on both axes are ignored: category labels are always
            ' horizontal in the control's font. Infragistics applies those settings.
            Dim fmt As String = _axis.Y.Labels.ItemFormatString
            Dim labelW As Integer = 0
            Dim v0 As Double = minV
            While v0 <= maxV + stepV / 2
                labelW = Math.Max(labelW, CInt(g.MeasureString(FormatValue(v0, fmt), Me.Font).Width))
                v0 += stepV
            End While
            Dim bottomH As Integer = Me.Font.Height * 2 + 6
            Dim plot As New Rectangle(area.X + labelW + 6, area.Y + 4, Math.Max(10, area.Width - labelW - 10), Math.Max(10, area.Height - bottomH - 4))
            Dim yOf As Func(Of Double, Single) = Function(v) CSng(plot.Bottom - (v - minV) / (maxV - minV) * plot.Height)

            ' grid and Y labels
            Using gridPen As New Pen(Color.Gainsboro) With {.DashStyle = DashStyle.Dot}
                Dim v As Double = minV
                While v <= maxV + stepV / 2
                    Dim y As Single = yOf(v)
                    g.DrawLine(gridPen, plot.Left, y, plot.Right, y)
                    Using sf As New StringFormat() With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
                        g.DrawString(FormatValue(v, fmt), Me.Font, Brushes.Black, New RectangleF(area.X, y - Me.Font.Height, labelW + 2, Me.Font.Height * 2), sf)
                    End Using
                    v += stepV
                End While
            End Using
            g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom)
            g.DrawLine(Pens.Gray, plot.Left, yOf(0), plot.Right, yOf(0))

            ' columns
            Dim cats As Integer = data.Values.Count
            Dim series As Integer = data.SeriesNames.Count
            Dim groupW As Single = CSng(plot.Width) / cats
            Dim gap As Single = groupW * 0.2F
            Dim barW As Single = Math.Max(1.0F, (groupW - gap) / series)
            Dim valueFmt As String = Nothing
            Dim showText As Boolean = False
            ' Only the first ChartText entry is read, and its Row and Column are ignored, so it
            ' labels every non-zero column. Infragistics applies each entry only to the row and
            ' column it names, with -2 standing for all of them.
            If _columnChart.ChartText.Count > 0 AndAlso _columnChart.ChartText(0).Visible Then
                showText = True
                valueFmt = _columnChart.ChartText(0).ItemFormatString
            End If
            For c As Integer = 0 To cats - 1
                Dim gx As Single = plot.Left + c * groupW + gap / 2
                For s As Integer = 0 To series - 1
                    Dim v As Double = data.Values(c)(s)
                    Dim y1 As Single = yOf(Math.Max(v, 0)), y2 As Single = yOf(Math.Min(v, 0))
                    Dim rc As New RectangleF(gx + s * barW, y1, Math.Max(1.0F, barW - 1), Math.Max(0.0F, y2 - y1))
                    Using b As New LinearGradientBrush(New RectangleF(rc.X, rc.Y, Math.Max(1, rc.Width), Math.Max(1, rc.Height) + 1), ControlPaint.Light(Palette(s Mod Palette.Length)), Palette(s Mod Palette.Length), LinearGradientMode.Horizontal)
                        g.FillRectangle(b, rc)
                    End Using
                    g.DrawRectangle(Pens.DimGray, rc.X, rc.Y, rc.Width, rc.Height)
                    Dim hp As New GraphicsPath()
                    hp.AddRectangle(rc)
                    AddHit(hp, v, data.Labels(c), data.SeriesNames(s))
                    If showText AndAlso v <> 0 Then
                        Dim txt As String = FormatValue(v, valueFmt)
                        ' The whole value shows even where it is wider than the space above its column.
                        Using sf As New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap) With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
                            g.DrawString(txt, Me.Font, Brushes.Black, New RectangleF(rc.X - 20, rc.Y - Me.Font.Height - 2, rc.Width + 40, Me.Font.Height + 2), sf)
                        End Using
                    End If
                Next
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                    g.DrawString(data.Labels(c), Me.Font, Brushes.Black, New RectangleF(plot.Left + c * groupW, plot.Bottom + 3, groupW, bottomH - 3), sf)
                End Using
            Next
        End Sub

        Private Shared Function NiceStep(raw As Double) As Double
            If raw <= 0 Then Return 1
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim n As Double = raw / mag
            If n <= 1 Then
                n = 1
            ElseIf n <= 2 Then
                n = 2
            ElseIf n <= 5 Then
                n = 5
            Else
                n = 10
            End If
            Return n * mag
        End Function

        Private Sub DrawPie(g As Graphics, area As Rectangle, data As ChartData)
            Dim values As New List(Of Double)
            For Each vals As Double() In data.Values
                values.Add(Math.Max(0, vals(0)))
            Next
            area = DrawLegend(g, area, data.Labels)
            Dim total As Double = values.Sum()
            If total <= 0 Then Return
            Dim size As Integer = Math.Min(area.Width, area.Height) - 40
            If size < 10 Then Return
            Dim pie As New Rectangle(area.X + (area.Width - size) \ 2, area.Y + (area.Height - size) \ 2, size, size)
            Dim start As Single = -90
            Dim textFmt As String = Nothing
            Dim showText As Boolean = _pieChart.Labels.Visible
            ' Here too only the first ChartText entry counts. Without a format, slices show their
            ' share of the total, so 30 of 120 reads "25 %" or similar, depending on culture.
            If _pieChart.ChartText.Count > 0 AndAlso _pieChart.ChartText(0).Visible Then
                showText = True
                textFmt = _pieChart.ChartText(0).ItemFormatString
            End If
            For i As Integer = 0 To values.Count - 1
                Dim sweep As Single = CSng(values(i) / total * 360)
                Using b As New SolidBrush(Palette(i Mod Palette.Length))
                    g.FillPie(b, pie, start, sweep)
                End Using
                g.DrawPie(Pens.White, pie, start, sweep)
                If sweep > 0 Then
                    Dim hp As New GraphicsPath()
                    hp.AddPie(pie, start, sweep)
                    AddHit(hp, values(i), data.Labels(i), data.SeriesNames(0))
                End If
                ' Slices of 8 degrees or less, about 2.2 % of the total, get no text. The label
                ' sits at 35 % of the pie's width out from the centre along the slice's middle
                ' angle.
                If showText AndAlso sweep > 8 Then
                    Dim mid As Double = (start + sweep / 2) * Math.PI / 180
                    Dim r As Single = size * 0.35F
                    Dim cx As Single = pie.X + size / 2.0F + CSng(Math.Cos(mid)) * r
                    Dim cy As Single = pie.Y + size / 2.0F + CSng(Math.Sin(mid)) * r
                    Dim txt As String = If(textFmt IsNot Nothing, FormatValue(values(i), textFmt), (values(i) / total).ToString("p0", CultureInfo.CurrentCulture))
                    Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        g.DrawString(txt, Me.Font, Brushes.Black, cx, cy, sf)
                    End Using
                End If
                start += sweep
            Next
        End Sub
    End Class

End Namespace
