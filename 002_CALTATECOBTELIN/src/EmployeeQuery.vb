''' <summary>
''' Builds an employee list request made of a bare EmployeeQueryRq element with no filters.
''' </summary>
Public Class EmployeeQuery
    Inherits Query

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function OnBuildRequest() As Boolean

        Request.PushElement("EmployeeQueryRq")

        Return True
    End Function

End Class
