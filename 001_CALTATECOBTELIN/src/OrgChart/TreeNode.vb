' Represents a node of an organisation chart that holds its own links, lays itself out and draws
' itself. AddChild sets the child's Parent, Position (its index in Children), Level (the parent's
' plus one) and Tree, and the navigation properties and Layout rely on those values. Layout runs
' bottom-up: children are placed first and the parent is centred above them. The subtree is then
' pushed right until each of its levels clears the rightmost node already placed at that level,
' which the shared OrgTree records per level. Draw paints boxes and connector lines from the
' positions Layout left.
Namespace OrgChart
    Public Class TreeNode
        ''' <summary>
        ''' Children starts as an empty list, so a new node is a leaf and Children is not Nothing
        ''' unless the setter assigns it.
        ''' </summary>
        Public Sub New()
            _Children = New List(Of TreeNode)
        End Sub
        Public Property Parent() As TreeNode
            Get
                Return _Parent
            End Get
            Set(ByVal Value As TreeNode)
                _Parent = Value
            End Set
        End Property
        Public Property Children() As List(Of TreeNode)
            Get
                Return _Children
            End Get
            Set(ByVal Value As List(Of TreeNode))
                _Children = Value
            End Set
        End Property
        ''' <summary>
        ''' Index of this node within Parent.Children. PrevSib and NextSib index with it, so it must
        ''' match the list if children are reordered.
        ''' </summary>
        Public Property Position() As Integer
            Get
                Return _Position
            End Get
            Set(ByVal Value As Integer)
                _Position = Value
            End Set
        End Property
        ''' <summary>
        ''' Depth of the node, used for Top and as the key for the per-level rightmost node in
        ''' Layout.
        ''' </summary>
        Public Property Level() As Integer
            Get
                Return _Level
            End Get
            Set(ByVal Value As Integer)
                _Level = Value
            End Set
        End Property


        Public Property id() As String
            Get
                Return _id
            End Get
            Set(ByVal Value As String)
                _id = Value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal Value As String)
                _Title = Value
            End Set
        End Property
        Public Property Tree() As OrgTree
            Get
                Return _Tree
            End Get
            Set(ByVal Value As OrgTree)
                _Tree = Value
            End Set
        End Property

        Public Property Left() As Single
            Get
                Return _Left
            End Get
            Set(ByVal Value As Single)
                _Left = Value
            End Set
        End Property
        Public Property Top() As Single
            Get
                Return _Top
            End Get
            Set(ByVal Value As Single)
                _Top = Value
            End Set
        End Property
        Public Property Width() As Single
            Get
                Return _Width
            End Get
            Set(ByVal Value As Single)
                _Width = Value
            End Set
        End Property
        Public Property Height() As Single
            Get
                Return _Height
            End Get
            Set(ByVal Value As Single)
                _Height = Value
            End Set
        End Property
        Public Property Offset() As Single
            Get
                Return _Offset
            End Get
            Set(ByVal Value As Single)
                _Offset = Value
            End Set
        End Property

        Public ReadOnly Property Right() As Single
            Get
                Return Left + Width
            End Get
        End Property
        Public ReadOnly Property Bottom() As Single
            Get
                Return Top + Height
            End Get
        End Property

        ''' <summary>
        ''' Position 0 yields Nothing.
        ''' </summary>
        Public ReadOnly Property PrevSib() As TreeNode
            Get
                If Position > 0 Then Return Parent.Children(Position - 1)
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing for a root or for the last child.
        ''' </summary>
        Public ReadOnly Property NextSib() As TreeNode
            Get
                If Parent Is Nothing Then
                    Return Nothing
                ElseIf Parent.Children.Count > 0 AndAlso Position < (Parent.Children.Count - 1) Then
                    Return Parent.Children(Position + 1)
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Returns the next sibling, or failing that the nearest ancestor's next sibling. That is
        ''' the first node after this whole subtree in pre-order, or Nothing when this node and all
        ''' its ancestors are last children.
        ''' </summary>
        Public ReadOnly Property NextNonChild() As TreeNode
            Get
                Dim t As TreeNode = NextSib
                If NextSib Is Nothing Then
                    If Parent Is Nothing Then
                        Return Nothing
                    Else
                        Return Parent.NextNonChild
                    End If
                Else
                    Return NextSib
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the pre-order successor. For A with children B and D, and C under B, the walk
        ''' from A goes B, C, D, then Nothing: C is a leaf with no sibling, so B.NextNonChild gives
        ''' D.
        ''' </summary>
        Public ReadOnly Property NextNode() As TreeNode
            Get
                If IsLeaf Then
                    If NextSib Is Nothing Then
                        If Parent Is Nothing Then
                            Return Nothing
                        Else
                            Return Parent.NextNonChild()
                        End If
                    Else
                        Return NextSib
                    End If
                Else
                    Return FirstChild
                End If
            End Get
        End Property
        ''' <summary>
        ''' Depth-first pre-order search that returns the first node whose id matches, this node
        ''' included.
        ''' </summary>
        Public Function Find(ByVal id As String) As TreeNode
            If id = Me.id Then Return Me
            Dim n As TreeNode = Nothing
            For Each c As TreeNode In Children
                n = c.Find(id)
                If Not n Is Nothing Then Return n
            Next
            Return Nothing
        End Function
        Public ReadOnly Property FirstChild() As TreeNode
            Get
                If IsLeaf Then
                    Return Nothing
                End If
                Return Children(0)
            End Get
        End Property
        Public ReadOnly Property LastChild() As TreeNode
            Get
                If IsLeaf() Then
                    Return Nothing
                End If
                Return Children(Children.Count - 1)
            End Get
        End Property
        Public ReadOnly Property IsLeaf() As Boolean
            Get
                Return (Children.Count = 0)
            End Get
        End Property
        Public ReadOnly Property IsRoot() As Boolean
            Get
                Return (Parent Is Nothing)
            End Get
        End Property
        ''' <summary>
        ''' Position is read before Add, so a parent with two children gives the new one Position 2.
        ''' Level and Tree are copied from this node at call time, so the parent needs its own
        ''' values set before children are added.
        ''' </summary>
        Public Sub AddChild(ByVal Node As TreeNode)
            Node.Parent = Me
            Node.Position = Children.Count
            Node.Level = Level + 1
            Node.Tree = Tree
            Children.Add(Node)
        End Sub
        ''' <summary>
        ''' Steps back from this node over leaf siblings to the nearest one with children and
        ''' returns its last child, or Nothing if none has children. Layout uses it to follow the
        ''' right edge of the left neighbour one level down.
        ''' </summary>
        Private Function PrevRightmostChild() As TreeNode
            Dim subtree As TreeNode = Me
            While Not subtree Is Nothing AndAlso subtree.IsLeaf()
                subtree = subtree.PrevSib
            End While
            If subtree Is Nothing Then
                Return Nothing
            End If
            Return subtree.LastChild
        End Function
        Public Sub Layout()
            Width = Tree.BoxWidth
            Height = Tree.BoxHeight
            ' Level 2 with BoxHeight 40 and oy 10 gives Top 2 * (40 + 20) = 120.
            Top = Level * (Height + 2 * Tree.oy)
            For Each c As TreeNode In Children
                c.Layout()
            Next
            ' A leaf keeps its current Left (0 for a fresh node) and is placed only by the spacing
            ' loop below.
            If IsLeaf Then
            ElseIf Children.Count = 1 Then
                Left = FirstChild.Left
            Else
                ' Centres the node over the span of its children: first child Left 0, last child
                ' Right 300 and Width 100 give Left 0 + 150 - 50 = 100.
                Dim mid As Single = LastChild.Right - FirstChild.Left
                Left = FirstChild.Left + (mid / 2) - (Width / 2)
            End If
            ' Walks down level by level, pairing the rightmost node already placed at that level
            ' (lf) with this subtree's leftmost node (rs). Whenever rs would start less than ox
            ' after lf ends, the whole subtree shifts right: lf.Right 200, ox 20 and rs.Left 150
            ' shift it by 70. The walk stops when either side has no deeper node.
            Dim lf As TreeNode = Tree.GetRightmost(Level)
            Dim rs As TreeNode = Me
            While Not (lf Is Nothing OrElse rs Is Nothing)
                Dim shift As Object = (lf.Right + Tree.ox)
                If rs.Left < shift Then ShiftRight(CType(shift - rs.Left, Single))
                lf = lf.PrevRightmostChild
                rs = rs.FirstChild
            End While
            ' Later nodes at this level are spaced against this one, which depends on the child
            ' loop laying siblings out left to right.
            Tree.SetRightmost(Level, Me)
        End Sub

        ''' <summary>
        ''' Moves the whole subtree, so children stay under their parent after a push.
        ''' </summary>
        Private Sub ShiftRight(ByVal Value As Single)
            Left += Value
            For Each c As TreeNode In Children
                c.ShiftRight(Value)
            Next
        End Sub
        ''' <summary>
        ''' Returns this node's box. The root draws only its Name in a large font, with no box;
        ''' other nodes draw a box with Name 4 units and Title 20 units below its top. Connectors
        ''' are an oy-long stub below a parent, an oy-long stub above each child, and a bar joining
        ''' the first and last child stubs; the root's children get none.
        ''' </summary>
        Public Function Draw(ByVal g As Graphics) As Rectangle
            Dim r As Rectangle = New Rectangle(CInt(Left), CInt(Top), CInt(Width), CInt(Height))

            Dim midX As Single = r.Left + r.Width / 2
            Dim rectBottom As Single = r.Bottom

            If IsRoot Then
                ' The Using block creates and disposes the font on each call.
                Using font As Drawing.Font = New Drawing.Font("Segoe UI", 18)
                    Dim S As SizeF = g.MeasureString(Name, font)
                    g.DrawString(Name, font, Brushes.Black, midX - (S.Width / 2), Top + 4)
                End Using
            End If
            If Not IsRoot Then
                g.DrawRectangle(Pens.Black, r)
                Dim s1 As SizeF = g.MeasureString(Me.Name, Tree.NameFont)
                g.DrawString(Name, Tree.NameFont, Brushes.Black, midX - (s1.Width / 2), Top + 4)
                Dim s2 As SizeF = g.MeasureString(Me.Title, Tree.TitleFont)
                g.DrawString(Me.Title, Tree.TitleFont, Brushes.Black, midX - (s2.Width / 2), Top + 20)
            End If

            Dim c As TreeNode
            Dim srt1 As Rectangle = New Rectangle
            If Children.Count > 0 Then
                If Not IsRoot Then g.DrawLine(Pens.Black, New PointF(midX, r.Bottom), New PointF(midX, r.Bottom + Tree.oy))
                Dim idx As Integer = 0
                For Each c In Children
                    Dim cr As Rectangle = c.Draw(g)
                    If Not IsRoot Then
                        g.DrawLine(Pens.Black, New PointF(cr.Left + cr.Width / 2, cr.Top - Tree.oy), New PointF(cr.Left + cr.Width / 2, cr.Top))
                        ' The bar is drawn when the last child is reached, starting from the first
                        ' child's centre; with only one child no bar is drawn.
                        If idx = 0 Then
                            srt1 = cr
                        ElseIf idx = Children.Count - 1 Then
                            g.DrawLine(Pens.Black, New PointF(srt1.Left + srt1.Width / 2, cr.Top - Tree.oy), New PointF(cr.Left + cr.Width / 2, cr.Top - Tree.oy))
                        End If
                    End If
                    idx += 1
                Next
            End If
            Return r
        End Function

        Private _Parent As TreeNode
        Private _Children As List(Of TreeNode)
        Private _Position As Integer
        Private _Level As Integer

        Private _id As String
        Private _Name As String
        Private _Title As String
        Private _Tree As OrgTree
        Private _Left As Single
        Private _Top As Single
        Private _Width As Single
        Private _Height As Single
        Private _Offset As Single

    End Class
End Namespace
