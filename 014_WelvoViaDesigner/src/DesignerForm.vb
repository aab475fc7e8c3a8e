' Dialog that holds a CustomTable in a property; its load handler does nothing.
Imports WelvoVia.Designer.Frameworks

Public Class DesignerForm
    Inherits BaseDialog


    Public Property CustomTable() As CustomTable

    Private Sub DesignerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
