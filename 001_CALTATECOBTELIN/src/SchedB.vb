''' <summary>
''' Uses PoolBasedSchedule's behaviour unchanged, adding only a parameterless constructor.
''' </summary>
Public Class SchedB
    Inherits PoolBasedSchedule
    Public Sub New()
        MyBase.New()
    End Sub
End Class
