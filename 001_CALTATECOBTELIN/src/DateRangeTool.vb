' A control for choosing a date range, either from a list of named macros or from two calendar
' fields. The DateRange property is the one shared state. UpdateDisplay copies it into the
' controls, and each user edit builds a new DateRange and assigns it back through the property.
' CloseClicked is raised from the close link, or when a macro is double-clicked and gives a
' non-empty range.
Option Strict On
Option Explicit On

Public Class DateRangeTool


#Region "Events"

    Public Delegate Sub RangeChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event RangeChanged As RangeChangedEventHandler

    Public Delegate Sub CloseClickedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CloseClicked As CloseClickedEventHandler

#End Region

#Region "Properties"

    Private _DateRange As New DateRange(DateMacroEnum.SlidingLast30Days)
    Public Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            ' A null value is ignored. Equal ranges are skipped, so the controls are refreshed
            ' only on a real change.
            If value Is Nothing Then Return
            If Not value.Equals(_DateRange) Then
                _DateRange = value
                UpdateDisplay()
            End If
        End Set
    End Property

#End Region

#Region "Event Handlers"
    Private Sub DateRangeTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lstMacro.Items.AddRange(EnumUtil.ToDescriptionList(GetType(DateMacroEnum)))
        UpdateDisplay()
    End Sub

    Private Sub UpdateDisplay()
        ' The handlers are detached while the controls are set from code. Otherwise MacroChanged
        ' or CalendarChanged would fire and assign a range rebuilt from the controls.
        RemoveHandler lstMacro.SelectedIndexChanged, AddressOf MacroChanged
        RemoveHandler calFrom.ValueChanged, AddressOf CalendarChanged
        RemoveHandler calTo.ValueChanged, AddressOf CalendarChanged
        lstMacro.SelectedItem = _DateRange.MacroDescription
        ' A start of DateTime.MinValue or MaxValue counts as an open end, so the calendar is
        ' cleared instead.
        If _DateRange.Start.Ticks > DateTime.MinValue.Ticks AndAlso _DateRange.Start.Ticks < DateTime.MaxValue.Ticks Then
            calFrom.Value = _DateRange.Start
        Else
            calFrom.Value = Nothing
        End If
        If _DateRange.End.Ticks > DateTime.MinValue.Ticks AndAlso _DateRange.End.Ticks < DateTime.MaxValue.Ticks Then
            calTo.Value = _DateRange.End
        Else
            calTo.Value = Nothing
        End If
        AddHandler lstMacro.SelectedIndexChanged, AddressOf MacroChanged
        AddHandler calFrom.ValueChanged, AddressOf CalendarChanged
        AddHandler calTo.ValueChanged, AddressOf CalendarChanged
    End Sub

    Private Sub MacroChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If lstMacro.SelectedIndex >= 0 Then
            ' A description that matches no macro falls back to ToDay.
            Dim Macro As DateMacroEnum = CType(EnumUtil.ParseDescription(GetType(DateMacroEnum), CStr(lstMacro.SelectedItem), DateMacroEnum.ToDay), DateMacroEnum)
            DateRange = New DateRange(Macro)
        End If
    End Sub

    Private Sub CalendarChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If calFrom.Value IsNot Nothing AndAlso calTo.Value IsNot Nothing Then
            Try
                Dim OldDateRange As DateRange = DateRange
                ' If parsing fails, the Catch below swallows the error and the range stays
                ' unchanged.
                Dim NewFrom As Date = Date.Parse(CStr(calFrom.Value))
                Dim NewTo As Date = Date.Parse(CStr(calTo.Value))
                ' If From is moved past an unchanged To, the old length is kept. For example, an
                ' old range of the 1st to the 10th spans 9 days, so a new From of the 15th gives a
                ' To of the 24th.
                If NewFrom > NewTo AndAlso OldDateRange IsNot Nothing AndAlso NewTo = OldDateRange.End Then
                    Dim Diff As TimeSpan = OldDateRange.End.Subtract(OldDateRange.Start)
                    NewTo = NewFrom.Add(Diff)
                End If
                DateRange = New DateRange(NewFrom, NewTo)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        CloseUp()
    End Sub

    Private Sub CloseUp()
        RaiseEvent CloseClicked(Me, EventArgs.Empty)
    End Sub


    Private Sub lstMacro_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMacro.DoubleClick
        If lstMacro.SelectedIndex >= 0 Then
            Dim Macro As DateMacroEnum = CType(EnumUtil.ParseDescription(GetType(DateMacroEnum), CStr(lstMacro.SelectedItem), DateMacroEnum.ToDay), DateMacroEnum)
            DateRange = New DateRange(Macro)
            ' The control closes only when the chosen macro gives a non-empty range.
            If Not DateRange.IsEmpty Then
                CloseUp()
            End If
        End If
    End Sub

#End Region

End Class
