''' <summary>
''' Main dialog shown by Driver; its dashboard load handler is empty.
''' </summary>
Public Class Form1

    Private Sub Dashboard1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dashboard1.Load

    End Sub
End Class
