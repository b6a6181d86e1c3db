' Stand-in for DevComponents AdvTree (not served): a list that shows each node as a row and each of
' its cells as a column. Cells(0) is the node's own text.
Imports System.Collections.ObjectModel

Namespace DevComponents.AdvTree

    Public Class Cell
        Friend Owner As Node
        Private m_text As String

        Public Sub New(ByVal text As String)
            m_text = text
        End Sub

        Public Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
                If Owner IsNot Nothing Then Owner.Redraw()
            End Set
        End Property
    End Class

    Public Class CellCollection
        Inherits Collection(Of Cell)
        Private ReadOnly owner As Node

        Friend Sub New(ByVal owner As Node)
            Me.owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Cell)
            item.Owner = owner
            MyBase.InsertItem(index, item)
            owner.Redraw()
        End Sub
    End Class

    ''' <summary>
    ''' Nodes in this stub form one flat list with no child nodes or parent, unlike the real
    ''' AdvTree, where nodes nest under other nodes and can be expanded.
    ''' </summary>
    Public Class Node
        Friend Collection As NodeCollection
        Public ReadOnly Property Cells As CellCollection
        Public Property DataKeyString As String = ""

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(ByVal text As String)
            Cells = New CellCollection(Me)
            Cells.Add(New Cell(text))
        End Sub

        Public Property Text As String
            Get
                Return Cells(0).Text
            End Get
            Set(ByVal value As String)
                Cells(0).Text = value
            End Set
        End Property

        ''' <summary>Position in the tree's node list, or -1 outside a tree.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return If(Collection Is Nothing, -1, Collection.IndexOf(Me))
            End Get
        End Property

        Public Sub Remove()
            If Collection IsNot Nothing Then Collection.Remove(Me)
        End Sub

        Friend Sub Redraw()
            If Collection IsNot Nothing AndAlso Collection.Tree IsNot Nothing Then Collection.Tree.ShowNode(Index)
        End Sub
    End Class

    ''' <summary>A list of nodes; the tree's own list also keeps the rows on screen in step.</summary>
    Public Class NodeCollection
        Inherits Collection(Of Node)
        Friend ReadOnly Tree As AdvTree

        Public Sub New()
        End Sub

        Friend Sub New(ByVal tree As AdvTree)
            Me.Tree = tree
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Node)
            MyBase.InsertItem(index, item)
            If Tree Is Nothing Then Return
            item.Collection = Me
            Tree.Items.Insert(index, New ListViewItem)
            Tree.ShowNode(index)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            If Tree IsNot Nothing Then
                Items(index).Collection = Nothing
                Tree.Items.RemoveAt(index)
            End If
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            If Tree IsNot Nothing Then
                For Each n As Node In Items
                    n.Collection = Nothing
                Next
                Tree.Items.Clear()
            End If
            MyBase.ClearItems()
        End Sub
    End Class

    Public Class AdvTree
        Inherits ListView
        Public ReadOnly Property Nodes As NodeCollection

        Public Sub New()
            Nodes = New NodeCollection(Me)
            View = View.Details
            FullRowSelect = True
        End Sub

        Friend Sub ShowNode(ByVal index As Integer)
            Dim n As Node = Nodes(index)
            Dim row As ListViewItem = Items(index)
            row.SubItems.Clear()
            row.Text = n.Text
            For c As Integer = 1 To n.Cells.Count - 1
                row.SubItems.Add(n.Cells(c).Text)
            Next
        End Sub
    End Class

End Namespace
