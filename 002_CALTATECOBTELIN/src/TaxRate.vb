Imports System
Imports System.Data.SQLite
Imports CALTATEC.OBTELIN.StringUtil


''' <summary>
''' Describes the set of variable tax rates
''' </summary>
Public Class TaxRate
    ' Initial values all driven from the database.
    ''' <summary>
    ''' Unique Tax rate id
    ''' </summary>
    Public Property id() As String = ""

    ''' <summary>
    ''' What is the name of the rate?
    ''' </summary>
    Public Property Name() As String = ""

    ''' <summary>
    ''' State, county, city or federal rate
    ''' </summary>
    Public Property Authority() As TaxAuthorityEnum = TaxAuthorityEnum.Federal

    ''' <summary>
    ''' Location name
    ''' </summary>
    Public Property Location() As String = ""

    ''' <summary>
    ''' Minimum wage to be taxed at this rate
    ''' </summary>
    Public Property MinWage() As Decimal = 0

    ''' <summary>
    ''' Maximum wage to be taxed at this rate
    ''' </summary>
    Public Property MaxWage() As Decimal = 0

    ''' <summary>
    ''' Associated tax account (assets account for tax payment excluding employee withholdings, 
    ''' because those never get posted to an account... they are always debited during payroll.
    ''' </summary>
    Public Property AccountId() As String = ""

    ''' <summary>
    ''' Non-zero applicable rate
    ''' </summary>
    Public Property Rate() As Decimal
        Get
            ' Only the getter rounds, to 4 places using the default round-half-to-even. The stored
            ' value keeps full precision, for example 0.06245 reads as 0.0624.
            Return System.Math.Round(_Rate, 4)
        End Get
        Set(ByVal value As Decimal)
            _Rate = value
        End Set
    End Property
    Private _Rate As Decimal = 0

    Public Sub New()
        id = StringUtil.NewId
    End Sub


    Public Sub New(ByVal id As String, ByVal Name As String, ByVal Authority As TaxAuthorityEnum, ByVal Location As String, ByVal Rate As Double, ByVal MaxWage As Double)
        Me.id = id
        Me.Name = Name
        Me.Authority = Authority
        Me.Location = Location
        ' MinWage is not set here and stays 0.
        Me.Rate = CType(Rate, Decimal)
        Me.MaxWage = CType(MaxWage, Decimal)
        Me.AccountId = ""
    End Sub

    ''' <summary>
    ''' Calculate the tax amount for a gross pay value.
    ''' </summary>
    ''' <param name="TotalPay">Total Pay (gross) for the period</param>
    ''' <returns>Decimal amount for tax levied</returns>
    Public Function GetAmount(ByVal TotalPay As Decimal) As Decimal
        Dim en As Decimal = 0

        ' A positive MaxWage caps the taxable pay, and zero means no cap. For example, a rate of
        ' 0.062 with MaxWage 1000 on pay of 1500 gives 62. MinWage is not used here.
        If MaxWage > 0 Then
            en = Math.Min(MaxWage, TotalPay)
        Else
            en = TotalPay
        End If
        Return Rate * (en)
    End Function

    ''' <summary>
    ''' Return the full name of the tax object as FL Sales, etc.
    ''' </summary>
    Public ReadOnly Property FullName()
        Get
            ' Federal rates omit the location; other rates are prefixed with it, for example "FL
            ' Sales".
            If Authority = TaxAuthorityEnum.Federal Then
                Return Name
            Else
                Return Location & " " & Name
            End If
        End Get
    End Property
End Class
