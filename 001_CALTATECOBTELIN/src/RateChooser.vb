''' <summary>
''' Offers a choice between actual and provisional rates through optActual and optProvisional. It
''' stores the choice in _RateType and raises RateTypeChanged whenever either option's checked state
''' changes.
''' </summary>
Public Class RateChooser

    Public Event RateTypeChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property RateType() As RateTypeEnum
        Get
            Return _RateType
        End Get
        Set(ByVal value As RateTypeEnum)
            _RateType = value
            ' Checking an option from code fires its CheckedChanged handler when the state
            ' changes, which also raises RateTypeChanged.
            If (_RateType = RateTypeEnum.Actual) Then
                optActual.Checked = True
            Else
                optProvisional.Checked = True
            End If
        End Set
    End Property
    Private _RateType As RateTypeEnum = RateTypeEnum.Actual

    Private Sub optCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optActual.CheckedChanged, optProvisional.CheckedChanged
        ' Only optActual is read, so any state other than optActual being checked maps to
        ' Provisional.
        If optActual.Checked Then
            _RateType = RateTypeEnum.Actual
        Else
            _RateType = RateTypeEnum.Provisional
        End If
        RaiseEvent RateTypeChanged(Me, EventArgs.Empty)
    End Sub

End Class
