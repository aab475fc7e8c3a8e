' Stand-in for Infragistics.Win.UltraWinTree: the tree control over a WinForms TreeView; nodes
' have keys (found by key in their collection), left and right images, selection and expansion;
' AfterSelect reports the nodes newly selected.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTree

    Public Enum NodeConnectorStyle
        None
        Dotted
        Solid
    End Enum

    Public Class SelectEventArgs
        Inherits EventArgs
        Public Sub New(ByVal NewSelections As SelectedNodesCollection)
            Me.NewSelections = NewSelections
        End Sub
        Public ReadOnly Property NewSelections As SelectedNodesCollection
    End Class

    Public Class SelectedNodesCollection
        Inherits List(Of UltraTreeNode)
    End Class

    Public Class UltraTree
        Inherits TreeView
        Implements ISupportInitialize

        Public Event AfterSelect(ByVal sender As Object, ByVal e As SelectEventArgs)

        Public Sub New()
            Nodes = New UltraTreeNodesCollection(MyBase.Nodes)
        End Sub

        Public Shadows ReadOnly Property Nodes As UltraTreeNodesCollection
        ''' <summary>
        ''' SelectedNodes never holds more than one node here, since it mirrors the TreeView's
        ''' single SelectedNode; UltraTree can select several nodes at once.
        ''' </summary>
        Public ReadOnly Property SelectedNodes As New SelectedNodesCollection
        Public Property ExpansionIndicatorImageCollapsed As Image
        Public Property ExpansionIndicatorImageCollapsedHotTracked As Image
        Public Property ExpansionIndicatorImageExpanded As Image
        Public Property ExpansionIndicatorImageExpandedHotTracked As Image
        Public Property ImageTransparentColor As Color
        Public Property NodeConnectorColor As Color
        Public Property NodeConnectorStyle As NodeConnectorStyle

        Public Function GetNodeFromPoint(ByVal X As Integer, ByVal Y As Integer) As UltraTreeNode
            Dim node As TreeNode = GetNodeAt(X, Y)
            Return If(node Is Nothing, Nothing, CType(node.Tag, UltraTreeNode))
        End Function

        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            SelectedNodes.Clear()
            If e.Node IsNot Nothing Then SelectedNodes.Add(CType(e.Node.Tag, UltraTreeNode))
            Dim selections As New SelectedNodesCollection
            selections.AddRange(SelectedNodes)
            RaiseEvent AfterSelect(Me, New SelectEventArgs(selections))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Nodes by position or key.</summary>
    Public Class UltraTreeNodesCollection
        Implements IEnumerable

        Private ReadOnly Items As TreeNodeCollection

        Friend Sub New(ByVal Items As TreeNodeCollection)
            Me.Items = Items
        End Sub

        Default Public ReadOnly Property Item(ByVal Key As String) As UltraTreeNode
            Get
                For Each n As TreeNode In Items
                    If CType(n.Tag, UltraTreeNode).Key = Key Then Return CType(n.Tag, UltraTreeNode)
                Next
                Return Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As UltraTreeNode
            Get
                Return CType(Items(Index).Tag, UltraTreeNode)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function Add(ByVal Key As String) As UltraTreeNode
            Return Add(Key, Key)
        End Function

        Public Function Add(ByVal Key As String, ByVal Text As String) As UltraTreeNode
            Dim node As New UltraTreeNode With {.Key = Key, .Text = Text}
            Items.Add(node.Node)
            Return node
        End Function

        Public Sub AddRange(ByVal Nodes() As UltraTreeNode)
            For Each n As UltraTreeNode In Nodes
                Items.Add(n.Node)
            Next
        End Sub

        Public Sub Remove(ByVal Node As UltraTreeNode)
            Items.Remove(Node.Node)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.Cast(Of TreeNode).Select(Function(n) n.Tag).ToList.GetEnumerator
        End Function
    End Class

    Public Class UltraTreeNode
        Friend ReadOnly Node As New TreeNode

        Public Sub New()
            Node.Tag = Me
            Nodes = New UltraTreeNodesCollection(Node.Nodes)
        End Sub

        Public ReadOnly Property Nodes As UltraTreeNodesCollection
        ''' <summary>
        ''' LeftImages and RightImages are only kept and never drawn here, and the same holds for
        ''' the expansion-indicator images and the connector colour and style above; UltraTree draws
        ''' all of them.
        ''' </summary>
        Public ReadOnly Property LeftImages As New List(Of Object)
        Public ReadOnly Property RightImages As New List(Of Object)
        Public Property Key As String
        Public Property Tag As Object

        Public Property Text As String
            Get
                Return Node.Text
            End Get
            Set(ByVal value As String)
                Node.Text = value
            End Set
        End Property

        Public ReadOnly Property Parent As UltraTreeNode
            Get
                Return If(Node.Parent Is Nothing, Nothing, CType(Node.Parent.Tag, UltraTreeNode))
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return Node.TreeView IsNot Nothing AndAlso Node.TreeView.SelectedNode Is Node
            End Get
            Set(ByVal value As Boolean)
                ' Setting False does nothing here, and setting True on a node that is not yet in a
                ' tree is dropped. In UltraTree, setting Selected to False takes the node out of
                ' the selection.
                If value AndAlso Node.TreeView IsNot Nothing Then Node.TreeView.SelectedNode = Node
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Node.IsExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then Node.Expand() Else Node.Collapse()
            End Set
        End Property
    End Class

End Namespace
