' Builds an org chart image from budget data by turning the Employees table into a tree of
' TreeNode objects, sizing a uniform box from the longest name or title, and painting every node
' onto a white bitmap. Build runs Load, Layout and Draw in that order, and each step depends on
' the previous one. Layout needs the tree and WidestString that Load fills in, and Draw needs the
' node positions that Layout produces. The _RightMost map holds the rightmost node recorded per
' level; Layout clears it before each root layout pass.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace OrgChart
    Public Class OrgTree

        Private Root As TreeNode

        ' Hold everything in pixels (96dpi assumed) for simplicity
        ' This is the total width of the outlined box including margins
        Public Property BoxWidth As Single
        Public Property BoxHeight As Single
        Public Property NameFont As Font
        Public Property TitleFont As Font
        Public Property TextWidth As Single
        Public Property TextHeight As Single
        Public Property ox As Object = 16.0F
        Public Property oy As Object = 48.0F
        Public Property Title As String
        Private MaxDepth As Integer
        Private WidestString As Object = ""

        Public Property Image As System.Drawing.Image

        Public Function Build(ByVal Budget As Budget) As System.Drawing.Image
            Load(Budget)
            Layout()
            Draw()
            Return Image
        End Function

        Public Sub Load(ByVal Budget As Budget)

            Root = New TreeNode
            ' The root's id equals the value that null SupervisorId entries are replaced with
            ' below, so employees with no supervisor become its direct children.
            Root.id = ""
            Root.Name = Budget.Model.Company.Name
            Root.Tree = Me

            'CalcRates must be called to recalc the Excluded flag in the Employees table
            Dim DS As New DataSet
            Budget.CalcRates(DS)
            Dim EmpTable As DataTable = DS.Tables("Employees")
            'Replace null values with empty strings
            Dim text() As String = {"EmployeeId", "SupervisorId", "Name", "Title"}

            ' Replacing nulls lets the Select filter compare SupervisorId as text and lets the
            ' Length checks in LoadNode run. Defaulting Excluded to False keeps rows that have no
            ' flag.
            For Each Row In EmpTable.Rows
                For Each field In text
                    If IsDBNull(Row(field)) Then Row(field) = String.Empty
                Next
                If IsDBNull(Row("Excluded")) Then Row("Excluded") = False
            Next
            LoadNode(Root, EmpTable)
        End Sub

        Private Sub LoadNode(ByVal ParentNode As TreeNode, ByVal EmpTable As DataTable)

            ' Selects the rows that report to ParentNode and are not excluded, ordered by Name.
            ' Single quotes in the id are doubled so an id such as O'Neil does not end the filter
            ' string early.
            For Each Row As DataRow In EmpTable.Select(String.Format("SupervisorId='{0}' and Excluded <> 'True'", ParentNode.id.Replace("'", "''")), "Name")
                Dim Node As New TreeNode
                Node.id = DBUtil.GetRowValue(Of String)(Row, "EmployeeId", "")
                Node.Name = DBUtil.GetRowValue(Of String)(Row, "Name", "")
                Node.Title = DBUtil.GetRowValue(Of String)(Row, "Title", "")
                ParentNode.AddChild(Node)
                ' The recursion is depth first, so each subtree is complete before the next
                ' sibling is read.
                LoadNode(Node, EmpTable)
                ' Length here is a character count, not a measured width; Layout measures this
                ' string to size every box.
                If Node.Name.Length > WidestString.Length Then WidestString = Node.Name
                If Node.Title.Length > WidestString.Length Then WidestString = Node.Title
                If Node.Level > MaxDepth Then MaxDepth = Node.Level
            Next
        End Sub

        Public Sub Layout()
            'Determine text size; BoxSize is padded text size

            NameFont = New Font("Segoe UI", 9.0!, FontStyle.Bold)
            TitleFont = New Font("Segoe UI", 9.0!)
            Using B As New Bitmap(1000, 1000)
                Using G As Graphics = Graphics.FromImage(B)
                    G.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                    G.SmoothingMode = SmoothingMode.HighQuality
                    G.InterpolationMode = InterpolationMode.High
                    ' Only one string is measured, using the bold name font. The result is one
                    ' line's width and height.
                    Dim TextSize As SizeF = G.MeasureString(CStr(WidestString), NameFont)
                    TextWidth = TextSize.Width
                    TextHeight = TextSize.Height
                End Using
            End Using
            ' The box holds two text lines, name and title, each padded by 4 pixels. For example,
            ' a TextHeight of 15 gives a BoxHeight of 2 * (15 + 4) = 38.
            BoxWidth = TextWidth + 8
            BoxHeight = 2.0F * (TextHeight + 4.0F)
            ' Clearing the map gives each layout pass a fresh set of rightmost nodes per level.
            _RightMost = New Dictionary(Of Integer, TreeNode)
            Root.Layout()
        End Sub

        ''' <summary>
        ''' Places nodes in a simple grid: the column is a node's position in NextNode order within
        ''' its level, and the row is its level. With BoxWidth 100 and ox 16, the third node on a
        ''' level gets Left = 2 * 116 = 232.
        ''' </summary>
        Private Sub Layout2()
            'List the nodes by level and sort by name
            Dim DL As New Dictionary(Of Integer, List(Of TreeNode))
            Dim Node As TreeNode = Root
            Dim MaxLevel As Integer = 0
            Do While Not Node Is Nothing
                If Not DL.ContainsKey(Node.Level) Then
                    DL.Add(Node.Level, New List(Of TreeNode))
                End If
                DL(Node.Level).Add(Node)
                If Node.Level > MaxLevel Then MaxLevel = Node.Level
                Node = Node.NextNode
            Loop

            For level As Integer = 0 To MaxLevel
                If DL.ContainsKey(level) Then
                    Dim Index As Integer = 0
                    For Each N In DL(level)
                        N.Left = Index * (BoxWidth + ox)
                        ' Rows are separated by twice oy, leaving vertical room between levels.
                        N.Top = level * (BoxHeight + 2 * oy)
                        N.Width = BoxWidth
                        N.Height = BoxHeight
                        Index += 1
                    Next
                End If
            Next

        End Sub

        Public Sub Draw()
            ' The extent is the largest Right and Bottom over all nodes reached through NextNode;
            ' 8 pixels are added as a margin.
            Dim Extent As Size = GetExtent()
            Dim B As New Bitmap(Extent.Width + 8, Extent.Height + 8)
            Using G = Graphics.FromImage(B)
                G.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                G.SmoothingMode = SmoothingMode.HighQuality
                G.InterpolationMode = InterpolationMode.High
                ' The bitmap starts out transparent, so it is filled with white before the nodes
                ' are drawn.
                G.FillRectangle(Brushes.White, 0, 0, B.Width, B.Height)
                Root.Draw(G)
            End Using
            ' The bitmap is not disposed here; it is handed out through Image and returned by
            ' Build.
            Image = B
        End Sub

        Public Function GetExtent() As Size
            Dim Width As Integer = 0
            Dim Height As Integer = 0
            Dim Node As TreeNode = Root
            Do While Not Node Is Nothing
                If Node.Right > Width Then Width = Node.Right
                If Node.Bottom > Height Then Height = Node.Bottom
                Node = Node.NextNode
            Loop
            Return New Size(Width, Height)
        End Function

        Public Sub Dump(ByVal Node As TreeNode)
            ' Writes 2 * Level dots, one per Debug.Print line, then visits the children depth
            ' first.
            For i As Integer = 0 To 2 * Node.Level - 1
                Debug.Print(".")
            Next
            For Each child In Node.Children
                Dump(child)
            Next
        End Sub

        Private _RightMost As New Dictionary(Of Integer, TreeNode)
        ''' <summary>
        ''' Returns Nothing when no node has been recorded for that level yet.
        ''' </summary>
        Public Function GetRightmost(ByVal Level As Integer) As TreeNode
            If _RightMost.ContainsKey(Level) Then
                Return _RightMost(Level)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Replaces any node already stored for the level, so the last call wins.
        ''' </summary>
        Public Sub SetRightmost(ByVal Level As Integer, ByVal Node As TreeNode)
            If _RightMost.ContainsKey(Level) Then
                _RightMost(Level) = Node
            Else
                _RightMost.Add(Level, Node)
            End If
        End Sub

        ' Sort nodes by decreasing number of children (so that biggest subtrees float to
        ' outside), then alphabetically
        Private Class NodeComparer
            Implements IComparer(Of TreeNode)

            Private _Comparer As New NaturalStringComparer

            ''' <summary>
            ''' A null x sorts first. Otherwise, more children sorts earlier: if x has 3 children
            ''' and y has 1, the result is 1 - 3 = -2, so x comes before y. Ties fall back to a
            ''' natural string order on Name.
            ''' </summary>
            Public Function Compare(x As TreeNode, y As TreeNode) As Integer Implements IComparer(Of TreeNode).Compare
                If x Is Nothing Then
                    Return -1
                End If
                If y Is Nothing Then
                    Return 1
                End If
                Dim order As Integer = y.Children.Count - x.Children.Count
                If order <> 0 Then
                    Return order
                Else
                    Return _Comparer.Compare(x.Name, y.Name)
                End If
            End Function
        End Class

    End Class

End Namespace
