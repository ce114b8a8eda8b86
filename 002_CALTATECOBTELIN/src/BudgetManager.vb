' Creates, finds, names and opens budgets, each stored as an SQLite file next to the company file.
' CreateNew passes its settings to a BudgetLoader and returns the path it built, and Open loads a
' Budget from such a path. GetBudgetFiles finds a company's budget files by the name pattern, and
' GetBudgets reads each file's BudgetName setting. GetBudgetFilename makes the path for a new
' budget without overwriting an existing file.
Imports System.Data.SQLite
Imports System.IO

Public Class BudgetManager
    ''' <summary>
    ''' Budget files are named by the company file name plus this tag, the budget name and FileExt,
    ''' for example "Co.dat.OBTELINBudget_Plan.db".
    ''' </summary>
    Const FileTag = ".OBTELINBudget_"
    Const FileExt = ".db"

    Public Function CreateNew(Model As CostModel, BudgetYear As Integer, Name As String, Description As String, BudgetPeriod As DateRange, BasePeriod As DateRange) As String
        Dim Builder As New BudgetLoader

        Builder.Model = Model
        Builder.BudgetYear = BudgetYear
        Builder.Name = Name
        Builder.Description = Description
        Builder.BudgetPeriod = BudgetPeriod
        Builder.BasePeriod = BasePeriod

        If Builder.Build() Then
            Return Builder.Filename
        Else
            ' A failed build yields String.Empty rather than Nothing, so callers test for an empty
            ' path.
            Return String.Empty
        End If
    End Function
    Public Function Open(Filename As String) As Budget
        Dim bdg As New Budget

        bdg.Load(Filename)
        Return bdg
    End Function
    Public Function GetBudgets(Model As CostModel) As Dictionary(Of String, String)
        Dim bdf As New Dictionary(Of String, String)
        Dim name As Object

        For Each f As String In GetBudgetFiles(Model)
            Using cn As SQLiteConnection = DBUtil.OpenConnection(f, True)
                name = DBUtil.GetScalar(cn, "select Value from Settings where Name='BudgetName';")
                ' Keyed by file path, so two files with the same stored BudgetName both appear.
                bdf.Add(f, name)
                cn.Close()
            End Using
        Next
        Return bdf
    End Function
    Public Function GetBudgetFiles(Model As CostModel) As List(Of String)
        Dim bfl As New List(Of String)
        Dim cf As String = Model.Company.Filename
        Dim cp As String = Path.GetDirectoryName(cf)
        ' For company file "C:\Data\Co.dat" this searches C:\Data for "Co.dat.OBTELINBudget_*.db".
        Dim fs As String = String.Concat(Path.GetFileName(cf), FileTag, "*", FileExt)
        Dim fl() As String = Directory.GetFiles(cp, fs)

        For Each f As String In fl
            bfl.Add(Path.Combine(cp, f))
        Next
        Return bfl
    End Function
    Public Function GetBudgetName(BudgetFile As String) As String
        Dim n As String = Path.GetFileNameWithoutExtension(BudgetFile)
        ' The name is the text after the tag, so "Co.dat.OBTELINBudget_Plan (1)" gives "Plan (1)". A
        ' name without the tag is returned whole.
        Dim i As Integer = n.IndexOf(FileTag)

        If (i < 0) Then
            Return n
        Else
            Return n.Substring(i + FileTag.Length)
        End If
    End Function
    Public Function GetBudgetFilename(CompanyFile As String, BudgetName As String) As String
        Dim bf As String
        Dim fc As Integer

        For Each c As Char In Path.GetInvalidFileNameChars
            ' Characters not allowed in file names become underscores, so "Q1/Q2" gives "Q1_Q2".
            BudgetName = BudgetName.Replace(c, "_")
        Next
        bf = CompanyFile + FileTag + BudgetName + FileExt
        fc = 0
        ' If "Co.dat.OBTELINBudget_Plan.db" exists, " (1)" then " (2)" and so on are tried until a
        ' free name turns up.
        While File.Exists(bf)
            fc += 1
            bf = CompanyFile + FileTag + BudgetName + " (" & fc & ")" + FileExt
        End While
        Return bf
    End Function
End Class
