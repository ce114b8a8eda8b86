Public Enum AccountClassEnum As Integer
    Other = 0
    Expense = 1
    Income = 2
End Enum

Public Enum AccountTypeEnum As Integer
    AccountsPayable = 0
    AccountsReceivable = 1
    Bank = 2
    CostOfGoodsSold = 3
    CreditCard = 4
    Equity = 5
    Expense = 6
    FixedAsset = 7
    Income = 8
    LongTermLiability = 9
    NonPosting = 10
    OtherAsset = 11
    OtherCurrentAsset = 12
    OtherCurrentLiability = 13
    OtherExpense = 14
    OtherIncome = 15
End Enum

Public Enum BudgetUnitEnum As Integer
    Dollars = 0
    Hours = 1
    Percent = 2
    PercentOfPay = 3
    ''' <summary>
    ''' No member has the value 4. The values are explicit, so adding a member does not shift
    ''' the others.
    ''' </summary>
    PercentChange = 5
End Enum

Public Enum BudgetingMethodEnum As Integer
    None = 0
    Escalation = 1
    FixedAmount = 2
    Detailed = 3
    Calculated = 4
End Enum

''' <summary>
''' There is no member for 0, so a default value of this type matches no member.
''' </summary>
Public Enum CacheTypeEnum As Integer
    AccountAmount = 1
    IndirectRate = 2
    JobAccount = 3
End Enum

Public Enum CommandStatusEnum As Integer
    Unknown = 0
    Success = 1
    Failure = 2
    Cancelled = 3
End Enum

Public Enum ComponentSourceEnum As Integer
    Account = 0
    Component = 1
    Value = 2
End Enum

Public Enum ContractBillingMethodEnum As Integer
    TimeAndMaterials = 0
    CostPlus = 1
    FixedPrice = 2
End Enum

Public Enum ContractTypeEnum As Integer
    None = 0
    Commercial = 1
    CostType = 2
    OtherFlexiblyPriced = 3
    TimeAndMaterials = 4
    FirmFixedPrice = 5
End Enum

Public Enum DateMacroEnum As Integer
    Custom = 0
    All = 1
    Today = 2
    ThisWeek = 3
    ThisWeekToDate = 4
    ThisMonth = 5
    ThisMonthToDate = 6
    ThisQuarter = 7
    ThisQuarterToDate = 8
    ThisYear = 9
    ThisYearToDate = 10
    Yesterday = 11
    LastWeek = 12
    LastWeekToDate = 13
    LastMonth = 14
    LastMonthToDate = 15
    LastQuarter = 16
    LastQuarterToDate = 17
    LastYear = 18
    LastYearToDate = 19
End Enum

''' <summary>
''' States combine, so Loaded Or Changed is 6.
''' </summary>
<Flags()>
Public Enum ModelStateFlags As Integer
    None = 0
    Loading = 1
    Loaded = 2
    Changed = 4
End Enum

''' <summary>
''' The numbering differs from PoolTypeEnum (Direct is 1 here and 0 there), so casting between
''' the two enums maps members wrongly.
''' </summary>
Public Enum PoolClassEnum As Integer
    Direct = 1
    Indirect = 2
    Unallowable = 3
    AllocationCenter = 4
End Enum

Public Enum PoolTypeEnum As Integer
    Direct = 0
    Fringe = 1
    Overhead = 2
    AllocationCenter = 3
    GA = 4
    Unallowable = 5
End Enum

Public Enum RateTypeEnum As Integer
    Actual = 0
    Provisional = 1
End Enum

<Flags()>
Public Enum ReportingCategoryFlags As Integer
    None = 0
    ''' <summary>
    ''' Single bits start at 8. The combined members below are unions, so DirectLabor is 136.
    ''' </summary>
    Direct = 8
    Indirect = 16
    BidAndPropsal = 32
    ResearchAndDevelopment = 64
    Labor = 128
    Travel = 256
    Materials = 512
    SubcontractorExpenses = 1024
    GroupBenefit = 2048
    PayrollTax = 4096
    EmployeeBonus = 8192
    Unallowable = 16384
    DirectLabor = Direct Or Labor
    IndirectLabor = Indirect Or Labor
    UnallowableLabor = Unallowable Or Labor
    ''' <summary>
    ''' Other shares 0 with None, so the two cannot be told apart and HasFlag(Other) is always
    ''' true.
    ''' </summary>
    Other = 0
End Enum

Public Enum SchedHCategoryEnum As Integer
    None = 0
    Labor = 1
    Travel = 2
    Materials = 3
    Subcontractor = 4
End Enum

Public Enum TaxAuthorityEnum As Integer
    Federal = 0
    State = 1
    Local = 2
End Enum
