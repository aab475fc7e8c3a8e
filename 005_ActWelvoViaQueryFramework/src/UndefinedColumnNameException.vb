''' <summary>
''' Raised when a query names a column that the database's reporting views do not define.
''' </summary>
Public Class UndefinedColumnNameException
    Inherits Exception

    Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(Message, InnerException)
    End Sub
End Class
