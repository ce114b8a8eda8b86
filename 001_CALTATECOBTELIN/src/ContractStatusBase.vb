' Base class for contract status reports, which run against exactly one job and support a rate
' type. Validation makes sure a job is chosen before the report runs, and the export filename is
' built from that job.
Imports SpreadsheetGear

Public MustInherit Class ContractStatusBase
    Inherits Report

    Public Overrides ReadOnly Property SupportsRateType As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsMultipleJobs As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsSingleJob As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function ValidateParameters() As Boolean
        If Not MyBase.ValidateParameters() Then
            Return False
        End If

        ' With no job chosen, the first active job is picked. If no job is active, the first job
        ' is used. Validation fails only when the model has no jobs at all.
        If Me.SelectedJob Is Nothing Then
            If Services.Model.Jobs.Count = 0 Then
                Return False
            End If

            For i As Integer = 0 To Services.Model.Jobs.Count - 1
                If Services.Model.Jobs(i).IsActive Then
                    Me.SelectedJob = Services.Model.Jobs(i)
                    Exit For
                End If
            Next

            If Me.SelectedJob Is Nothing Then
                Me.SelectedJob = Services.Model.Jobs.Item(0)
            End If
        End If

        Return True
    End Function

    Public Overrides Function GetExportFilename() As String
        ' With no job chosen, the base report's default filename is used instead of a job-specific
        ' one.
        If Me.SelectedJob Is Nothing Then
            Return MyBase.GetExportFilename
        End If

        Return "Contract Status - " & SelectedJob.ShortName & ".xlsx"

    End Function

End Class
