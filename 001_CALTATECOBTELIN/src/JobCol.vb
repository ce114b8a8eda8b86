Imports System.Text

''' <summary>
''' One report column: a single job ("JOB"), the "OTHER" remainder of a parent job, or a "TOTAL"
''' over the columns in References. The job counterpart of AccountCol.
''' </summary>
Public Class JobCol

    Private _Job As Job
    Private _Type As String
    Private _References As List(Of JobCol)
    Private _Range As IntegerRange
    Private _HasData As Boolean

    Public Sub New(Job As Job)
        Me.New(Job, "JOB")
    End Sub

    Public Sub New(Job As Job, Type As String)
        _Job = Job
        _Type = Type
    End Sub

    Public Sub New(Type As String)
        _Job = Nothing
        _Type = Type
    End Sub

    ''' <summary>
    ''' Type, followed by ":" and the job's full name when there is a job. Changing Type or Job
    ''' after the column is added to a JobColList does not re-key it.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Dim sb As New StringBuilder()
            sb.Append(_Type)

            If _Job IsNot Nothing Then
                sb.Append(":")
                sb.Append(_Job.FullName)
            End If

            Return sb.ToString()
        End Get
    End Property

    Public Property Job As Job
        Get
            Return _Job
        End Get
        Set(value As Job)
            _Job = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read, so it is never Nothing unless Nothing is assigned.
    ''' </summary>
    Public Property References As List(Of JobCol)
        Get
            If _References Is Nothing Then
                _References = New List(Of JobCol)()
            End If

            Return _References
        End Get
        Set(value As List(Of JobCol))
            _References = value
        End Set
    End Property

    ''' <summary>
    ''' Indexes into the owning JobColList of the columns in References. Created empty on first
    ''' read; JobColList.UpdateReferenceRanges fills it.
    ''' </summary>
    Public Property Range As IntegerRange
        Get
            If _Range Is Nothing Then
                _Range = New IntegerRange("")
            End If

            Return _Range
        End Get
        Set(value As IntegerRange)
            _Range = value
        End Set
    End Property

    ''' <summary>
    ''' A "TOTAL" column accepts any job. Otherwise this is a reference comparison with ParentJob,
    ''' so Job must not be Nothing.
    ''' </summary>
    Public Function IsParentOf(Job As Job) As Boolean
        If Type = "TOTAL" Then
            Return True
        End If

        Return Me.Job Is Job.ParentJob
    End Function

    Public Property HasData As Boolean
        Get
            Return _HasData
        End Get
        Set(value As Boolean)
            _HasData = value
        End Set
    End Property
End Class
