' Stand-in for the explorer bar's groups as hosts and plug-ins add them (Infragistics
' UltraWinExplorerBar): a group added by key and text, with its header settings and the container
' control it shows (in the navigation pane style, under the groups while it is selected); the bar's
' selected group is the group of the selected node.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinExplorerBar

    Public Enum GroupStyle
        [Default] = 0
        ControlContainer = 6
        Office2007 = 7
    End Enum

    Public Class GroupEventArgs
        Inherits EventArgs
        Public Sub New(ByVal Group As UltraExplorerBarGroup)
            Me.Group = Group
        End Sub
        Public ReadOnly Property Group As UltraExplorerBarGroup
    End Class

    Public Delegate Sub GroupClickEventHandler(ByVal sender As Object, ByVal e As GroupEventArgs)

    ''' <summary>The control a group shows in place of items.</summary>
    Public Class UltraExplorerBarContainerControl
        Inherits Panel
    End Class

    Partial Public Class UltraExplorerBarGroupSettings
        Public Property Style As GroupStyle
    End Class

    Partial Public Class UltraExplorerBarGroupsCollection
        Public Overloads Function Add(ByVal Key As String, ByVal Text As String) As UltraExplorerBarGroup
            Dim group As New UltraExplorerBarGroup With {.Key = Key, .Text = Text}
            Add(group)
            Return group
        End Function
    End Class

    Partial Public Class UltraExplorerBarGroup
        Public ReadOnly Property Settings As New UltraExplorerBarGroupSettings
        Public Property Container As UltraExplorerBarContainerControl

        ''' <summary>Whether the group is the bar's selected group; selecting it selects its header.</summary>
        Public Property Selected As Boolean
            Get
                Return Bar IsNot Nothing AndAlso Bar.SelectedGroup Is Me
            End Get
            Set(ByVal value As Boolean)
                If Bar Is Nothing Then Return
                If value Then
                    Bar.SelectedNode = Node
                ElseIf Selected Then
                    Bar.SelectedNode = Nothing
                End If
            End Set
        End Property
    End Class

    Partial Public Class UltraExplorerBar
        ''' <summary>The group whose header or item is selected.</summary>
        Public ReadOnly Property SelectedGroup As UltraExplorerBarGroup
            Get
                Dim node As TreeNode = SelectedNode
                Do While node IsNot Nothing AndAlso node.Parent IsNot Nothing
                    node = node.Parent
                Loop
                Return Groups.FirstOrDefault(Function(g) g.Node Is node)
            End Get
        End Property

        ''' <summary>In the navigation pane style a group's container lies under the groups.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Style = UltraExplorerBarStyle.OutlookNavigationPane AndAlso TypeOf e.Control Is UltraExplorerBarContainerControl Then e.Control.Dock = DockStyle.Bottom
            ShowContainers()
        End Sub

        ''' <summary>In the navigation pane style only the selected group's container shows.</summary>
        Private Sub ShowContainers()
            If Style <> UltraExplorerBarStyle.OutlookNavigationPane Then Return
            For Each g As UltraExplorerBarGroup In Groups
                If g.Container IsNot Nothing Then g.Container.Visible = g Is SelectedGroup
            Next
        End Sub
    End Class

End Namespace
