''' <summary>
''' Wraps a field of a query table and gives it a column alias. FieldAlias returns the stored alias
''' when it is set and not empty; otherwise it falls back to the field's FunctionColumn. Because of
''' that fallback, reading FieldAlias before Field is assigned fails when no alias is stored.
''' </summary>
Public Class QueryField
    Private _QueryTable As QueryTable
    Private _Field As Field
    Private _FieldAlias As String

    Public Property QueryTable() As QueryTable
        Get
            Return _QueryTable
        End Get
        Set(ByVal value As QueryTable)
            _QueryTable = value
        End Set
    End Property

    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal value As Field)
            _Field = value
        End Set
    End Property

    Public Property FieldAlias() As String
        Get
            If _FieldAlias <> "" Then
                Return _FieldAlias
            Else
                Return Field.FunctionColumn
            End If
        End Get
        Set(ByVal value As String)
            _FieldAlias = value
        End Set
    End Property
End Class
