''' <summary>
''' Plain data: a named code snippet with its description, plus its named and typed inserts.
''' </summary>
Public Class Snippet
    Public Name As String
    Public Description As String
    Public Code As String
    Public Inserts As New List(Of Insert)


    Public Class Insert
        Public Name As String
        Public Type As String
        Public Description As String
    End Class
End Class
