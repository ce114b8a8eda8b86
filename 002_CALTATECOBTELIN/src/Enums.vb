''' <summary>
''' Defines the integer codes the program uses for account, budget, contract, date-range, pool,
''' rate, reporting and tax classifications. Many members are aliases that reuse another member's
''' value, so several names share one stored integer, and turning a number back into a name can give
''' any alias with that value. ModelStateFlags and ReportingCategoryFlags are marked Flags and are
''' meant to be combined with Or; the other enums are not marked Flags. In AccountClassEnum,
''' Summary, ExpenseAccount, GeneralLedger and Revenue all equal Expense (1), and Revenues equals
''' Income (2).
''' </summary>
Public Enum AccountClassEnum As Integer
    Other = 0
    Expense = 1
    Income = 2
    Summary = Expense
    ExpenseAccount = Expense
    GeneralLedger = Expense
    NotSet = Other
    Revenue = Expense
    Revenues = Income
End Enum

''' <summary>
''' Members run from 0 to 15 with no aliases, so each stored value names exactly one type, and a
''' zero-initialized field reads as AccountsPayable.
''' </summary>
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

''' <summary>
''' The lowercase members are aliases: dollar is 0, hr is 1, and both escalator and cost_escalator
''' are 5, the same value as PercentChange.
''' </summary>
Public Enum BudgetUnitEnum As Integer
    Dollars = 0
    Hours = 1
    Percent = 2
    PercentOfPay = 3
    PercentChange = 5
    dollar = Dollars
    hr = Hours
    escalator = PercentChange
    cost_escalator = PercentChange
End Enum

''' <summary>
''' Undefined, EscalatedAmount and DetailedBudget reuse 0, 1 and 3, and an unset field reads as None
''' (0).
''' </summary>
Public Enum BudgetingMethodEnum As Integer
    None = 0
    Escalation = 1
    FixedAmount = 2
    Detailed = 3
    Calculated = 4
    Detail_List = 5
    Detail_List_Totalled = 6
    Undefined = None
    EscalatedAmount = Escalation
    DetailedBudget = Detailed
End Enum

''' <summary>
''' Numbering starts at 1, so a default-initialized value of 0 matches no member.
''' </summary>
Public Enum CacheTypeEnum As Integer
    AccountAmount = 1
    IndirectRate = 2
    JobAccount = 3
End Enum

''' <summary>
''' Succeeded and Canceled are spelling aliases of Success and Cancelled, and a status that was
''' never assigned reads as Unknown (0).
''' </summary>
Public Enum CommandStatusEnum As Integer
    Unknown = 0
    Success = 1
    Failure = 2
    Cancelled = 3
    Succeeded = Success
    Canceled = Cancelled
End Enum

''' <summary>
''' CostComponent and ComponentBased both equal Component (1), so there are only three distinct
''' sources.
''' </summary>
Public Enum ComponentSourceEnum As Integer
    Account = 0
    Component = 1
    Value = 2
    CostComponent = Component
    ComponentBased = Component
End Enum

''' <summary>
''' CostPlusFixedFee shares 1 with CostPlus, so the two cannot be told apart once the value is
''' stored.
''' </summary>
Public Enum ContractBillingMethodEnum As Integer
    TimeAndMaterials = 0
    CostPlus = 1
    FixedPrice = 2
    CostPlusFixedFee = CostPlus
End Enum

''' <summary>
''' Five aliases fold into existing codes: Unassigned is 0, CostPlus is 2, FixedPriceFPI is 3, TM is
''' 4 and FFP is 5. Vendor (6) and FixedPriceLOE (7) have no alias.
''' </summary>
Public Enum ContractTypeEnum As Integer
    None = 0
    Commercial = 1
    CostType = 2
    OtherFlexiblyPriced = 3
    TimeAndMaterials = 4
    FirmFixedPrice = 5
    Vendor = 6
    FixedPriceLOE = 7
    Unassigned = None
    CostPlus = CostType
    FixedPriceFPI = OtherFlexiblyPriced
    FFP = FirmFixedPrice
    TM = TimeAndMaterials
End Enum

''' <summary>
''' Apart from the two Custom aliases at the end, members 0 to 27 are distinct and contiguous.
''' </summary>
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
    ' Presets that DateRange computes itself. Unspecified and NONE are Custom (explicit dates).
    ReportTaxYear = 20
    LastTaxYear = 21
    CurrentMonth = 22
    TwelveMonth = 23
    CurrentFiscalMonth = 24
    LastBillingBalance = 25
    SlidingLast30Days = 26
    BudgetYear = 27
    Unspecified = Custom
    NONE = Custom
End Enum

''' <summary>
''' Combine the values with Or: a model that is loaded and edited holds Loaded Or Changed = 6, and
''' the test (state And Changed) &lt;&gt; 0 picks out the edit bit whatever the other bits are.
''' </summary>
<Flags()>
Public Enum ModelStateFlags As Integer
    None = 0
    Loading = 1
    Loaded = 2
    Changed = 4
End Enum

''' <summary>
''' No member is 0, so a default-initialized field holds an unnamed value, and 9 and 10 are also
''' unnamed. The ten aliases from Home through SecondaryIndirect all equal Indirect (2). Allocation
''' and Base equal AllocationCenter (4), DirectNonLabor equals Direct (1), and Lump equals
''' Unallowable (3).
''' </summary>
Public Enum PoolClassEnum As Integer
    Direct = 1
    Indirect = 2
    Unallowable = 3
    AllocationCenter = 4
    Home = Indirect
    IndirectRate = Indirect
    Rate = Indirect
    RegularPool = Indirect
    Pool = Indirect
    OverheadPool = Indirect
    Overhead = Indirect
    ClassIndirect = Indirect
    PrimaryIndirect = Indirect
    SecondaryIndirect = Indirect
    Allocation = AllocationCenter
    DirectNonLabor = Direct
    Fringe = 5
    Monetary = 6
    Hybrid = 7
    Revenue = 8
    Lump = Unallowable
    Base = AllocationCenter
    Labor = 11
    Equipment = 12
    Expense = 13
End Enum

''' <summary>
''' Direct (0) is also the default value, and Labor and DirectCostPool alias it. Allocation and
''' AllocationPool equal AllocationCenter (3), GA is also GandA and General, Overhead is also
''' Indirect, Indirect_Overhead and Regular, and Fringe is also Indirect_Fringe.
''' </summary>
Public Enum PoolTypeEnum As Integer
    Direct = 0
    Fringe = 1
    Overhead = 2
    AllocationCenter = 3
    GA = 4
    Unallowable = 5
    ' Pool types of the incurred-cost proposal schedules and supplements.
    SchedB = 6
    SchedCS = 7
    SchedCF = 8
    SchedD = 9
    SchedG = 10
    Driver = 11
    Locations = 12
    Corporate = 13
    Pass_Through_Final = 14
    UnitRate = 15
    Allocation = AllocationCenter
    AllocationPool = AllocationCenter
    DirectCostPool = Direct
    Labor = Direct
    GandA = GA
    General = GA
    Indirect = Overhead
    Indirect_Fringe = Fringe
    Indirect_Overhead = Overhead
    ' Pools whose value-based base components carry amounts to other pools (the rate report's
    ' "derived from sources not in this pool" rows).
    Rate = AllocationCenter
    Regular = Overhead
End Enum

''' <summary>
''' Final, Generic, QuoteRate, Disbursement and Billing all equal Actual (0), which is also the
''' default of an unassigned field. None is -1, so "no rate type" has to be set explicitly, and the
''' value 5 has no member.
''' </summary>
Public Enum RateTypeEnum As Integer
    Actual = 0
    Provisional = 1
    Budget = 2
    Budget_LE = 3
    Budget_Std = 4
    Forcast = 6
    FullyBurdened = 7
    None = -1
    Final = Actual
    Generic = Actual
    QuoteRate = Actual
    Disbursement = Actual
    Billing = Actual
End Enum

''' <summary>
''' Combined members are bit unions. DirectLabor = 8 Or 128 = 136 and IRD = 16 Or 64 = 80, so (x And
''' Labor) &lt;&gt; 0 is true for DirectLabor, IndirectLabor and UnallowableLabor alike.
''' </summary>
<Flags()>
Public Enum ReportingCategoryFlags As Integer
    None = 0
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
    ' Not 1: the Account.ReportingCategory getter turns a stored 1, 2 or 4 (old encodings) into a
    ' labor category.
    ODC = 536870912
    CostPoolLabor = 2
    CostPoolRate = 4
    ThirdLevel = 32768
    Salary = 131072
    NOTCAPI = 262144
    NOTCAPI2 = 524288
    IRDLaborPlace = 1048576
    IRDLaborFringe = 2097152
    ''' <summary>
    ''' IsEnabled, like Other further down, is 0, the same as None. A bit test such as (x And
    ''' IsEnabled) is therefore always 0, and Enum.HasFlag(IsEnabled) is always True, so only an
    ''' equality test tells these names apart from other values.
    ''' </summary>
    IsEnabled = None
    NeedsRate = 8388608
    SalesTaxes = PayrollTax
    Equipment = 33554432
    FixedAssetMaintenance = 67108864
    BondCommissionFees = 134217728
    PurchasedServices = 268435456
    Benefit = GroupBenefit
    Benefits = GroupBenefit
    GroupBenefits = GroupBenefit
    Bonus = EmployeeBonus
    BP = BidAndPropsal
    RD = ResearchAndDevelopment
    IRD = Indirect Or ResearchAndDevelopment
    DirectCost = Direct
    DirectBP = BidAndPropsal
    DirectRD = ResearchAndDevelopment
    DirectMaterials = Direct Or Materials
    DirectSubcontractors = Direct Or SubcontractorExpenses
    DirectTravel = Direct Or Travel
    LaborDirect = DirectLabor
    LaborIndirect = IndirectLabor
    Material = Materials
    Subcontract = SubcontractorExpenses
    Subcontractor = SubcontractorExpenses
    Subcontracts = SubcontractorExpenses
    ''' <summary>
    ''' OtherDirectCosts and ProposedDirectLabor are the bare Direct bit (8), so a bit test against
    ''' them also matches DirectLabor, DirectMaterials and every other combination that carries
    ''' Direct.
    ''' </summary>
    OtherDirectCosts = Direct
    ProposedDirectLabor = Direct
    IsLabor = Labor
    LaborCategories = Labor
    LaborMask = Labor
    LaborUI = DirectLabor
    BenefitUI = PayrollTax
    ''' <summary>
    ''' DirectOtherUI = 256 + 512 + 1024 + 536870912 = 536872704. It carries no Direct bit, so
    ''' DirectTravel (264) overlaps it only through Travel.
    ''' </summary>
    DirectOtherUI = Travel Or Materials Or SubcontractorExpenses Or ODC
    Other = 0
End Enum

''' <summary>
''' Unlike ReportingCategoryFlags, these are sequential codes and not bits, so Labor (1) Or Travel
''' (2) gives Materials (3) rather than a combination.
''' </summary>
Public Enum SchedHCategoryEnum As Integer
    None = 0
    Labor = 1
    Travel = 2
    Materials = 3
    Subcontractor = 4
End Enum

''' <summary>
''' Federal is 0, so an unset authority reads as Federal.
''' </summary>
Public Enum TaxAuthorityEnum As Integer
    Federal = 0
    State = 1
    Local = 2
End Enum
