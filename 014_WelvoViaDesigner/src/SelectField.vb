Public Class SelectField
    Private Fields As List(Of Field)

    Public Sub New(ByVal Fields As List(Of Field))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Fields = Fields

    End Sub

    Private Sub SelectField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cboFields.DataSource = Fields
        ' "DisplayName" must name a public property of Field, or items show their ToString text.
        Me.cboFields.DisplayMember = "DisplayName"
    End Sub

End Class
