' Shows a cell holding a contact list as one field value of the first contact. The field to show
' comes from the column's Tag. GetValue stores the raw value in ContactList, and GetFormattedValue
' reads that field rather than its value argument, so GetValue must run first.
Imports WelvoVia.Designer
Imports Act.Framework
Imports Act.Framework.Contacts

Namespace Global.DRARAVAN
    Public Class DataGridViewContactTextBoxCell
        Inherits DataGridViewTextBoxCell

        Private ContactList As ContactList

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object

            ' OwningColumn.Tag must hold a GridColumn. These lookups run before the empty check,
            ' so the "(none)" path also needs a valid column and Tag.
            Dim Col As DataGridViewColumn = OwningColumn
            Dim Grid As GridColumn = Col.Tag
            Dim f1 As Field = Grid.Field

            If ContactList IsNot Nothing AndAlso ContactList.Count > 0 Then
                ' Applies the column's Field to item 0 only. Other contacts in the list are
                ' ignored.
                Return f1.GetValue(ContactList.Item(0))
            End If

            Return "(none)"
        End Function

        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object

            Dim v As Object = MyBase.GetValue(rowIndex)
            Try
                ' A value that is not a ContactList makes the cast throw, and the error is
                ' ignored, leaving the previous list in place. Nothing clears the field.
                Me.ContactList = CType(v, ContactList)
            Catch
            End Try
            Return v

        End Function

    End Class
End Namespace
