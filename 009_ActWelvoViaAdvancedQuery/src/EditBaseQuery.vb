Imports Act.WelvoVia.QueryFramework

''' <summary>
''' Edits the current base query's name, description and SQL. OK writes the changes into the base
''' query; Cancel leaves it as it was.
''' </summary>
Public Class EditBaseQuery
    Private _BaseQuery As BaseQuery

    Public Property BaseQuery() As BaseQuery
        Get
            Return _BaseQuery
        End Get
        Set(ByVal value As BaseQuery)
            _BaseQuery = value
        End Set
    End Property

    Private Sub EditBaseQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If BaseQuery Is Nothing Then BaseQuery = New BaseQuery
        txtName.Text = BaseQuery.Name
        txtDescription.Text = BaseQuery.Description
        txtQuerySQL.Text = BaseQuery.QuerySQL
        txtFinalSQL.Text = BaseQuery.FinalSQL
        txtReturnSQL.Text = BaseQuery.ReturnSQL
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        BaseQuery.Name = txtName.Text
        BaseQuery.Description = txtDescription.Text
        BaseQuery.QuerySQL = txtQuerySQL.Text
        BaseQuery.FinalSQL = txtFinalSQL.Text
        BaseQuery.ReturnSQL = txtReturnSQL.Text
    End Sub

End Class
