' Turns a stored ID string into display text for a lookup column. The column field's
' LookupTableName chooses the result: a contact's full name, a company's name, or a custom
' entity's display field. GetValue does the lookup and returns the resolved text, or the raw value
' when no branch returns. GetFormattedValue shows its value argument as text. The exception is
' after a failed parse, when FValue holds "" and the cell is blank. GetValue clears FValue first,
' so only the latest call decides this.
Imports WelvoVia.Designer
Imports System.Guid
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Companies

Namespace Global.DRARAVAN
    Public Class DataGridViewLookupTextBoxCell
        Inherits DataGridViewTextBoxCell

        ''' <summary>
        ''' Flag shared from GetValue to GetFormattedValue. Nothing means show the value argument.
        ''' </summary>
        Private FValue As Object = Nothing

        Protected Overrides Function GetFormattedValue(ByVal value As Object, _
                                                       ByVal rowIndex As Integer, _
                                                       ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
                                                       ByVal valueTypeConverter As System.ComponentModel.TypeConverter, _
                                                       ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, _
                                                       ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object

            ' Shows the value argument as text, unless the last GetValue call cleared the text in FValue.
            If FValue Is Nothing Then Return Convert.ToString(value)
            Return FValue

        End Function
        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object

            Dim v As Object = MyBase.GetValue(rowIndex)
            ' Cleared on each call so an earlier failure does not blank later rows.
            FValue = Nothing
            Dim Col As DataGridViewColumn = OwningColumn
            Dim Grid As GridColumn = Col.Tag
            Dim f1 As Field = Grid.Field


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
            Try
                ' Nothing, a non-string or malformed text throws here and goes to the outer catch.
                ' For example, "abc" throws, FValue becomes "", and the cell shows blank.
                Dim dg As New Guid(CType(v, String))

                ' Handle lookups in gods way of doing it.
                Select Case f1.LookupTableName
                    Case "Contact"
                        ' Looks up a single ID. An empty result falls through to Return v, giving
                        ' the raw ID.
                        Dim m As ContactList = Globals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {dg})
                        If m.Count > 0 Then
                            Return m.Item(0).FullName
                        End If
                    Case "Company"
                        Dim m As CompanyList = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {dg})
                        If m.Count > 0 Then
                            Return m.Item(0).Name
                        End If
                    ' These table names return nothing in their branch, so the raw value is
                    ' returned at the end.
                    Case "Group"
                        ' Not yet.
                    Case "History"
                        ' Does not have a name field.
                    Case "Note"
                        ' Not supporting notes.
                    Case "Activity"
                        ' This is nto supported as a lookup.
                    Case Else
                        ' With a display field set, other table names are treated as custom
                        ' sub-entity tables.
                        If Not f1.LookupTableDisplayField Is Nothing Then
                            Try
                                ' See if it is a custom field.
                                Dim m As CustomEntities.CustomEntityList(Of CustomEntities.CustomSubEntity) = _
                                    Globals.ACTApp.CustomEntities.GetSubEntityManager(Of CustomEntities.CustomSubEntity) _
                                        (f1.LookupTableName).GetCustomEntitiesByID(Nothing, New Guid() {dg})
                                If m.Count > 0 Then
                                    Return f1.LookupTableDisplayField.GetValue(m(0))
                                Else
                                    Return dg.ToString
                                End If
                            Catch ex As ArgumentException
                                ' An unknown entity name is not logged, while other argument
                                ' errors are. Both paths show the GUID text.
                                If ex.Message.Contains("Entity name not found in metadata") = False Then
                                    Log.WriteToLog("Error converting ID to field.", ex, Log.DiagnosticLevel.ErrorLog)
                                End If
                                Return dg.ToString
                            Catch ex As Exception
                                ' Log that something else bad happend.
                                Log.WriteToLog("Error converting ID to field.", ex, Log.DiagnosticLevel.ErrorLog)
                                Return dg.ToString
                            End Try
                        Else
                            Return dg.ToString
                        End If
                End Select
            Catch
                ' The outer catch covers the parse and the contact and company calls. The
                ' custom-entity path has its own catches.
                FValue = ""
            End Try
            ' Reached when no branch returned, including after a failed parse.
            Return v

        End Function

    End Class
End Namespace
