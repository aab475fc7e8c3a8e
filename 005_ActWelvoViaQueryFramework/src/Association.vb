''' <summary>
''' A link between two tables of the query metadata.
''' </summary>
Public Class Association
End Class
