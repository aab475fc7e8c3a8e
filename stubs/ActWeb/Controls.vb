' Stand-in for Act.Web.Controls (ACT! Premium for Web): the date and pick-list field controls, as
' a text box the user types into (the browser-side calendar and list of the real ones are left out).
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Act.Web.Controls

    Public Enum DropDownType
        Normal
        Picklist
    End Enum

    Namespace DropDown
        ''' <summary>A field control around a visible text box that holds the field's value.</summary>
        Public Class DropDownControl
            Inherits WebControl
            Implements INamingContainer

            Private fieldDescriptor As Object
            Private pickList As Act.Framework.PickLists.PickList
            Public ReadOnly visibleTextbox As New TextBox With {.ID = "txt"}
            Public Binary As String
            Public CurrentEntity As Object
            Public DDType As DropDownType

            Protected Overrides Sub CreateChildControls()
                Controls.Add(visibleTextbox)
            End Sub

            Protected Overrides Sub OnInit(ByVal e As EventArgs)
                MyBase.OnInit(e)
                EnsureChildControls()
            End Sub
        End Class
    End Namespace

    Public Class DateDropDown
        Inherits DropDown.DropDownControl
        Public Type As String
    End Class

    Public Class Picklist
        Inherits DropDown.DropDownControl
        Public Multiple As Boolean
    End Class

End Namespace
