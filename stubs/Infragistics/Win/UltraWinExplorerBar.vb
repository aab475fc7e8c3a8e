' Stand-in for Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar: groups of items shown as a tree
' (a group per root node). Clicking an item checks it and makes it the active item; double-clicking
' raises ItemDoubleClick.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinExplorerBar

    Public Enum AutoScrollStyle
        [Default]
        BringIntoView
        Smooth
    End Enum

    Public Enum ItemStyle
        [Default]
        Button
        StateButton
    End Enum

    Public Enum UltraExplorerBarStyle
        [Default]
        ExplorerBar
        Listbar
        OutlookNavigationPane
        VisualStudio2005Toolbox
        Toolbox
    End Enum

    Public Enum UltraExplorerBarViewStyle
        [Default]
        Standard
        XP
        Office2000
        Office2003
        VisualStudio2005
        Office2007
    End Enum

    Public Class ItemEventArgs
        Inherits EventArgs
        Public Sub New(ByVal item As UltraExplorerBarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As UltraExplorerBarItem
    End Class

    ''' <summary>
    ''' In this stub the bar is built on the WinForms TreeView, with each group a root node and each
    ''' item a child node of it. The Infragistics UltraExplorerBar is not derived from TreeView.
    ''' </summary>
    Public Class UltraExplorerBar
        Inherits TreeView
        Implements ISupportInitialize

        Private _activeItem As UltraExplorerBarItem

        Public Event ActiveItemChanged(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemDoubleClick(ByVal sender As Object, ByVal e As ItemEventArgs)

        Public Sub New()
            Groups = New UltraExplorerBarGroupsCollection(Me)
            HideSelection = False
            FullRowSelect = True
            ShowLines = False
        End Sub

        Public ReadOnly Property Groups As UltraExplorerBarGroupsCollection
        Public ReadOnly Property ItemSettings As New UltraExplorerBarItemSettings
        Public ReadOnly Property GroupSettings As New UltraExplorerBarGroupSettings
        ''' <summary>
        ''' Appearance, AutoScrollStyle, ViewStyle, UseLargeGroupHeaderImages and
        ''' NavigationAllowGroupReorder are only stored in this stub and change nothing it shows or
        ''' does. In the Infragistics control they set the bar's look, how it scrolls and whether
        ''' groups can be reordered.
        ''' </summary>
        Public Property Appearance As New Appearance
        Public Property AutoScrollStyle As AutoScrollStyle
        Public Property Style As UltraExplorerBarStyle
        Public Property ViewStyle As UltraExplorerBarViewStyle
        Public Property UseLargeGroupHeaderImages As DefaultableBoolean
        Public Property NavigationAllowGroupReorder As Boolean

        ''' <summary>The item last clicked or made active; setting it raises ActiveItemChanged.</summary>
        Public Property ActiveItem As UltraExplorerBarItem
            Get
                Return If(_activeItem IsNot Nothing AndAlso _activeItem.Bar Is Me, _activeItem, Nothing)
            End Get
            Set(ByVal value As UltraExplorerBarItem)
                If value Is ActiveItem Then Return
                _activeItem = value
                If value IsNot Nothing Then SelectedNode = value.Node
                RaiseEvent ActiveItemChanged(Me, New ItemEventArgs(value))
            End Set
        End Property

        ''' <summary>The one checked item of the bar.</summary>
        Public ReadOnly Property CheckedItem As UltraExplorerBarItem
            Get
                Return Groups.SelectMany(Function(g) g.Items).FirstOrDefault(Function(i) i.Checked)
            End Get
        End Property

        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            ShowContainers()
            Dim item = TryCast(e.Node.Tag, UltraExplorerBarItem)
            If item Is Nothing OrElse e.Action = TreeViewAction.Unknown Then Return
            item.Checked = True
            ActiveItem = item
        End Sub

        Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As TreeNodeMouseClickEventArgs)
            MyBase.OnNodeMouseDoubleClick(e)
            Dim item = TryCast(e.Node.Tag, UltraExplorerBarItem)
            If item IsNot Nothing Then RaiseEvent ItemDoubleClick(Me, New ItemEventArgs(item))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraExplorerBarItemSettings
        Public Property Style As ItemStyle
        Public Property UseDefaultImage As DefaultableBoolean
        Public ReadOnly Property AppearancesSmall As New AppearancesSmall
    End Class

    Public Class UltraExplorerBarGroupSettings
        Public ReadOnly Property AppearancesSmall As New AppearancesSmall
    End Class

    Public Class AppearancesSmall
        Public Property HeaderAppearance As New Appearance
        Public Property CheckedAppearance As New Appearance
    End Class

    Public Class UltraExplorerBarGroupsCollection
        Inherits OwnedCollection(Of UltraExplorerBarGroup)

        Private ReadOnly _bar As UltraExplorerBar

        Friend Sub New(ByVal bar As UltraExplorerBar)
            _bar = bar
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraExplorerBarGroup
            Get
                Dim group = Me.FirstOrDefault(Function(g) g.Key = key)
                If group Is Nothing Then Throw New ArgumentException("Key not found: " & key, "key")
                Return group
            End Get
        End Property

        Friend Overrides Sub Attach(ByVal group As UltraExplorerBarGroup, ByVal index As Integer)
            group.Bar = _bar
            ' Hidden groups have no node on the bar, so the index is capped at the nodes shown.
            If group.Visible Then _bar.Nodes.Insert(Math.Min(index, _bar.Nodes.Count), group.Node)
            group.Expanded = group.Expanded
        End Sub

        Friend Overrides Sub Detach(ByVal group As UltraExplorerBarGroup, ByVal index As Integer)
            group.Bar = Nothing
            _bar.Nodes.Remove(group.Node)
        End Sub
    End Class

    Public Class UltraExplorerBarGroup
        Private _key As String
        Private _expanded As Boolean = True
        Friend ReadOnly Node As New TreeNode
        Friend Bar As UltraExplorerBar

        Public Sub New()
            Items = New UltraExplorerBarItemsCollection(Me)
        End Sub

        Public ReadOnly Property Items As UltraExplorerBarItemsCollection

        Public Property Text As String
            Get
                Return Node.Text
            End Get
            Set(ByVal value As String)
                Node.Text = value
            End Set
        End Property

        Public Property Key As String
            Get
                Return If(_key, Text)
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal value As Boolean)
                _expanded = value
                If value Then Node.Expand() Else Node.Collapse()
            End Set
        End Property
    End Class

    Public Class UltraExplorerBarItemsCollection
        Inherits OwnedCollection(Of UltraExplorerBarItem)

        Private ReadOnly _group As UltraExplorerBarGroup

        Friend Sub New(ByVal group As UltraExplorerBarGroup)
            _group = group
        End Sub

        Friend Overrides Sub Attach(ByVal item As UltraExplorerBarItem, ByVal index As Integer)
            item.Group = _group
            _group.Node.Nodes.Insert(index, item.Node)
            If item.Checked Then item.Checked = True
        End Sub

        Friend Overrides Sub Detach(ByVal item As UltraExplorerBarItem, ByVal index As Integer)
            item.Group = Nothing
            _group.Node.Nodes.RemoveAt(index)
        End Sub
    End Class

    Public Class UltraExplorerBarItem
        Private _checked As Boolean
        Friend ReadOnly Node As New TreeNode

        Public Sub New()
            Node.Tag = Me
        End Sub

        Public Property Tag As Object
        Public ReadOnly Property Settings As New UltraExplorerBarItemSettings

        Public Property Group As UltraExplorerBarGroup
            Get
                Return _Group
            End Get
            Friend Set(ByVal value As UltraExplorerBarGroup)
                _Group = value
            End Set
        End Property
        Private _Group As UltraExplorerBarGroup

        Friend ReadOnly Property Bar As UltraExplorerBar
            Get
                Return If(Group Is Nothing, Nothing, Group.Bar)
            End Get
        End Property

        Public Property Text As String
            Get
                Return Node.Text
            End Get
            Set(ByVal value As String)
                Node.Text = value
            End Set
        End Property

        ''' <summary>Checking an item unchecks the bar's other items; the checked item is highlighted.</summary>
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(ByVal value As Boolean)
                _checked = value
                If value AndAlso Bar IsNot Nothing Then
                    For Each other In Bar.Groups.SelectMany(Function(g) g.Items).Where(Function(i) i IsNot Me AndAlso i.Checked)
                        other.Checked = False
                    Next
                End If
                Dim back = Settings.AppearancesSmall.CheckedAppearance.BackColor
                Node.BackColor = If(value AndAlso Not back.IsEmpty, back, Color.Empty)
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return Bar IsNot Nothing AndAlso Bar.ActiveItem Is Me
            End Get
            Set(ByVal value As Boolean)
                If Bar Is Nothing Then Return
                If value Then
                    Bar.ActiveItem = Me
                ElseIf Active Then
                    Bar.ActiveItem = Nothing
                End If
            End Set
        End Property

        Public Sub EnsureItemInView()
            Node.EnsureVisible()
        End Sub
    End Class

End Namespace
