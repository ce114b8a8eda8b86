' Job models one node in a tree of contract jobs, carrying contract terms, billing settings and
' per-account direct cost estimates. Child jobs sit in a lazily created JobList owned by the job,
' and adding to that list sets each child's Parent to the owner. ParentJob, Level, FullName,
' NameParts and Excluded walk up through _Parent. GetIdList and the JobList search methods walk
' down recursively. Only Job parents count as tree ancestors, so a job owned by any other
' ModelElement behaves as a root.
Option Explicit On
Option Compare Binary
Option Strict On

<Serializable()> _
Public Class Job
    Inherits ModelElement

#Region " Constructor "

    ''' <summary>
    ''' Billing defaults are set explicitly: time and materials, zero fee and price, not
    ''' provisional.
    ''' </summary>
    Public Sub New()
        BillingMethod = ContractBillingMethodEnum.TimeAndMaterials
        Fee = 0.0
        Price = 0.0
        IsProvisional = False
    End Sub

#End Region

#Region " Properties "
    Private _Name As String = ""
    Public Overrides Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Private _FullName As String = ""
    ''' <summary>
    ''' An explicitly assigned full name wins; otherwise the name is built from ancestor names
    ''' joined by colons, e.g. root "A" with child "B" gives "A:B", and a parent's own explicit
    ''' FullName is used as the prefix.
    ''' </summary>
    Public Property FullName() As String
        Get
            If String.IsNullOrEmpty(_FullName) Then
                If ParentJob Is Nothing Then
                    Return _Name
                Else
                    Return ParentJob.FullName & ":" & _Name
                End If
            Else
                Return _FullName
            End If
        End Get
        Set(ByVal Value As String)
            _FullName = Value
        End Set
    End Property

    Private _Selected As Boolean = False
    ''' <summary>
    ''' Backed by _IsActive, which starts True, so new jobs are active.
    ''' </summary>
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal Value As Boolean)
            _IsActive = Value
        End Set
    End Property

    Private _Excluded As Boolean = False
    Public Property Excluded() As Boolean
        Get
            ' Exclusion is inherited: if any ancestor is excluded this returns True whatever the
            ' job's own flag, and setting False here cannot override that.
            If Not ParentJob Is Nothing AndAlso ParentJob.Excluded Then
                Return True
            Else
                Return _Excluded
            End If
        End Get
        Set(ByVal Value As Boolean)
            _Excluded = Value
        End Set
    End Property

    Private _ContractType As ContractTypeEnum = ContractTypeEnum.None
    Public Property ContractType() As ContractTypeEnum
        Get
            Return _ContractType
        End Get
        Set(ByVal Value As ContractTypeEnum)
            _ContractType = Value
        End Set
    End Property

    Private _ContractNumber As String = ""
    Public Property ContractNumber() As String
        Get
            Return _ContractNumber
        End Get
        Set(ByVal Value As String)
            _ContractNumber = Value
        End Set
    End Property

    Private _InceptionDate As DateTime = DateTime.MinValue
    Public Property InceptionDate() As DateTime
        Get
            Return _InceptionDate
        End Get
        Set(ByVal Value As DateTime)
            _InceptionDate = Value
        End Set
    End Property

    Private _ExpirationDate As DateTime = DateTime.MinValue
    Public Property ExpirationDate() As DateTime
        Get
            Return _ExpirationDate
        End Get
        Set(ByVal Value As DateTime)
            _ExpirationDate = Value
        End Set
    End Property

    Private _TotalFundedAmount As Double = 0.0
    Public Property TotalFundedAmount() As Double
        Get
            Return _TotalFundedAmount
        End Get
        Set(ByVal Value As Double)
            _TotalFundedAmount = Value
        End Set
    End Property

    Private _ContractCeiling As Double = 0.0
    Public Property ContractCeiling() As Double
        Get
            Return _ContractCeiling
        End Get
        Set(ByVal Value As Double)
            _ContractCeiling = Value
        End Set
    End Property


    Private _JobNumber As String = ""
    Public Property JobNumber() As String
        Get
            Return _JobNumber
        End Get
        Set(ByVal Value As String)
            _JobNumber = Value
        End Set
    End Property

    Private _ContractDescription As String = ""
    Public Property ContractDescription() As String
        Get
            Return _ContractDescription
        End Get
        Set(ByVal Value As String)
            _ContractDescription = Value
        End Set
    End Property


    Private _IsActive As Boolean = True

    Private _Jobs As JobList
    ''' <summary>
    ''' The list is created on first read with this job as owner, so later Add calls make this job
    ''' the Parent of each child.
    ''' </summary>
    Public Shadows ReadOnly Property Jobs() As JobList
        Get
            If _Jobs Is Nothing Then
                _Jobs = New JobList(Me)
            End If
            Return _Jobs
        End Get
    End Property

    Private _Sequence As Integer
    Public Property Sequence() As Integer
        Get
            Return _Sequence
        End Get
        Set(ByVal Value As Integer)
            _Sequence = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing both for a top-level job and for a job whose parent is a non-Job element.
    ''' </summary>
    Public ReadOnly Property ParentJob() As Job
        Get
            If _Parent Is Nothing Then
                Return Nothing
            ElseIf TypeOf _Parent Is Job Then
                Return CType(_Parent, Job)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Empty string for root jobs, so callers can test for no parent without a null check.
    ''' </summary>
    Public ReadOnly Property ParentJobId() As String
        Get
            If ParentJob Is Nothing Then
                Return String.Empty
            Else
                Return ParentJob.id
            End If
        End Get
    End Property

    ''' <summary>
    ''' Pre-order: this job's id, then each child's whole subtree in list order. Reading id may
    ''' assign a new GUID to a job that has none.
    ''' </summary>
    Public Function GetIdList() As String()
        Dim Ids As New List(Of String)
        Ids.Add(Me.id)
        For Each Child As Job In Jobs
            Ids.AddRange(Child.GetIdList)
        Next
        Return Ids.ToArray
    End Function

    ''' <summary>
    ''' Depth counting only Job ancestors: a root is 0 and a grandchild is 2.
    ''' </summary>
    Public ReadOnly Property Level() As Integer
        Get
            If _Parent Is Nothing Then
                Return 0
            ElseIf TypeOf _Parent Is Job Then
                Return CType(_Parent, Job).Level + 1
            Else
                Return 0
            End If
        End Get
    End Property


    ''' <summary>
    ''' Names from the root down to this job, e.g. {"A","B","C"}; unlike FullName it always uses
    ''' Name and ignores any assigned full name.
    ''' </summary>
    Public Function NameParts() As String()
        If _Parent Is Nothing Then
            Return New String() {Name}
        ElseIf TypeOf _Parent Is Job Then
            Dim Items As New List(Of String)
            Items.AddRange(CType(_Parent, Job).NameParts)
            Items.Add(Name)
            Return Items.ToArray
        Else
            Return New String() {Name}
        End If
    End Function

    Public Overrides ReadOnly Property HasChildren() As Boolean
        Get
            ' Checks the backing field so the check does not create an empty child list.
            Return Not _Jobs Is Nothing AndAlso _Jobs.Count > 0
        End Get
    End Property

    Public Overrides ReadOnly Property Children() As ModelElement()
        Get
            ' Reading Jobs here creates the child list if needed, so an empty array is returned
            ' rather than Nothing.
            Return Jobs.ToArray
        End Get
    End Property

    Private _DirectCostEstimate As Dictionary(Of String, Decimal)
    Public ReadOnly Property DirectCostEstimate() As Dictionary(Of String, Decimal)
        Get
            If _DirectCostEstimate Is Nothing Then
                _DirectCostEstimate = New Dictionary(Of String, Decimal)
            End If
            Return _DirectCostEstimate
        End Get
    End Property

    ''' <summary>
    ''' Returns a boxed Decimal, 0D both for an empty account id and for an account with no
    ''' estimate, so callers cannot tell missing from zero.
    ''' </summary>
    Public Function GetAccountEstimate(ByVal AccountId As String) As Object
        If String.IsNullOrEmpty(AccountId) Then
            Return 0D
        ElseIf DirectCostEstimate.ContainsKey(AccountId) Then
            Return DirectCostEstimate(AccountId)
        Else
            Return 0D
        End If
    End Function

    Private _BillingMethod As ContractBillingMethodEnum
    Public Property BillingMethod() As ContractBillingMethodEnum
        Get
            Return _BillingMethod
        End Get
        Set(ByVal value As ContractBillingMethodEnum)
            _BillingMethod = value
        End Set
    End Property

    Private _Fee As Double
    Public Property Fee() As Double
        Get
            Return _Fee
        End Get
        Set(ByVal value As Double)
            _Fee = value
        End Set
    End Property

    Private _Price As Double
    Public Property Price() As Double
        Get
            Return _Price
        End Get
        Set(ByVal value As Double)
            _Price = value
        End Set
    End Property

    Private _IsProvisional As Boolean
    Public Property IsProvisional() As Boolean
        Get
            Return _IsProvisional
        End Get
        Set(ByVal value As Boolean)
            _IsProvisional = value
        End Set
    End Property
#End Region

End Class

<Serializable()> _
Public Class JobList
    Inherits ModelElementList(Of Job)

#Region " Constructor "

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.New(Owner)
    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Depth-first and case-insensitive: each job is checked, then its whole subtree, before the
    ''' next sibling. The first match in that order wins, or Nothing.
    ''' </summary>
    Public Shadows Function Find(ByVal id As String) As Job
        For Each Item As Job In Me
            If String.Compare(Item.id, id, True) = 0 Then
                Return Item
            Else
                Dim Temp As Job = Item.Jobs.Find(id)
                If Not Temp Is Nothing Then Return Temp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Pre-order list of every job in this list and all descendants.
    ''' </summary>
    Public Function Flatten() As List(Of Job)
        Dim Result As New List(Of Job)
        For Each Item As Job In Me
            Result.Add(Item)
            Result.AddRange(Item.Jobs.Flatten)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Searches the whole subtree in pre-order, so a parent precedes its matching descendants.
    ''' </summary>
    Public Function FindByContractType(ByVal ContractType As ContractTypeEnum) As List(Of Job)
        Dim Result As New List(Of Job)
        For Each Item As Job In Me
            If Item.ContractType = ContractType Then Result.Add(Item)
            Result.AddRange(Item.Jobs.FindByContractType(ContractType))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Looks only at direct members, not descendants, and compares names case-sensitively under
    ''' Option Compare Binary.
    ''' </summary>
    Public Function FindByName(ByVal Name As String) As Job
        For Each Item As Job In Me
            If Item.Name = Name Then Return Item
        Next
        Return Nothing
    End Function


#End Region


End Class
