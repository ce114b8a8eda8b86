' A transparent, clickable control that draws a 32-pixel icon next to its text and sends its
' Command string to CommandProcessor.Execute when clicked. The mouse enter, leave, down and up
' handlers only set two flags and repaint, and the Paint handler reads those flags. When
' highlighted it draws a two-part rounded gradient with a border and bold text. While pressed the
' same shape is filled flat in one color, and in the normal state the control is plain white.
Imports System.ComponentModel

Public Class ImageLink
    Inherits Control

    Private _Image As Bitmap
    Private _Highlighted As Boolean = False
    Private _Pressed As Boolean = False
    Private _Text As String = ""
    Private _Command As String

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' Setting a transparent back color works only because SupportsTransparentBackColor is
        ' enabled just above; without that style WinForms rejects the value.
        MyBase.BackColor = Color.Transparent
        MyBase.Cursor = Cursors.Hand
    End Sub

    Protected Overrides ReadOnly Property DefaultSize() As Drawing.Size
        Get
            ' A height of 36 gives the 32-pixel icon, drawn at offset 2, a 2-pixel margin above
            ' and below.
            Return New Size(100, 36)
        End Get
    End Property

    ''' <summary>
    ''' DefaultValue keeps the designer from writing out Transparent as a changed value.
    ''' </summary>
    <DefaultValue(GetType(Color), "Transparent")> _
    Public Overrides Property BackColor() As Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    Public Property Command() As String
        Get
            Return _Command
        End Get
        Set(ByVal value As String)
            _Command = value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)

            If Not value Is Nothing Then
                ' The image is copied into a new Bitmap, so MakeTransparent changes the copy and
                ' not the caller's image.
                _Image = New Bitmap(value)
                _Image.MakeTransparent()
            End If
            Me.Refresh()
        End Set
    End Property

    Private Sub ImageLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' An empty or unset Command makes a click do nothing.
        If Not String.IsNullOrEmpty(Command) Then
            CommandProcessor.Execute(Command)
        End If
    End Sub

    Private Sub ImageLink_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        _Highlighted = True
        Me.Refresh()
    End Sub

    Private Sub ImageLink_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        _Highlighted = False
        Me.Refresh()
    End Sub

    Private Sub ImageLink_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _Pressed = True
        Me.Refresh()
    End Sub

    Private Sub ImageLink_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        _Pressed = False
        Me.Refresh()
    End Sub

    Private Sub ImageLink_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If _Pressed = True OrElse _Highlighted = True Then
            ' The first two colors are the stops for the top gradient and the last two for the
            ' bottom one. Pressing copies stop 0 into the other three stops, which gives a flat
            ' fill.
            Dim colors() As System.Drawing.Color = GraphicsUtil.HighlightBrushColors(255)
            If _Pressed = True Then
                colors(1) = colors(0)
                colors(2) = colors(0)
                colors(3) = colors(0)
            End If
            ' Subtracting 1 from each size keeps the one-pixel outline inside the client area.
            Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
            ' With Height 36, rect.Height is 35 and h1 is 11.55, so the top part is about a third
            ' of the height. The 8-pixel band r3 covers 7.55 to 15.55 and fills behind the seam,
            ' where the rounded corners of the two halves would otherwise leave gaps.
            Dim h1 As Single = rect.Height * 0.33
            Dim r1 As New RectangleF(0, 0, rect.Width, h1)
            Dim r2 As New RectangleF(0, h1, rect.Width, rect.Height - h1)
            Dim r3 As New RectangleF(0, h1 - 4, rect.Width, 8)
            Using b1 As New Drawing2D.LinearGradientBrush(r1, colors(0), colors(1), Drawing2D.LinearGradientMode.Vertical)
                Using b2 As New Drawing2D.LinearGradientBrush(r2, colors(2), colors(3), Drawing2D.LinearGradientMode.Vertical)
                    Using b3 As New SolidBrush(colors(2))
                        Using p1 As Drawing2D.GraphicsPath = GraphicsUtil.RoundedRectangle(r1, 4)
                            Using p2 As Drawing2D.GraphicsPath = GraphicsUtil.RoundedRectangle(r2, 4)
                                Using p3 As Drawing2D.GraphicsPath = GraphicsUtil.RoundedRectangle(rect, 4)
                                    Using p4 As New Pen(colors(2))
                                        Using f1 As New Font(Me.Font, FontStyle.Bold)
                                            ' The draw order matters, because each step paints
                                            ' over the ones before it: band, top half, bottom
                                            ' half, border, then text.
                                            e.Graphics.FillRectangle(b3, r3)
                                            e.Graphics.FillPath(b1, p1)
                                            e.Graphics.FillPath(b2, p2)
                                            e.Graphics.DrawPath(p4, p3)
                                            ' The text starts at x=36, to the right of the icon
                                            ' drawn at x=2 with a width of 32.
                                            e.Graphics.DrawString(Text, f1, Brushes.Black, 36, 12)
                                        End Using
                                    End Using
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Else
            ' In the idle state the control fills with white instead of BackColor and draws the
            ' text in the regular font at the same position.
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(0, 0, Me.Width, Me.Height))
            e.Graphics.DrawString(Text, Font, Brushes.Black, 36, 12)
        End If
        If Not _Image Is Nothing Then
            ' The icon is drawn last, over any highlight, and scaled to 32 by 32.
            e.Graphics.DrawImage(_Image, 2, 2, 32, 32)
        End If
    End Sub

    Private Sub ImageLink_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' The text is painted by hand, so a change to Text needs an explicit repaint.
        Refresh()
    End Sub

End Class
