''' <summary>
''' A starting query that condition lines are added to: its SQL, the SQL that wraps the result
''' (ReturnSQL, {0} = the built SQL) and the entities ("VIEW" or "VIEW AS alias") lines may use.
''' </summary>
Public Class BaseQuery
    Public Property Name As String
    Public Property Description As String
    Public Property QuerySQL As String
    Public Property FinalSQL As String
    Public Property ReturnSQL As String
    Public Property QueryEntities As String()
End Class
