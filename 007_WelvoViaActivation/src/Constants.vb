''' <summary>
''' Holds one shared company-name string constant, readable without creating an instance.
''' </summary>
Public Class Constants

    Public Const COMPANYNAME As String = "WelvoVia Results"

End Class
