' Turns a CostModel into the cost-model XML that ModelReader reads, either to a file (Write) or to
' an in-memory XmlDocument (WriteDocument). Both paths create an XWriter, set _IsOpen so the Model
' and Filename setters are ignored meanwhile, and run WriteCostModel. WriteCostModel writes a
' namespaced CostModel root, then the pools, accounts and jobs in that order. Pool, account and
' contract types are written by name through Enum.GetName, and the reader's Enum.Parse accepts
' those names.
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class ModelWriter
    Private w As XWriter
    Private _Model As CostModel
    Private _Filename As String
    Private _IsOpen As Boolean

    Public Property Model() As CostModel
        Get
            Return _Model
        End Get
        Set(ByVal value As CostModel)
            If (_IsOpen) Then Exit Property
            _Model = value
        End Set
    End Property

    Public Property Filename() As String
        Get
            ' As in ModelReader, falls back to the model's ModelFile when no name was set.
            If _Filename = "" Then
                If _Model Is Nothing Then
                    Return String.Empty
                Else
                    Return _Model.ModelFile
                End If
            Else
                Return _Filename
            End If
        End Get
        Set(ByVal value As String)
            If (_IsOpen) Then Exit Property
            _Filename = value
        End Set
    End Property

    Public Sub Write()
        If Model Is Nothing Then
            Throw New Exception("No cost model supplied to cost model writer")
        End If

        If String.IsNullOrEmpty(Filename) Then
            Throw New Exception("Cannot save cost model - no filename supplied")
        End If

        _IsOpen = True

        ' XWriter writes straight to Filename.
        w = New XWriter(Filename)
        w.Indent = True
        WriteCostModel()
        w.Close()
        _IsOpen = False

    End Sub

    ''' <summary>
    ''' Builds the same XML as Write, but into a StringBuilder, then parses it back. w.Close runs
    ''' before the text is read.
    ''' </summary>
    Public Function WriteDocument(ByVal Model As CostModel) As System.Xml.XmlDocument
        Me.Model = Model
        Dim sb As New StringBuilder

        Using sr As New StringWriter(sb)
            _IsOpen = True
            w = New XWriter(sr)
            w.Indent = True
            WriteCostModel()
            w.Close()
            _IsOpen = False
        End Using

        Dim doc As New XmlDocument
        doc.LoadXml(sb.ToString)
        Return doc
    End Function

    Private Sub WriteCostModel()
        w.Root("CostModel", CostModel.NAMESPACE_URI)
        w.Attribute("Company", _Model.Company.Filename, "")
        w.Attribute("Version", _Model.Version)
        WriteCostPools()
        WriteAccounts()
        WriteJobs()
        w.EndElement()
    End Sub

    Private Sub WriteCostPools()
        ' Sorts the model's own list in place, so writing also changes the pool order in memory.
        _Model.CostPools.Sort()

        w.Element("CostPools")
        For Each Pool As CostPool In _Model.CostPools
            WriteCostPool(Pool)
        Next
        w.EndElement()

    End Sub

    Private Sub WriteCostPool(ByVal Pool As CostPool)
        w.Element("CostPool")
        w.Attribute("id", Pool.id)
        w.Attribute("Name", Pool.Name)
        w.Attribute("PoolType", [Enum].GetName(GetType(PoolTypeEnum), Pool.PoolType))
        ' AccountId is how the reader links the pool back to an account; if the reader can't
        ' resolve it, the pool is removed and an issue is recorded.
        w.Attribute("AccountId", Pool.Account.id)
        w.Attribute("ShortName", Pool.ShortName, Pool.Name)
        w.Attribute("UseForCOM", Pool.UseForCOM, False)

        ' Rate, allocation units and component lists are written only for Indirect and
        ' AllocationCenter pools; for any other class, the reader builds the pool with no
        ' components.
        If (Pool.PoolClass = PoolClassEnum.Indirect OrElse Pool.PoolClass = PoolClassEnum.AllocationCenter) Then
            w.Attribute("ProvisionalRate", Pool.ProvisionalRate, 0)
            w.Attribute("AllocationUnits", Pool.AllocationUnits, "")

            w.Element("PoolComponents")
            For Each c As CostComponent In Pool.PoolComponents
                WriteComponent(c)
            Next
            w.EndElement()

            w.Element("BaseComponents")
            For Each c As CostComponent In Pool.BaseComponents
                WriteComponent(c)
            Next
            w.EndElement()
        End If

        w.EndElement()
    End Sub

    Private Sub WriteComponent(ByVal Component As CostComponent)
        w.Element("Component")
        w.Attribute("id", Component.id)
        w.Attribute("Name", Component.Name)
        w.Attribute("SourceType", DeclaredName(GetType(ComponentSourceEnum), Component.SourceType))
        w.Attribute("SourceId", Component.SourceId)

        ' Value and Units belong only to value-based components. The DirectCast relies on a Value
        ' source type meaning the object is a ValueBasedComponent.
        If Component.SourceType = ComponentSourceEnum.Value Then
            w.Attribute("Value", DirectCast(Component, ValueBasedComponent).Value)
            w.Attribute("Units", DirectCast(Component, ValueBasedComponent).Units, "")
        End If
        w.EndElement()
    End Sub

    ''' <summary>
    ''' The first member declared with Value. GetName may give an alias declared after it (Component
    ''' as "CostComponent"), and ModelReader selects components by the first name.
    ''' </summary>
    Private Function DeclaredName(ByVal EnumType As Type, ByVal Value As Object) As String
        ' First throws InvalidOperationException if no member has the given value, such as an
        ' undefined number cast to the enum.
        Return EnumType.GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).First(Function(f) CInt(f.GetValue(Nothing)) = CInt(Value)).Name
    End Function

    Private Sub WriteAccounts()
        w.Element("Accounts")
        For Each a As Account In _Model.Accounts
            WriteAccount(a)
        Next
        w.EndElement()
    End Sub

    ''' <summary>
    ''' A nested Accounts element is written only for accounts with children, so leaf accounts get
    ''' none. The reader's // query finds accounts at every depth.
    ''' </summary>
    Private Sub WriteAccounts(ByVal Parent As Account)
        If (Parent.Accounts.Count > 0) Then
            w.Element("Accounts")
            For Each a As Account In Parent.Accounts
                WriteAccount(a)
            Next
            w.EndElement()
        End If
    End Sub

    Private Sub WriteAccount(ByVal Account As Account)
        w.Element("Account")
        w.Attribute("id", Account.id)
        ' The name goes out without its number, which has its own AccountNumber attribute.
        w.Attribute("Name", Account.NameWithoutNumber)
        w.Attribute("AccountNumber", Account.AccountNumber, "")
        w.Attribute("AccountType", [Enum].GetName(GetType(AccountTypeEnum), Account.AccountType))
        w.Attribute("ReportingCategory", Account.ReportingCategory, 0)
        w.Attribute("ShowSeparatelyOnScheduleH", Account.ShowSeparatelyOnScheduleH, False)
        w.Attribute("BudgetingMethod", Account.BudgetingMethod, 0)
        WriteAccounts(Account)
        w.EndElement()
    End Sub

    Private Sub WriteJobs()
        w.Element("Jobs")
        For Each Job As Job In _Model.Jobs
            WriteJob(Job)
        Next
        w.EndElement()
    End Sub


    Private Sub WriteJob(ByVal Job As CALTATEC.OBTELIN.Job)
        ' A job is written if it has a contract type, or if it is excluded and is the top of an
        ' excluded branch (no parent, or a parent that isn't excluded). For example, an excluded
        ' job with ContractType None under an excluded parent is not written, so the reader leaves
        ' that job as it is in the model.
        If (Job.ContractType <> ContractTypeEnum.None OrElse (Job.Excluded AndAlso (Job.ParentJob Is Nothing OrElse Job.ParentJob.Excluded = False))) Then
            w.Element("Job")

            w.Attribute("id", Job.id)
            w.Attribute("Name", Job.Name)
            w.Attribute("ContractType", [Enum].GetName(GetType(ContractTypeEnum), Job.ContractType))
            w.Attribute("ContractDescription", Job.ContractDescription, "")
            w.Attribute("ContractNumber", Job.ContractNumber, "")
            w.Attribute("JobNumber", Job.JobNumber, "")
            ' Dates go out as yyyy-MM-dd, a form the reader's Date.Parse accepts;
            ' DateTime.MinValue is passed as the default.
            w.Attribute("InceptionDate", Job.InceptionDate.ToString("yyyy-MM-dd"), DateTime.MinValue.ToString("yyyy-MM-dd"))
            w.Attribute("ExpirationDate", Job.ExpirationDate.ToString("yyyy-MM-dd"), DateTime.MinValue.ToString("yyyy-MM-dd"))
            w.Attribute("TotalFundedAmount", Job.TotalFundedAmount, 0)
            w.Attribute("ContractCeiling", Job.ContractCeiling, 0)
            w.Attribute("Excluded", Job.Excluded, False)

            ' Only non-zero estimate lines are written, and the Estimate element is left out when
            ' none remain.
            If (Job.DirectCostEstimate.Any(Function(x) x.Value <> 0)) Then
                w.Element("Estimate")
                For Each kvp As KeyValuePair(Of String, Decimal) In Job.DirectCostEstimate.Where(Function(x) x.Value <> 0)
                    w.Element("Item")
                    w.Attribute("Account", kvp.Key)
                    w.Attribute("Amount", kvp.Value)
                    w.EndElement()
                Next
                w.EndElement()
            End If

            w.EndElement()
        End If

        ' Children are visited after this job's element is closed, whether or not the job itself
        ' was written, so nested jobs appear as siblings under Jobs; the reader's // query finds
        ' them anyway.
        For Each Job_ As Job In Job.Jobs
            WriteJob(Job_)
        Next

    End Sub
End Class
