' Stand-in for the ACT! events the Designer's scripts hook and for ACT!'s field editor on its
' detail views: the activity manager tells of an activity written or cleared; an ACT! field control
' made for one field of a record shows the record's value in its combo box; leaving the box (its
' Leave event) is what the Designer's field-exit scripts hook, and the control hands on the field
' it edits.
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities

Namespace Act.Framework.Activities

    Partial Public Class ActivityManager
        Friend Sub OnCreateActivityComplete(ByVal ID As Guid)
            RaiseEvent CreateActivityComplete(GetActivityInstancesByActivityId(ID)(0))
        End Sub

        Friend Sub OnActivityCleared(ByVal Activity As IActivity)
            RaiseEvent ActivityCleared(Activity)
        End Sub
    End Class

End Namespace

Namespace Act.UI.PickList

    Partial Public Class BasePickListControl
        Public Sub New()
        End Sub

        ''' <summary>The editor of Field on a detail view, showing Record's value.</summary>
        Public Sub New(ByVal Field As DBFieldDescriptor, ByVal Record As Object)
            comboBox = New Act.Shared.Windows.Forms.GenericComboBox With {.Dock = DockStyle.Fill}
            Controls.Add(comboBox)
            AfterInit()
            Name = Field.Name
            MutableEntityFieldDescriptor = New MutableEntityFieldDescriptor(Field)
            comboBox.Text = Convert.ToString(Field.GetValue(Record))
        End Sub
    End Class

    Partial Public Class NuPicklistControl
        Public Sub New()
        End Sub

        ''' <summary>ACT!'s editor of a contact field on the contact detail view.</summary>
        Public Sub New(ByVal Field As DBFieldDescriptor, ByVal Record As Object)
            MyBase.New(Field, Record)
        End Sub
    End Class

End Namespace
