''' <summary>
''' Uses PoolBasedSchedule's behaviour unchanged, adding only a parameterless constructor.
''' </summary>
Public Class SchedC
    Inherits PoolBasedSchedule
    Public Sub New()
        MyBase.New()
    End Sub
End Class
