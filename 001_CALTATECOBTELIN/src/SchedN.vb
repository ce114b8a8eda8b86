''' <summary>
''' Writes the title and, in a fixed cell, a certification sentence stamped with today's date and
''' the report's date range, stating that the proposal costs are allowable under the Federal
''' Acquisition Regulation cost principles.
''' </summary>
Public Class SchedN
    Inherits Schedule

    Public Sub New()

        MyBase.New("")
        _AutoFormat = False

    End Sub

    Public Overrides Sub Build()

        WriteTitle()

        Dim sb As New System.Text.StringBuilder
        sb.Append("All costs included in the proposal ")
        sb.Append(Now.ToString("MM/dd/yyyy"))
        sb.Append(" to establish final indirect cost rates for ")
        sb.Append(Builder.DateRange.ToString)
        sb.Append(" are allowable in accordance with the cost principles of the Federal Acquisition Regulation (FAR)")
        sb.Append(" and its supplements applicable to the contracts to which the final indirect cost rates will apply; and")

        ws.Cells(11, 2).Value = sb.ToString

        _Built = True

    End Sub

End Class
