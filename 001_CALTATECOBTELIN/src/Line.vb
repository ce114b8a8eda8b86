' Draws a horizontal band Thickness pixels tall, centred vertically, and fills it with a
' left-to-right gradient from StartColor to EndColor. Each property setter repaints at once, and
' ResizeRedraw repaints the band when the control is resized. BackColor always reports Transparent
' and ignores assigned values.
Imports System.ComponentModel

Public Class Line
    Inherits Control

    Private _StartColor As Color
    Private _EndColor As Color
    Private _Thickness As Integer

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        _StartColor = Color.Black
        _EndColor = Color.Black
    End Sub

    <DefaultValue(GetType(Color), "Black")> _
    Public Property StartColor() As Color
        Get
            Return _StartColor
        End Get
        Set(ByVal value As Color)
            _StartColor = value
            Refresh()
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black")> _
    Public Property EndColor() As Color
        Get
            Return _EndColor
        End Get
        Set(ByVal value As Color)
            _EndColor = value
            Refresh()
        End Set
    End Property


    <DefaultValue(3)> _
    Public Property Thickness() As Integer
        Get
            Return _Thickness
        End Get
        Set(ByVal value As Integer)
            _Thickness = value
            Refresh()
        End Set
    End Property

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return Color.Transparent
        End Get
        Set(ByVal value As System.Drawing.Color)

        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The Double result is rounded to an Integer. For example, Height 10 and Thickness 3 give
        ' 5 - 1.5 = 3.5, which rounds to a top of 4. Math.Max keeps the band at least 1 pixel tall
        ' even when Thickness is 0.
        Dim rect As New Rectangle(0, Me.Height / 2 - Me.Thickness / 2, Me.Width, Math.Max(1, Me.Thickness))
        Dim brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, _StartColor, _EndColor, Drawing2D.LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(brush, rect)
        ' The brush is disposed explicitly because it is not wrapped in a Using block.
        brush.Dispose()
    End Sub

End Class
