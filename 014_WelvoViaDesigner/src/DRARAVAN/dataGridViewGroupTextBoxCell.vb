' Shows a cell holding a group list as the name of its first group. GetValue stores the raw value
' in GroupList, and GetFormattedValue formats from that field rather than from its own argument,
' so the two calls must happen in that order.
Imports WelvoVia.Designer
Imports Act.Framework
Imports Act.Framework.Groups

Namespace Global.DRARAVAN
    Public Class DataGridViewGroupTextBoxCell
        Inherits DataGridViewTextBoxCell

        Private GroupList As GroupList

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object

            ' A null or empty list shows "(none)". A list of several groups displays only item 0's
            ' name.
            If GroupList IsNot Nothing AndAlso GroupList.Count > 0 Then
                Return GroupList.Item(0).Name
            End If

            Return "(none)"
        End Function

        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object


            Dim v As Object = MyBase.GetValue(rowIndex)

            Try
                ' A cast failure on a value that is not a GroupList is swallowed, so the earlier
                ' list is kept. Nothing resets the field.
                Me.GroupList = CType(v, GroupList)
            Catch
            End Try

            Return v

        End Function

    End Class
End Namespace
