' Shows a cell holding a company list as the name of the first company in that list. GetValue
' stores the cell's raw value in CompanyList, and GetFormattedValue reads that field instead of
' its own value argument. GetValue therefore has to run before the cell is formatted.
Imports WelvoVia.Designer
Imports Act.Framework
Imports Act.Framework.Companies

Namespace Global.DRARAVAN
    Public Class DataGridViewCompanyTextBoxCell
        Inherits DataGridViewTextBoxCell

        Private CompanyList As CompanyList

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object

            ' A missing or empty list shows "(none)". For a list of three companies, only the name
            ' of item 0 is shown.
            If CompanyList IsNot Nothing AndAlso CompanyList.Count > 0 Then
                Return CompanyList.Item(0).Name
            End If

            Return "(none)"
        End Function

        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object

            Dim v As Object = MyBase.GetValue(rowIndex)
            Try
                ' If the value is not a CompanyList, the cast throws and the error is swallowed,
                ' so the field keeps the list from an earlier call. A value of Nothing clears the
                ' field.
                Me.CompanyList = CType(v, CompanyList)
            Catch
            End Try

            Return v

        End Function

    End Class
End Namespace
