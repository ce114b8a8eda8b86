Imports System.IO
Imports System.Data.SQLite

''' <summary>
''' The attribute registers this class under "TestRecord" rather than its class name;
''' CommandRegistry finds it because the test assembly is passed in.
''' </summary>
<Command("TestRecord")>
Public Class RecordCommand
    Inherits BaseCommand
    ''' <summary>
    ''' These shared fields hold the last execution, so a test must run its own command just before
    ''' it reads them.
    ''' </summary>
    Public Shared LastParameters As CommandParameterCollection
    Public Shared LastTarget As Object
    ''' <summary>
    ''' Records the Parameters and Target the processor set before calling OnExecute.
    ''' </summary>
    Public Overrides Sub OnExecute()
        LastParameters = Parameters
        LastTarget = Target
    End Sub
End Class

Public Class CommandTarget
    ''' <summary>
    ''' Records the target's method calls in the order they arrive.
    ''' </summary>
    Public Calls As New List(Of String)
    Public Sub Refresh()
        Calls.Add("Refresh")
    End Sub
    ''' <summary>
    ''' A handler-shaped method; the Mode parameter reaches it through e.Command.
    ''' </summary>
    Public Sub SetMode(sender As Object, e As CommandEventArgs)
        Calls.Add("SetMode:" & e.Command.Parameters.GetString("Mode"))
    End Sub
End Class

Public Class CommandProcessorTests
    Public Sub New()
        ' xUnit builds this class for each test, so the registry is refilled from the library and
        ' test assemblies before every test.
        CommandRegistry.Register(GetType(CommandProcessor).Assembly, GetType(CommandProcessorTests).Assembly)
    End Sub

    <Fact>
    Public Sub RunsRegisteredCommandWithParameters()
        Dim T As New CommandTarget
        CommandProcessor.RegisterCommandTarget("test", T)
        ' Only the first "=" splits a parameter, so FileName keeps "a=b.xlsx"; the "test:" prefix
        ' selects the registered target.
        CommandProcessor.Execute("test:TestRecord?Name=ContractPL&FileName=a=b.xlsx")
        Assert.Same(T, RecordCommand.LastTarget)
        Assert.Equal("ContractPL", RecordCommand.LastParameters.GetString("Name"))
        Assert.Equal("a=b.xlsx", RecordCommand.LastParameters.GetString("FileName"))
    End Sub

    <Fact>
    Public Sub FallsBackToMethodOfTarget()
        Dim T As New CommandTarget
        CommandProcessor.RegisterCommandTarget("view1", T)
        ' These names are not commands in the registry, so the processor calls the target's
        ' methods of the same names.
        CommandProcessor.Execute("view1:Refresh")
        CommandProcessor.Execute("view1:SetMode?Mode=Worksheet")
        ' An unknown name on a target calls nothing and raises nothing.
        CommandProcessor.Execute("view1:NoSuchMethod")
        ' Only the two existing methods ran, in the order they were called.
        Assert.Equal({"Refresh", "SetMode:Worksheet"}, T.Calls.ToArray)
    End Sub

    <Fact>
    Public Sub SplitsTargetNameAndParameters()
        ' The target comes before ":", the command sits between ":" and "?", and the parameters
        ' follow "?".
        Assert.Equal("view", CommandProcessor.GetTargetName("view:SetViewMode?Mode=Report"))
        Assert.Equal("SetViewMode", CommandProcessor.GetCommandName("view:SetViewMode?Mode=Report"))
        Assert.Equal("Mode=Report", CommandProcessor.GetParmString("view:SetViewMode?Mode=Report"))
        ' The ":" appears only after "?", inside the parameters, so there is no target and the
        ' result is empty.
        Assert.Equal("", CommandProcessor.GetTargetName("Save?t=1:2"))
    End Sub
End Class

Public Class DateRangeTests
    <Fact>
    Public Sub MacrosGiveTheDatesTheirNamesSay()
        ' For any day in a month, LastMonth runs from the first of the month before to the last
        ' day of that month, which is the day before the first of this month.
        Dim LastMonth As New DateRange(DateMacroEnum.LastMonth)
        Dim FirstOfThisMonth As New Date(Today.Year, Today.Month, 1)
        Assert.Equal(FirstOfThisMonth.AddMonths(-1), LastMonth.Start.Date)
        Assert.Equal(FirstOfThisMonth.AddDays(-1), LastMonth.End.Date)

        Dim LastYear As New DateRange(DateMacroEnum.LastYear)
        Assert.Equal(New Date(Today.Year - 1, 1, 1), LastYear.Start.Date)
        Assert.Equal(New Date(Today.Year - 1, 12, 31), LastYear.End.Date)

        ' Twelve whole months, ending with last month.
        Dim Twelve As New DateRange(DateMacroEnum.TwelveMonth)
        Assert.Equal(FirstOfThisMonth.AddMonths(-12), Twelve.Start.Date)
        Assert.Equal(FirstOfThisMonth.AddDays(-1), Twelve.End.Date)

        ' Last quarter to date ends on the same day of last quarter, as last month to date does.
        Assert.Equal(Today.AddMonths(-3), New DateRange(DateMacroEnum.LastQuarterToDate).End.Date)
    End Sub

    <Fact>
    Public Sub WorkingDaysAndFiscalYearsKeepEveryDay()
        ' Two whole weeks from a Tuesday to a Monday are ten working days.
        Assert.Equal(10, DateUtil.GetWorkingDays(#10/1/2024#, #10/14/2024#))
        ' A fiscal year ending 28 February 2025 starts on 1 March 2024, after the leap day.
        Assert.Equal(#3/1/2024#, DateUtil.FiscalYear(#2/28/2025#).Start)
    End Sub

    <Fact>
    Public Sub StorageStringRoundTrips()
        ' A custom range keeps its macro and both dates through the storage string.
        Dim Custom As New DateRange(New Date(2025, 10, 1), New Date(2026, 9, 30))
        Dim Back As DateRange = DateRange.FromStorageString(Custom.ToStorageString, Nothing)
        Assert.Equal(DateMacroEnum.Custom, Back.Macro)
        Assert.Equal(New Date(2025, 10, 1), Back.Start)
        Assert.Equal(New Date(2026, 9, 30), Back.End)

        ' A preset keeps its macro through the storage string.
        Dim Preset As DateRange = DateRange.FromStorageString(New DateRange(DateMacroEnum.ThisQuarter).ToStorageString, Nothing)
        Assert.Equal(DateMacroEnum.ThisQuarter, Preset.Macro)
    End Sub

    <Fact>
    Public Sub BadStorageStringGivesTheDefault()
        Dim Fallback As New DateRange(DateMacroEnum.ThisYear)
        ' Each string breaks the stored form in its own way: one date with no end, letters inside
        ' a date, or a name that is no macro; Same shows that the fallback object itself is
        ' returned.
        Assert.Same(Fallback, DateRange.FromStorageString("!20250101", Fallback))
        Assert.Same(Fallback, DateRange.FromStorageString("!2025xx01_20251231", Fallback))
        Assert.Same(Fallback, DateRange.FromStorageString("NotAMacro", Fallback))
    End Sub
End Class

Public Class DBUtilTests
    <Fact>
    Public Sub ReadsAndWritesABudgetFile()
        ' A GUID in the file name gives each run its own database.
        Dim File As String = Path.Combine(Path.GetTempPath, "dbutil_" & Guid.NewGuid.ToString("N") & ".db")
        Try
            Assert.True(DBUtil.CreateDataFile(File))
            ' False opens a writable connection; the True further on opens a read-only one.
            Using Cn As SQLiteConnection = DBUtil.OpenConnection(File, False)
                Using Tx As SQLiteTransaction = Cn.BeginTransaction
                    ' One transaction creates the table and both rows; the second row is all nulls
                    ' to test the defaults.
                    DBUtil.ExecTransacted(Cn, Tx, "create table Jobs (JobId text, Fee real, BillingMethod integer, InceptionDate text);" &
                        "insert into Jobs values ('J1', 0.1, 2, '2025-03-01');" &
                        "insert into Jobs values ('J2', null, null, null);")
                    Tx.Commit()
                End Using
                Dim Table As DataTable = DBUtil.GetTable(Cn, "select * from Jobs order by JobId")
                Assert.Equal(2, Table.Rows.Count)
                ' The stored real 0.1 is converted to the requested Decimal type.
                Assert.Equal(0.1D, DBUtil.GetRowValue(Of Decimal)(Table.Rows(0), "Fee", 0D))
                ' The stored integer 2 comes back as the enum member FixedPrice, not as the
                ' default.
                Assert.Equal(ContractBillingMethodEnum.FixedPrice, DBUtil.GetRowValue(Table.Rows(0), "BillingMethod", ContractBillingMethodEnum.TimeAndMaterials))
                Assert.Equal(New Date(2025, 3, 1), DBUtil.GetRowValue(Table.Rows(0), "InceptionDate", Date.MinValue))
                ' DBNull and missing columns give the default.
                Assert.Equal(7D, DBUtil.GetRowValue(Of Decimal)(Table.Rows(1), "Fee", 7D))
                Assert.Equal("x", DBUtil.GetRowValue(Table.Rows(1), "NoSuchColumn", "x"))
                ' The filter is formatted with the arguments, and the matching row object itself
                ' is returned, or Nothing when no row matches.
                Assert.Same(Table.Rows(1), DBUtil.GetRow(Table, "JobId='{0}'", "J2"))
                Assert.Null(DBUtil.GetRow(Table, "JobId='{0}'", "J9"))
                DBUtil.ExecNonQuery(Cn, "update Jobs set Fee={0} where JobId='{1}';", 0.25, "J2")
                ' The sum is 0.1 + 0.25 = 0.35; SQLite reals are doubles, so the check uses six
                ' decimal places.
                Assert.Equal(0.35, CDbl(DBUtil.GetScalar(Cn, "select sum(Fee) from Jobs")), 6)
                ' A query that returns no rows gives Nothing rather than DBNull.
                Assert.Null(DBUtil.GetScalar(Cn, "select Fee from Jobs where JobId='J9'"))
            End Using
            Using Ro As SQLiteConnection = DBUtil.OpenConnection(File, True)
                ' The read-only connection rejects writes with a SQLiteException.
                Assert.Throws(Of SQLiteException)(Sub() DBUtil.ExecNonQuery(Ro, "delete from Jobs;"))
            End Using
        Finally
            ' Pooled connections can keep the file open, so the pools are cleared before the file
            ' is deleted.
            SQLiteConnection.ClearAllPools()
            IO.File.Delete(File)
        End Try
    End Sub

    <Fact>
    Public Sub SetIfChangedReportsOnlyRealChanges()
        Dim T As New DataTable
        T.Columns.Add("Name", GetType(String))
        T.Columns.Add("BasePay", GetType(Decimal))
        Dim R As DataRow = T.Rows.Add("Ann", 50000D)
        ' Or, not OrElse, so both calls run; equal values report no change.
        Assert.False(DBUtil.SetIfChanged(R, "Name", "Ann") Or DBUtil.SetIfChanged(R, "BasePay", 50000D))
        Assert.True(DBUtil.SetIfChanged(R, "BasePay", 52000D))
        Assert.Equal(52000D, R("BasePay"))
        ' o2s turns DBNull into an empty string.
        Assert.Equal("", DBUtil.o2s(DBNull.Value))
    End Sub
End Class
