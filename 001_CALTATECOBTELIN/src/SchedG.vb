''' <summary>
''' Pool-based schedule with no behaviour beyond its PoolBasedSchedule base.
''' </summary>
Public Class SchedG
    Inherits PoolBasedSchedule

    Public Sub New()
        MyBase.New
    End Sub

End Class
