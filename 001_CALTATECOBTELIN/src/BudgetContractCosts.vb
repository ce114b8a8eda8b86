''' <summary>
''' Produces the budget's contract cost report on the CostReport layout, always dated to the
''' budget's own period. OnInitParameters takes the model, title and selected jobs from the budget,
''' GetJobCols picks the job columns, and WriteData writes the direct, indirect and total cost
''' sections in that order.
''' </summary>
Public Class BudgetContractCosts
    Inherits CostReport


    Public Property Budget() As Budget

    ''' <summary>
    ''' Reads always return the budget's DateKey, or a DateMacroEnum.None range when no budget is
    ''' set. Assigned values are ignored, including the one in OnInitParameters.
    ''' </summary>
    Public Overrides Property DateRange() As DateRange
        Get
            If Budget Is Nothing Then Return New DateRange(DateMacroEnum.None)
            Return Budget.DateKey
        End Get
        Set(ByVal value As DateRange)
            'Setters do nothing in this override. You cannot change a date of a budget.
        End Set
    End Property


    Protected Overrides Sub GetJobCols()
        Dim builder As New JobColumnBuilder
        ' With nothing selected, the first active job is chosen, or the first job if none is
        ' active; with no jobs the list stays empty. Excluded jobs and jobs no longer found in the
        ' model are then left out of the columns.
        If SelectedJobs.Count = 0 AndAlso Model.Jobs.Count > 0 Then
            For i As Integer = 0 To Model.Jobs.Count - 1
                If Model.Jobs(i).IsActive Then
                    SelectedJobs.Add(Model.Jobs(i))
                    Exit For
                End If
            Next
            If SelectedJobs.Count = 0 Then
                SelectedJobs.Add(Model.Jobs(0))
            End If
        End If
        Dim validJobs As List(Of Job) = SelectedJobs.FindAll(Function(Job As Job) Not Job.Excluded AndAlso Model.Jobs.Find(Job.id) IsNot Nothing)
        JobCols = builder.Build(validJobs)
    End Sub

    Public Sub New(ByVal Budget As Budget)
        Me.Budget = Budget
    End Sub

    Public Overrides Sub OnInitParameters()
        MyBase.OnInitParameters()
        _Title = "Budget Contract Costs"
        _Model = Budget.Model
        SubTitle = Budget.Name
        Me.DateRange = Budget.DateKey
        SelectedJobs = Budget.Model.SelectedJobs
    End Sub


    Public Overrides Sub WriteData()
        ' don't add anything
        WriteDirectCosts()
        WriteIndirectCostsHeader()
        WriteIndirectCosts()
        WriteTotalCostHeader()
        WriteTotalCosts()
        r -= 2
    End Sub

    ''' <summary>
    ''' Unlike the account summary, no account totals are calculated here.
    ''' </summary>
    Public Overrides Function Calculate() As Boolean
        Budget.CalculateAll(Nothing) ' this will calculate my employee costs
        Return True
    End Function

End Class
