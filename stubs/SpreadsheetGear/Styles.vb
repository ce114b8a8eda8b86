' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' Fonts, borders, interiors and named styles. A range's formatting is written straight into the
' ClosedXML style of the range; a named style is a record here that is copied onto ranges.

Imports ClosedXML.Excel

Namespace SpreadsheetGear

    ''' <summary>
    ''' Maps SpreadsheetGear-style font, border, fill and named-style settings onto ClosedXML
    ''' styles. IFont, IBorders and IBorder each hold either a range or a named style. With a range,
    ''' reads come from the top-left cell and writes go to the range's style target. With a named
    ''' style, values are recorded on the IStyle and later copied onto ranges by ApplyTo. Only the
    ''' style named "Normal" also writes its font and number format into the workbook's default
    ''' ClosedXML style. The Styling module converts enums and colours in both directions, and
    ''' SetBorder writes one border side.
    ''' </summary>
    Friend Module Styling
        Function ToXL(a As HAlign) As XLAlignmentHorizontalValues
            Select Case a
                Case HAlign.Left : Return XLAlignmentHorizontalValues.Left
                Case HAlign.Center : Return XLAlignmentHorizontalValues.Center
                Case HAlign.Right : Return XLAlignmentHorizontalValues.Right
                Case HAlign.Fill : Return XLAlignmentHorizontalValues.Fill
                Case HAlign.Justify : Return XLAlignmentHorizontalValues.Justify
                Case HAlign.CenterAcrossSelection : Return XLAlignmentHorizontalValues.CenterContinuous
                Case HAlign.Distributed : Return XLAlignmentHorizontalValues.Distributed
                Case Else : Return XLAlignmentHorizontalValues.General
            End Select
        End Function

        Function FromXL(a As XLAlignmentHorizontalValues) As HAlign
            Select Case a
                Case XLAlignmentHorizontalValues.Left : Return HAlign.Left
                Case XLAlignmentHorizontalValues.Center : Return HAlign.Center
                Case XLAlignmentHorizontalValues.Right : Return HAlign.Right
                Case XLAlignmentHorizontalValues.Fill : Return HAlign.Fill
                Case XLAlignmentHorizontalValues.Justify : Return HAlign.Justify
                Case XLAlignmentHorizontalValues.CenterContinuous : Return HAlign.CenterAcrossSelection
                Case XLAlignmentHorizontalValues.Distributed : Return HAlign.Distributed
                Case Else : Return HAlign.General
            End Select
        End Function

        Function ToXL(a As VAlign) As XLAlignmentVerticalValues
            Select Case a
                Case VAlign.Top : Return XLAlignmentVerticalValues.Top
                Case VAlign.Center : Return XLAlignmentVerticalValues.Center
                Case VAlign.Justify : Return XLAlignmentVerticalValues.Justify
                Case VAlign.Distributed : Return XLAlignmentVerticalValues.Distributed
                Case Else : Return XLAlignmentVerticalValues.Bottom
            End Select
        End Function

        Function FromXL(a As XLAlignmentVerticalValues) As VAlign
            Select Case a
                Case XLAlignmentVerticalValues.Top : Return VAlign.Top
                Case XLAlignmentVerticalValues.Center : Return VAlign.Center
                Case XLAlignmentVerticalValues.Justify : Return VAlign.Justify
                Case XLAlignmentVerticalValues.Distributed : Return VAlign.Distributed
                Case Else : Return VAlign.Bottom
            End Select
        End Function

        Function ToXL(s As LineStyle) As XLBorderStyleValues
            Select Case s
                Case LineStyle.Continuous : Return XLBorderStyleValues.Thin
                Case LineStyle.Double : Return XLBorderStyleValues.Double
                Case LineStyle.Thick : Return XLBorderStyleValues.Thick
                Case LineStyle.Dash : Return XLBorderStyleValues.Dashed
                Case LineStyle.DashDot : Return XLBorderStyleValues.DashDot
                Case LineStyle.DashDotDot : Return XLBorderStyleValues.DashDotDot
                Case LineStyle.Dot : Return XLBorderStyleValues.Dotted
                Case LineStyle.SlantDashDot : Return XLBorderStyleValues.SlantDashDot
                Case Else : Return XLBorderStyleValues.None
            End Select
        End Function

        Function FromXL(s As XLBorderStyleValues) As LineStyle
            Select Case s
                Case XLBorderStyleValues.None : Return LineStyle.None
                Case XLBorderStyleValues.Double : Return LineStyle.Double
                Case XLBorderStyleValues.Thick, XLBorderStyleValues.Medium : Return LineStyle.Thick
                Case XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed : Return LineStyle.Dash
                Case XLBorderStyleValues.DashDot, XLBorderStyleValues.MediumDashDot : Return LineStyle.DashDot
                Case XLBorderStyleValues.DashDotDot, XLBorderStyleValues.MediumDashDotDot : Return LineStyle.DashDotDot
                Case XLBorderStyleValues.Dotted, XLBorderStyleValues.Hair : Return LineStyle.Dot
                Case XLBorderStyleValues.SlantDashDot : Return LineStyle.SlantDashDot
                Case Else : Return LineStyle.Continuous
            End Select
        End Function

        Function ToXL(c As Color) As XLColor
            Return XLColor.FromArgb(c.ToArgb())
        End Function

        ''' <summary>Writes one border side of a style.</summary>
        Sub SetBorder(st As IXLStyle, index As BordersIndex, s As LineStyle)
            Dim x = ToXL(s)
            Select Case index
                Case BordersIndex.EdgeTop, BordersIndex.InsideHorizontal : st.Border.TopBorder = x
                Case BordersIndex.EdgeBottom : st.Border.BottomBorder = x
                Case BordersIndex.EdgeLeft, BordersIndex.InsideVertical : st.Border.LeftBorder = x
                Case BordersIndex.EdgeRight : st.Border.RightBorder = x
                Case BordersIndex.DiagonalDown
                    st.Border.DiagonalBorder = x : st.Border.DiagonalDown = x <> XLBorderStyleValues.None
                Case BordersIndex.DiagonalUp
                    st.Border.DiagonalBorder = x : st.Border.DiagonalUp = x <> XLBorderStyleValues.None
            End Select
        End Sub
    End Module

    ''' <summary>The font of a range, or of a named style.</summary>
    Public NotInheritable Class IFont
        Private ReadOnly _range As IRange
        Private ReadOnly _style As IStyle

        Friend Sub New(range As IRange, style As IStyle)
            _range = range
            _style = style
        End Sub

        Private ReadOnly Property Current As IXLFont
            Get
                If _range IsNot Nothing Then Return _range.TopLeft.Style.Font
                Return _style.Workbook.XL.Style.Font
            End Get
        End Property

        Private Sub Write(apply As Action(Of IXLFont), record As Action(Of IStyle))
            If _range IsNot Nothing Then
                apply(_range.StyleTarget.Font)
            Else
                record(_style)
                If _style.IsNormal Then apply(_style.Workbook.XL.Style.Font)
            End If
        End Sub

        Public Property Bold As Boolean
            Get
                If _style IsNot Nothing AndAlso _style.Bold.HasValue Then Return _style.Bold.Value
                Return Current.Bold
            End Get
            Set(value As Boolean)
                Write(Sub(f) f.Bold = value, Sub(s) s.Bold = value)
            End Set
        End Property

        Public Property Italic As Boolean
            Get
                If _style IsNot Nothing AndAlso _style.Italic.HasValue Then Return _style.Italic.Value
                Return Current.Italic
            End Get
            Set(value As Boolean)
                Write(Sub(f) f.Italic = value, Sub(s) s.Italic = value)
            End Set
        End Property

        Public Property Name As String
            Get
                If _style IsNot Nothing AndAlso _style.FontName IsNot Nothing Then Return _style.FontName
                Return Current.FontName
            End Get
            Set(value As String)
                Write(Sub(f) f.FontName = value, Sub(s) s.FontName = value)
            End Set
        End Property

        Public Property Size As Double
            Get
                If _style IsNot Nothing AndAlso _style.FontSize.HasValue Then Return _style.FontSize.Value
                Return Current.FontSize
            End Get
            Set(value As Double)
                Write(Sub(f) f.FontSize = value, Sub(s) s.FontSize = value)
            End Set
        End Property

        Public Property Underline As UnderlineStyle
            Get
                If _style IsNot Nothing AndAlso _style.Underline.HasValue Then Return _style.Underline.Value
                Select Case Current.Underline
                    Case XLFontUnderlineValues.Single : Return UnderlineStyle.Single
                    Case XLFontUnderlineValues.Double : Return UnderlineStyle.Double
                    Case XLFontUnderlineValues.SingleAccounting : Return UnderlineStyle.SingleAccounting
                    Case XLFontUnderlineValues.DoubleAccounting : Return UnderlineStyle.DoubleAccounting
                    Case Else : Return UnderlineStyle.None
                End Select
            End Get
            Set(value As UnderlineStyle)
                Write(Sub(f) f.Underline = UnderlineToXL(value), Sub(s) s.Underline = value)
            End Set
        End Property

        Friend Shared Function UnderlineToXL(u As UnderlineStyle) As XLFontUnderlineValues
            Select Case u
                Case UnderlineStyle.Single : Return XLFontUnderlineValues.Single
                Case UnderlineStyle.Double : Return XLFontUnderlineValues.Double
                Case UnderlineStyle.SingleAccounting : Return XLFontUnderlineValues.SingleAccounting
                Case UnderlineStyle.DoubleAccounting : Return XLFontUnderlineValues.DoubleAccounting
                Case Else : Return XLFontUnderlineValues.None
            End Select
        End Function

        Public Property Color As Color
            Get
                If _style IsNot Nothing AndAlso _style.FontColor.HasValue Then Return _style.FontColor.Value
                Dim c = Current.FontColor
                If c.ColorType = XLColorType.Color Then Return SpreadsheetGear.Color.FromArgb(c.Color.ToArgb())
                Return SpreadsheetGear.Color.FromArgb(0, 0, 0)
            End Get
            Set(value As Color)
                Write(Sub(f) f.FontColor = Styling.ToXL(value), Sub(s) s.FontColor = value)
            End Set
        End Property
    End Class

    ''' <summary>The borders of a range or of a named style, indexed by side.</summary>
    Public NotInheritable Class IBorders
        Private ReadOnly _range As IRange
        Private ReadOnly _style As IStyle

        Friend Sub New(range As IRange, style As IStyle)
            _range = range
            _style = style
        End Sub

        Default Public ReadOnly Property Item(index As BordersIndex) As IBorder
            Get
                Return New IBorder(_range, _style, index)
            End Get
        End Property

        ''' <summary>All four edges at once.</summary>
        Public WriteOnly Property LineStyle As LineStyle
            Set(value As LineStyle)
                ' This property can only be set in this stub, while SpreadsheetGear's
                ' IBorders.LineStyle can also be read.
                For Each i In {BordersIndex.EdgeTop, BordersIndex.EdgeBottom, BordersIndex.EdgeLeft, BordersIndex.EdgeRight}
                    Item(i).LineStyle = value
                Next
            End Set
        End Property
    End Class

    Public NotInheritable Class IBorder
        Private ReadOnly _range As IRange
        Private ReadOnly _style As IStyle
        Private ReadOnly _index As BordersIndex

        Friend Sub New(range As IRange, style As IStyle, index As BordersIndex)
            _range = range
            _style = style
            _index = index
        End Sub

        ''' <summary>The cells an edge lies on: the top row for EdgeTop, the bottom row for EdgeBottom, etc.</summary>
        Private Function EdgeTarget() As IXLStyle
            Dim r = _range
            Select Case _index
                Case BordersIndex.EdgeTop : Return New IRange(r.Sheet, r.R1, r.C1, r.R1, r.C2).StyleTarget
                Case BordersIndex.EdgeBottom : Return New IRange(r.Sheet, r.R2, r.C1, r.R2, r.C2).StyleTarget
                Case BordersIndex.EdgeLeft : Return New IRange(r.Sheet, r.R1, r.C1, r.R2, r.C1).StyleTarget
                Case BordersIndex.EdgeRight : Return New IRange(r.Sheet, r.R1, r.C2, r.R2, r.C2).StyleTarget
                Case BordersIndex.InsideHorizontal
                    If r.R2 = r.R1 Then Return Nothing
                    Return New IRange(r.Sheet, r.R1 + 1, r.C1, r.R2, r.C2).StyleTarget
                Case BordersIndex.InsideVertical
                    If r.C2 = r.C1 Then Return Nothing
                    Return New IRange(r.Sheet, r.R1, r.C1 + 1, r.R2, r.C2).StyleTarget
                Case Else : Return r.StyleTarget
            End Select
        End Function

        Public Property LineStyle As LineStyle
            Get
                If _style IsNot Nothing Then
                    Dim s As LineStyle
                    If _style.BorderStyles.TryGetValue(_index, s) Then Return s
                    Return SpreadsheetGear.LineStyle.None
                End If
                Dim b = _range.TopLeft.Style.Border
                Select Case _index
                    Case BordersIndex.EdgeTop : Return Styling.FromXL(b.TopBorder)
                    Case BordersIndex.EdgeBottom : Return Styling.FromXL(b.BottomBorder)
                    Case BordersIndex.EdgeLeft : Return Styling.FromXL(b.LeftBorder)
                    Case BordersIndex.EdgeRight : Return Styling.FromXL(b.RightBorder)
                    Case Else : Return Styling.FromXL(b.DiagonalBorder)
                End Select
            End Get
            Set(value As LineStyle)
                If _style IsNot Nothing Then
                    _style.BorderStyles(_index) = value
                    Return
                End If
                Dim st = EdgeTarget()
                If st IsNot Nothing Then Styling.SetBorder(st, _index, value)
            End Set
        End Property

        ''' <summary>
        ''' This stub lets the colour be set but not read. It drops the value for a named style and
        ''' for the diagonal sides. SpreadsheetGear's IBorder.Color can be read and keeps its value
        ''' in every one of these cases.
        ''' </summary>
        Public WriteOnly Property Color As Color
            Set(value As Color)
                If _style IsNot Nothing Then Return
                Dim st = EdgeTarget()
                If st Is Nothing Then Return
                Dim x = Styling.ToXL(value)
                Select Case _index
                    Case BordersIndex.EdgeTop, BordersIndex.InsideHorizontal : st.Border.TopBorderColor = x
                    Case BordersIndex.EdgeBottom : st.Border.BottomBorderColor = x
                    Case BordersIndex.EdgeLeft, BordersIndex.InsideVertical : st.Border.LeftBorderColor = x
                    Case BordersIndex.EdgeRight : st.Border.RightBorderColor = x
                End Select
            End Set
        End Property
    End Class

    Public NotInheritable Class IInterior
        Private ReadOnly _range As IRange
        Friend Sub New(range As IRange)
            _range = range
        End Sub

        ''' <summary>The fill colour; a fully transparent colour (alpha 0) removes the fill.</summary>
        Public Property Color As Color
            Get
                Dim f = _range.TopLeft.Style.Fill
                If f.PatternType = XLFillPatternValues.None Then Return SpreadsheetGear.Color.FromArgb(0, 255, 255, 255)
                Dim c = f.BackgroundColor
                If c.ColorType = XLColorType.Color Then Return SpreadsheetGear.Color.FromArgb(c.Color.ToArgb())
                Return SpreadsheetGear.Color.FromArgb(255, 255, 255)
            End Get
            Set(value As Color)
                Dim st = _range.StyleTarget
                If value.A = 0 Then
                    st.Fill.PatternType = XLFillPatternValues.None
                Else
                    st.Fill.BackgroundColor = Styling.ToXL(value)
                End If
            End Set
        End Property
    End Class

    ''' <summary>A named style: a record of what was set, copied onto ranges it is given to.</summary>
    Public NotInheritable Class IStyle
        Friend ReadOnly Workbook As IWorkbook
        Private ReadOnly _name As String
        Friend Bold, Italic As Boolean?
        Friend FontName As String
        Friend FontSize As Double?
        Friend Underline As UnderlineStyle?
        Friend FontColor As Color?
        Friend HAlignValue As HAlign?
        Friend VAlignValue As VAlign?
        Friend Wrap As Boolean?
        Friend Format As String
        Friend ReadOnly BorderStyles As New Dictionary(Of BordersIndex, LineStyle)

        Friend Sub New(wb As IWorkbook, name As String)
            Workbook = wb
            _name = name
        End Sub

        Friend ReadOnly Property IsNormal As Boolean
            Get
                Return String.Equals(_name, "Normal", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Nothing, Me)
            End Get
        End Property

        Public ReadOnly Property Borders As IBorders
            Get
                Return New IBorders(Nothing, Me)
            End Get
        End Property

        Public Property NumberFormat As String
            Get
                Return If(Format, "General")
            End Get
            Set(value As String)
                Format = value
                If IsNormal Then Workbook.XL.Style.NumberFormat.Format = value
            End Set
        End Property

        Public Property HorizontalAlignment As HAlign
            Get
                Return If(HAlignValue, HAlign.General)
            End Get
            Set(value As HAlign)
                ' On "Normal", the horizontal alignment, vertical alignment and wrap settings are
                ' only recorded here and never reach the workbook default. In SpreadsheetGear,
                ' changing Normal restyles every cell that uses it.
                HAlignValue = value
            End Set
        End Property

        Public Property VerticalAlignment As VAlign
            Get
                Return If(VAlignValue, VAlign.Bottom)
            End Get
            Set(value As VAlign)
                VAlignValue = value
            End Set
        End Property

        Public Property WrapText As Boolean
            Get
                Return If(Wrap, False)
            End Get
            Set(value As Boolean)
                Wrap = value
            End Set
        End Property

        ''' <summary>
        ''' The recorded values are copied once, so later changes to the style do not reach ranges
        ''' that already received it. In SpreadsheetGear, as in Excel, cells stay linked to their
        ''' named style and follow its changes.
        ''' </summary>
        Friend Sub ApplyTo(st As IXLStyle, range As IRange)
            If Bold.HasValue Then st.Font.Bold = Bold.Value
            If Italic.HasValue Then st.Font.Italic = Italic.Value
            If FontName IsNot Nothing Then st.Font.FontName = FontName
            If FontSize.HasValue Then st.Font.FontSize = FontSize.Value
            If Underline.HasValue Then st.Font.Underline = IFont.UnderlineToXL(Underline.Value)
            If FontColor.HasValue Then st.Font.FontColor = Styling.ToXL(FontColor.Value)
            If HAlignValue.HasValue Then st.Alignment.Horizontal = Styling.ToXL(HAlignValue.Value)
            If VAlignValue.HasValue Then st.Alignment.Vertical = Styling.ToXL(VAlignValue.Value)
            If Wrap.HasValue Then st.Alignment.WrapText = Wrap.Value
            If Format IsNot Nothing Then st.NumberFormat.Format = Format
            For Each kv In BorderStyles
                Styling.SetBorder(st, kv.Key, kv.Value)
            Next
        End Sub
    End Class

    ''' <summary>The workbook's named styles; a missing name gives Nothing. "Normal" always exists.</summary>
    Public NotInheritable Class IStyles
        Implements IEnumerable(Of IStyle)
        Private ReadOnly _wb As IWorkbook
        Private ReadOnly _list As New List(Of IStyle)

        Friend Sub New(wb As IWorkbook)
            _wb = wb
            ' A new collection here holds only "Normal". A SpreadsheetGear workbook also starts
            ' with Excel's other built-in styles, such as Comma, Currency and Percent.
            _list.Add(New IStyle(wb, "Normal"))
        End Sub

        Public Function Add(name As String) As IStyle
            Dim s = Item(name)
            If s IsNot Nothing Then Throw New ArgumentException("A style named '" & name & "' already exists.")
            s = New IStyle(_wb, name)
            _list.Add(s)
            Return s
        End Function

        Default Public ReadOnly Property Item(name As String) As IStyle
            Get
                Return _list.FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As IStyle
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IStyle) Implements IEnumerable(Of IStyle).GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
