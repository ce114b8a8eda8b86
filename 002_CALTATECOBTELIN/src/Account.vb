' Models a chart of accounts as a tree. Each Account keeps its sub-accounts in an AccountList that
' it creates lazily, and its Parent links back upward. Some values are inherited down the tree: an
' empty reporting category and the cost pool come from the nearest ancestor, and the full name is
' built from the ancestors. Amounts are looked up per account through Cache and summed recursively
' over sub-accounts. AccountBasedComponent wraps one account as a cost component whose amounts are
' that account's subtree totals. AccountList provides depth-first searches and flattening over the
' subtree below it.
Option Strict On
Imports CALTATEC.OBTELIN.AppConfig

<Serializable()> _
Public Class Account
    Inherits ModelElement
    Implements ICostComponentSource

    Private _Name As String
    Private _AccountNumber As String
    Private _AccountType As AccountTypeEnum
    Private _FullName As String
    Private _IsActive As Boolean
    Private _ReportingCategory As ReportingCategoryFlags
    ''' <summary>
    ''' Created on the first read of Accounts and Nothing until then, which HasChildren relies on to
    ''' avoid creating empty lists.
    ''' </summary>
    Private _Accounts As AccountList
    Private _Pool As CostPool
    Private _ShowSeparatelyOnScheduleH As Boolean = False
    Private _BudgetingMethod As BudgetingMethodEnum


    Public Overrides Property Name() As String
        Get
            ' Whether the number is shown depends on the owning model; with no model attached the
            ' plain name is returned.
            If (Not Model Is Nothing) AndAlso (Model.UseAccountNumbers) Then Return NameWithNumber
            Return NameWithoutNumber
        End Get
        Set(ByVal value As String)
            ' Accepts a bare name or a name with a number. The stored number is only replaced when
            ' parsing finds one; a Nothing or empty Number compares equal to "" in VB. So renaming
            ' without a number keeps the existing number.
            Dim ParsedName = AccountName.Parse(value)
            _Name = ParsedName.Name
            If ParsedName.Number <> "" Then
                _AccountNumber = ParsedName.Number
            End If
        End Set
    End Property
    Public ReadOnly Property NameWithoutNumber() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property NameWithNumber() As String
        Get
            If String.IsNullOrEmpty(_AccountNumber) Then Return _Name
            ' For example, number "6100" and name "Rent" give "6100", a space, the ChrW(&HB7)
            ' separator, a space, then "Rent".
            Return _AccountNumber & " " & ChrW(&HB7) & " " & _Name
        End Get
    End Property

    Public Property AccountNumber() As String
        Get
            Return _AccountNumber
        End Get
        Set(ByVal value As String)
            _AccountNumber = value
        End Set
    End Property
    Public Property AccountType() As AccountTypeEnum
        Get
            Return _AccountType
        End Get
        Set(ByVal value As AccountTypeEnum)
            _AccountType = value
        End Set
    End Property
    Public ReadOnly Property AccountClass() As AccountClassEnum
        Get
            ' Groups the account types into three classes; any type not listed here falls into
            ' Other.
            Select Case _AccountType
                Case AccountTypeEnum.CostOfGoodsSold, AccountTypeEnum.Expense, AccountTypeEnum.OtherExpense
                    Return AccountClassEnum.Expense
                Case AccountTypeEnum.Income, AccountTypeEnum.OtherIncome
                    Return AccountClassEnum.Income
                Case Else
                    Return AccountClassEnum.Other
            End Select
        End Get
    End Property
    Public Property FullName As String
        Get
            ' A stored full name wins. Otherwise the name is built recursively, so parent
            ' "Expenses" and child "Rent" give "Expenses:Rent". A stored full name on an ancestor
            ' becomes the prefix for its descendants.
            If String.IsNullOrEmpty(_FullName) Then
                If ParentAccount Is Nothing Then
                    Return _Name
                Else
                    Return ParentAccount.FullName + ":" + _Name
                End If
            Else
                Return _FullName
            End If
        End Get
        Set(value As String)
            _FullName = value
        End Set
    End Property
    Public Property ReportingCategory() As ReportingCategoryFlags
        Get
            ' A zero field means the category is inherited from the nearest ancestor with a
            ' non-zero value. A top-level account with no value reports None.
            If _ReportingCategory = 0 Then
                If ParentAccount Is Nothing Then
                    Return ReportingCategoryFlags.None
                Else
                    Return ParentAccount.ReportingCategory
                End If
            Else  'ugly hack to convert old database entries containing DirectAndIndirect
                ' Reading can rewrite the field. A stored value with either of the two lowest bits
                ' set becomes DirectLabor. Otherwise a value with the bit of value 4 becomes
                ' IndirectLabor. Any other value is returned unchanged.
                If (_ReportingCategory And 3) <> 0 Then
                    _ReportingCategory = ReportingCategoryFlags.DirectLabor
                ElseIf (_ReportingCategory And 4) <> 0 Then
                    _ReportingCategory = ReportingCategoryFlags.IndirectLabor
                End If
                Return _ReportingCategory
            End If
        End Get
        Set(ByVal value As ReportingCategoryFlags)
            ' Setting a sub-account to its parent's effective category stores None rather than a
            ' duplicate. For example, with the parent on DirectLabor, setting the child to
            ' DirectLabor leaves the child's field holding None.
            If ParentAccount Is Nothing Then
                _ReportingCategory = value
            ElseIf value = ParentAccount.ReportingCategory Then
                _ReportingCategory = ReportingCategoryFlags.None
            Else
                _ReportingCategory = value
            End If
        End Set
    End Property


    Public ReadOnly Property ParentAccount() As Account
        Get
            ' Nothing for a top-level account, whether its Parent is Nothing or an element of
            ' another type; the upward walks in this class use this to detect the root.
            Return TryCast(Parent, Account)
        End Get
    End Property
    Public ReadOnly Property ParentAccountId() As String
        Get
            If ParentAccount Is Nothing Then
                Return String.Empty
            Else
                Return ParentAccount.id
            End If
        End Get
    End Property
    Public Property ShowSeparatelyOnScheduleH() As Boolean
        Get
            Return _ShowSeparatelyOnScheduleH
        End Get
        Set(ByVal value As Boolean)
            _ShowSeparatelyOnScheduleH = value
        End Set
    End Property
    Public Property Pool() As CostPool
        Get
            ' A sub-account always reports its parent's pool, which ends at the top-level
            ' account's pool. The setter still stores a value on a sub-account, but that value is
            ' not read while it has an Account parent.
            If ParentAccount Is Nothing _
                Then Return _Pool _
                Else Return ParentAccount.Pool
        End Get
        Set(ByVal value As CostPool)
            _Pool = value
        End Set
    End Property
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Public ReadOnly Property Accounts() As AccountList
        Get
            If _Accounts Is Nothing Then _Accounts = New AccountList(Me)
            Return _Accounts
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return Name
    End Function
    Public Function IsSubAccountOf(ByVal Account As Account) As Boolean
        ' Walks up through Account parents only. An account is not a sub-account of itself, and
        ' the walk returns False at the first parent that is not an Account.
        If Parent Is Nothing Then Return False
        Dim ParentAccount = TryCast(Parent, Account)
        If ParentAccount Is Nothing Then Return False
        If ParentAccount Is Account Then Return True
        Return ParentAccount.IsSubAccountOf(Account)
    End Function
    Public Function GetIdList() As String()
        ' Returns this id, then the ids of all descendants in depth-first pre-order. For example,
        ' A with children B (which has child C) and D gives A, B, C, D.
        Dim List = New List(Of String)
        List.Add(id)

        For Each Account As Account In Accounts
            List.AddRange(Account.GetIdList())
        Next

        Return List.ToArray
    End Function
    Public ReadOnly Property Level() As Integer
        Get
            If ParentAccount Is Nothing Then
                ' Top-level accounts are level 0, and each step down adds 1.
                Return 0
            Else
                Return 1 + ParentAccount.Level
            End If
        End Get
    End Property
    Public Function GetAmount(ByVal DateRange As DateRange) As Double
        ' Returns only this account's own amount from Cache for the range; GetTotal adds the
        ' sub-accounts.
        Return Cache(DateRange, id)
    End Function
    Public Function GetTotal(ByVal DateRange As DateRange) As Double
        ' Recursive subtree sum. For example, an own amount of 100 with child totals of 40 and 60
        ' gives 200.
        Dim Total As Double = 0.0
        For Each ChildAccount As Account In Accounts
            Total += ChildAccount.GetTotal(DateRange)
        Next
        Return Total + GetAmount(DateRange)
    End Function
    Public Function GetJobAmount(ByVal DateRange As DateRange, ByVal JobId As String) As Double
        ' Per-job counterpart of GetAmount, looked up by range, job id and this account's id.
        Return Cache.JobAccountAmount(DateRange, JobId, id)
    End Function
    Public Function GetJobTotal(ByVal DateRange As DateRange, ByVal JobId As String) As Double
        Dim Total As Double = 0.0
        For Each ChildAccount As Account In Accounts
            Total += ChildAccount.GetJobTotal(DateRange, JobId)
        Next
        Return Total + GetJobAmount(DateRange, JobId)
    End Function
    Public Function HasAnyDataForJob(ByVal DateRange As DateRange, ByVal JobId As String) As Boolean
        ' Only a strictly positive amount counts as data, so zero or negative job amounts report
        ' False unless a descendant has a positive one. The search stops at the first hit.
        If GetJobAmount(DateRange, JobId) > 0.0 Then
            Return True
        End If
        For Each ChildAccount As Account In Accounts
            If ChildAccount.HasAnyDataForJob(DateRange, JobId) Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Overrides ReadOnly Property HasChildren() As Boolean
        Get
            ' Reads the field instead of Accounts so the check does not create an empty list; a
            ' created but empty list also counts as having no children.
            Return (Not _Accounts Is Nothing) AndAlso (_Accounts.Count > 0)
        End Get
    End Property
    Public Overrides ReadOnly Property Children() As ModelElement()
        Get
            ' Unlike HasChildren, this goes through Accounts and so creates the list if needed.
            Return Accounts.ToArray
        End Get
    End Property
    Public ReadOnly Property TopLevelAccount() As Account
        Get
            If ParentAccount Is Nothing Then Return Me
            Return ParentAccount.TopLevelAccount
        End Get
    End Property
    Public Overrides Property ShortName() As String
        Get
            ' Falls back to the name without the number, whatever the model's UseAccountNumbers
            ' setting.
            If String.IsNullOrEmpty(_ShortName) Then
                Return NameWithoutNumber
            Else
                Return _ShortName
            End If
        End Get
        Set(ByVal value As String)
            MyBase.ShortName = value
        End Set
    End Property
    Default Public ReadOnly Property InReportingCategory(ByVal Flag As ReportingCategoryFlags) As Boolean
        Get
            ' True when any bit of Flag is present in the effective category, so a combined flag
            ' matches on a single bit. FindAllFlag instead requires all bits.
            Return (ReportingCategory And Flag) <> 0
        End Get
    End Property

    Public Property BudgetingMethod As BudgetingMethodEnum
        Get
            Return _BudgetingMethod
        End Get
        Set(value As BudgetingMethodEnum)
            _BudgetingMethod = value
        End Set
    End Property

    Public ReadOnly Property DefaultBudgetingMethod As BudgetingMethodEnum
        Get
            ' Uses the effective, possibly inherited, category. Any overlap with Labor, Direct,
            ' PayrollTax or GroupBenefit gives Calculated; everything else gives Escalation.
            If (ReportingCategory And ReportingCategoryFlags.Labor) <> 0 Then
                Return BudgetingMethodEnum.Calculated
            ElseIf (ReportingCategory And ReportingCategoryFlags.Direct) <> 0 Then
                Return BudgetingMethodEnum.Calculated
            ElseIf (ReportingCategory And ReportingCategoryFlags.PayrollTax) <> 0 Then
                Return BudgetingMethodEnum.Calculated
            ElseIf (ReportingCategory And ReportingCategoryFlags.GroupBenefit) <> 0 Then
                Return BudgetingMethodEnum.Calculated
            Else
                Return BudgetingMethodEnum.Escalation
            End If
        End Get
    End Property
End Class
<Serializable()>
Public Class AccountBasedComponent
    Inherits CostComponent

    Public Overloads Property Source As Account
        Get
            ' _Source is the base class's field, and DirectCast throws if it holds anything other
            ' than an Account or Nothing.
            Return DirectCast(_Source, Account)
        End Get
        Set(ByVal value As Account)
            _Source = value
        End Set
    End Property
    Public Overrides Property Name As String
        Get
            ' The component's name always follows the source account's Name, including the number
            ' when the model shows numbers. Assigned names are ignored.
            If _Source Is Nothing Then Return String.Empty
            Return _Source.Name
        End Get
        Set(ByVal value As String)
            'do nothing
        End Set
    End Property
    Public Overrides ReadOnly Property SourceType As ComponentSourceEnum
        Get
            Return ComponentSourceEnum.Account
        End Get
    End Property
    Public Overrides Function GetAmount(ByVal DateRange As DateRange) As Double
        If Source Is Nothing Then Return 0.0
        ' Uses the subtree total, so sub-account amounts are included; with no source the amount
        ' is zero.
        Return Source.GetTotal(DateRange)
    End Function
    Public Overrides Function GetAmount(DateRange As DateRange, JobId As String) As Double
        If Source Is Nothing Then Return 0.0
        Return Source.GetJobTotal(DateRange, JobId)
    End Function
    Public Overrides Function OriginalAccount() As Account
        Return Source
    End Function
    Public Overrides Function IsUnallowable() As Boolean
        ' Checks the source's effective pool, which a sub-account inherits. When the condition
        ' fails, the function ends without a Return and yields the Boolean default, False.
        If (Not Source Is Nothing) AndAlso (Not Source.Pool Is Nothing) AndAlso (Source.Pool.PoolType = PoolTypeEnum.Unallowable) Then Return True
    End Function
End Class
<Serializable()> _
Public Class AccountList
    Inherits ModelElementList(Of Account)

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.New(Owner)
    End Sub
    Public Overloads Function Find(ByVal id As String) As Account
        ' Case-insensitive, depth-first id search: each item is checked, then its whole subtree,
        ' before the next sibling. Returns Nothing when no account matches.
        For Each Item As Account In Me
            If String.Compare(Item.id, id, True) = 0 Then Return Item
            Dim ChildItem = Item.Accounts.Find(id)
            If Not ChildItem Is Nothing Then Return ChildItem
        Next
        Return Nothing
    End Function
    Public Function FindAllFlag(ByVal Flag As ReportingCategoryFlags) As List(Of Account)
        Dim Result = New List(Of Account)
        For Each Item As Account In Me
            ' Requires every bit of Flag to be present. Results come in pre-order, and children
            ' are searched even when their parent does not match.
            If (Item.ReportingCategory And Flag) = Flag Then Result.Add(Item)
            Result.AddRange(Item.Accounts.FindAllFlag(Flag))
        Next
        Return Result
    End Function
    Public Function FindAllFlag(ByVal Flag As ReportingCategoryFlags, ByVal LeafOnly As Boolean, Optional ByVal Exclude As ReportingCategoryFlags = ReportingCategoryFlags.None) As List(Of Account)
        Dim Result = New List(Of Account)
        For Each Item As Account In Me
            ' Keeps an item that has all bits of Flag and none of Exclude. With LeafOnly, the item
            ' must also report no children through HasChildren. Descendants are always searched,
            ' so a non-matching parent can still contribute matching children.
            If (Item.ReportingCategory And Flag) = Flag Then
                If (Item.ReportingCategory And Exclude) = 0 Then
                    If (Not LeafOnly) OrElse (Not Item.HasChildren) Then Result.Add(Item)
                End If
            End If
            Result.AddRange(Item.Accounts.FindAllFlag(Flag, LeafOnly, Exclude))
        Next
        Return Result
    End Function
    Public Function FindAllByAccountType(ByVal AccountTypes As List(Of AccountTypeEnum)) As List(Of Account)
        Dim Result = New List(Of Account)
        For Each Item As Account In Me
            ' An item matches when its type is any of the listed types, and every level of
            ' sub-accounts is searched.
            If AccountTypes.Contains(Item.AccountType) Then Result.Add(Item)
            Result.AddRange(Item.Accounts.FindAllByAccountType(AccountTypes))
        Next
        Return Result
    End Function
    Public Function FindByName(ByVal Name As String) As Account
        For Each Item As Account In Me
            ' Searches only the direct items, not sub-accounts. When numbers are hidden, both the
            ' bare name and the numbered form match; when they are shown, Name already is the
            ' numbered form.
            If (Item.Name = Name) OrElse (Item.NameWithNumber = Name) Then Return Item
        Next
        Return Nothing
    End Function
    Public Function Flatten() As List(Of Account)
        Dim L As New List(Of Account)
        ' Pre-order: each account comes right before all of its descendants.
        For Each Item As Account In Me
            L.Add(Item)
            L.AddRange(Item.Accounts.Flatten)
        Next
        Return L
    End Function

End Class
