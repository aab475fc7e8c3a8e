' Stand-in for DevComponents DotNetBar's side bar (SideBar, its panels and button items) as ACT!'s
' nav bar shows it: the buttons of the expanded panel are drawn as a column of buttons; a click on
' one raises the item's Click.
Namespace DevComponents.DotNetBar

    Public Enum eButtonStyle
        [Default]
        ImageAndText
    End Enum

    Public Enum eHotTrackingStyle
        [Default]
        Image
    End Enum

    Public Enum eImagePosition
        Left
        Top
    End Enum

    Public Class BaseItem
        Public Property Name As String
        Public Property Text As String
        Public Property Visible As Boolean = True
        Public Property Displayed As Boolean
        Public Event Click As EventHandler

        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        ''' <summary>
        ''' Only Image and ImagePosition are drawn below; ButtonStyle, HotTrackingStyle and
        ''' ImageFixedSize are stored but ignored in this stub, unlike DotNetBar, which draws items
        ''' by them.
        ''' </summary>
        Public Property ButtonStyle As eButtonStyle
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public Property Image As Image
        Public Property ImagePosition As eImagePosition
        Public Property ImageFixedSize As Size
    End Class

    ''' <summary>The items of a panel, found by name.</summary>
    Public Class SubItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseItem)

        Friend Event Changed As EventHandler

        Public Overloads Function Contains(ByVal Name As String) As Boolean
            Return Items.Any(Function(i) i.Name = Name)
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SideBarPanelItem
        Inherits BaseItem

        Public ReadOnly Property SubItems As New SubItemsCollection
    End Class

    Public Class SideBar
        Inherits FlowLayoutPanel

        Public ReadOnly Property ExpandedPanel As New SideBarPanelItem

        Public Sub New()
            FlowDirection = FlowDirection.TopDown
            AddHandler ExpandedPanel.SubItems.Changed, Sub() Invalidate()
        End Sub

        ''' <summary>Shows the expanded panel's visible buttons.</summary>
        Protected Overrides Sub OnInvalidated(ByVal e As InvalidateEventArgs)
            MyBase.OnInvalidated(e)
            ' Buttons are rebuilt only when the item count changes, so a later change to an item's
            ' Text, Visible or Image is not shown in this stub, unlike DotNetBar, which redraws
            ' the item.
            If Controls.Count = ExpandedPanel.SubItems.Count Then Exit Sub
            Controls.Clear()
            For Each item As BaseItem In ExpandedPanel.SubItems
                Dim b As New Button With {.Name = item.Name, .Text = item.Text, .Visible = item.Visible, .AutoSize = True}
                If TypeOf item Is ButtonItem Then
                    b.Image = CType(item, ButtonItem).Image
                    b.TextImageRelation = If(CType(item, ButtonItem).ImagePosition = eImagePosition.Top, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
                End If
                Dim clicked As BaseItem = item
                AddHandler b.Click, Sub() clicked.PerformClick()
                Controls.Add(b)
            Next
        End Sub
    End Class

End Namespace
