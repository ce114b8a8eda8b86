' Draws an indeterminate progress bar that bounces back and forth. A background timer moves _Value
' between 0 and 100, reversing direction at each end. Each tick repaints the control with a
' gradient bar as wide as that percentage of the control's width. Start, Stop and Toggle drive the
' timer. The control also stops itself when hidden or disposed.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Threading

Public Class ProgressSpinner
    Inherits Control

    ''' <summary>
    ''' The Interval setter accepts only millisecond values from MIN_SPEED to MAX_SPEED and ignores
    ''' anything else.
    ''' </summary>
    Private Const MAX_SPEED As Integer = 10000
    Private Const MIN_SPEED As Integer = 1
    Private Const DEFAULT_SPEED As Integer = 10

    ''' <summary>
    ''' No SynchronizingObject is set, so Elapsed runs on a thread-pool thread, which is why
    ''' Timer_Elapsed marshals its repaint.
    ''' </summary>
    Private WithEvents Timer As System.Timers.Timer

    ''' <summary>
    ''' _Value is the bar's percentage, and _Direction is +1 or -1; Timer_Elapsed flips _Direction
    ''' at the bounds.
    ''' </summary>
    Private _Value As Integer = 0
    Private _Direction As Integer = 1
    Private _Increment As Integer = 1

    Public Sub New()
        MyBase.New()

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        MyBase.BackColor = System.Drawing.Color.White
        MyBase.ForeColor = System.Drawing.Color.Orange

        ' The timer is created disabled, so nothing animates until Start is called.
        Me.Timer = New System.Timers.Timer
        Me.Timer.Interval = ProgressSpinner.DEFAULT_SPEED
        Me.Timer.AutoReset = True
        Me.Timer.Enabled = False
    End Sub

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(ProgressSpinner.DEFAULT_SPEED)> _
    Public Property Interval() As Integer
        Get
            Return CType(Me.Timer.Interval, Integer)
        End Get
        Set(ByVal value As Integer)
            ' A value such as 0 or 20000 fails this check and leaves the current interval in
            ' place.
            If value >= ProgressSpinner.MIN_SPEED AndAlso value <= ProgressSpinner.MAX_SPEED Then
                Me.Timer.Interval = value
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(1)> _
    Public Property Increment() As Integer
        Get
            Return Me._Increment
        End Get
        Set(ByVal value As Integer)
            Me._Increment = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return Me.Timer.Enabled
        End Get
    End Property

    Public Sub Toggle()
        If Me.IsRunning Then
            Me.Stop()
        Else : Me.Start()
        End If
    End Sub

    Public Sub [Start]()
        ' The timer is started only when it is not already running.
        If Not Me.IsRunning Then Me.Timer.Start()
    End Sub

    Public Sub [Stop]()
        Me.Timer.Stop()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.Clear(Me.BackColor)
        ' A value outside 0 to 100, which can happen right after a step past a bound, paints only
        ' the background.
        If Me._Value >= 0 AndAlso Me._Value <= 100 Then
            ' For example, with Width 200 and _Value 25, this gives 200 * 25 / 100 = 50 pixels of
            ' bar.
            Dim intVal As Integer = CType(Me.Width * Me._Value / 100#, Integer)
            If intVal <> 0 Then
                Dim rx As System.Drawing.Rectangle
                Dim br As System.Drawing.Drawing2D.LinearGradientBrush
                ' Moving forward, the bar runs from the left edge and brightens toward its right
                ' end. Moving backward, the rectangle starts at intVal and reaches past the right
                ' edge, with the bright end on its left.
                If Me._Direction > 0 Then
                    rx = New System.Drawing.Rectangle(0, 0, intVal, Me.Height)
                    br = New System.Drawing.Drawing2D.LinearGradientBrush(rx, Me.BackColor, Me.ForeColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                Else
                    rx = New System.Drawing.Rectangle(intVal, 0, Me.Width, Me.Height)
                    br = New System.Drawing.Drawing2D.LinearGradientBrush(rx, Me.ForeColor, Me.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                End If
                e.Graphics.FillRectangle(br, rx)
                br.Dispose()
            End If
        End If
    End Sub

    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer.Elapsed
        ' The step is applied before the repaint, so the paint sees the new value.
        Me._Value += Me._Direction * Me._Increment
        If Me.InvokeRequired Then
            ' Refresh must run on the UI thread, and Invoke holds the timer thread until it
            ' returns.
            Me.Invoke(New RefreshDelegate(AddressOf Me.Refresh))
        Else : Me.Refresh()
        End If
        ' With Increment 1 at 100, _Direction becomes -1, Min(-1, 100) = -1 and Max(0, -1) = 0, so
        ' the next tick gives 99. At 0, _Direction becomes +1 and the nudge adds 1, giving 1.
        If Me._Value <= 0 OrElse Me._Value >= 100 Then
            Me._Direction = -1 * Me._Direction
            Me._Value += Math.Max(0, Math.Min(Me._Direction * Me._Increment, 100))
        End If
    End Sub

    Private Sub Spinner_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping here prevents further Elapsed callbacks once the control is disposed.
        If Not Me.Timer Is Nothing Then
            Me.Stop()
        End If
    End Sub

    Private Sub Spinner_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Hiding the control stops the animation, but showing it again does not restart it.
        If Not Me.Visible Then
            Me.Stop()
        End If
    End Sub

    ''' <summary>
    ''' This delegate matches the parameterless Refresh so Refresh can be passed to Invoke.
    ''' </summary>
    Private Delegate Sub RefreshDelegate()

End Class
