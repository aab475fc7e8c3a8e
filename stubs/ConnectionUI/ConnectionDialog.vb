' Stand-in for the Visual Studio data connection dialog (Microsoft.Data.ConnectionUI): the user picks
' a data source (SQL Server, OLE DB, ODBC once AddStandardDataSources has added them) and types the
' connection string; OK gives it back in ConnectionString. The real dialog's provider-specific
' property pages and its "Test Connection" are not there.
Namespace Microsoft.Data.ConnectionUI

    ''' <summary>A kind of data source the dialog offers.</summary>
    Public Class DataSource
        Public Sub New(ByVal Name As String, ByVal DisplayName As String)
            Me.Name = Name
            Me.DisplayName = DisplayName
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property DisplayName As String

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        ''' <summary>Adds the sources the framework's own providers serve.</summary>
        Public Shared Sub AddStandardDataSources(ByVal Dialog As DataConnectionDialog)
            Dialog.DataSources.Add(New DataSource("MicrosoftSqlServer", "Microsoft SQL Server"))
            Dialog.DataSources.Add(New DataSource("OleDb", "OLE DB"))
            Dialog.DataSources.Add(New DataSource("Odbc", "ODBC"))
        End Sub
    End Class

    ''' <summary>Asks for a data source and its connection string.</summary>
    Public Class DataConnectionDialog
        Inherits Form

        Private ReadOnly cboSource As New ComboBox With {.Name = "cboSource", .DropDownStyle = ComboBoxStyle.DropDownList, .Left = 12, .Top = 28, .Width = 360}
        Private ReadOnly txtConnection As New TextBox With {.Name = "txtConnectionString", .Left = 12, .Top = 82, .Width = 360}

        Public Sub New()
            Text = "Connection Properties"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ClientSize = New Size(384, 160)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            Controls.Add(New Label With {.Text = "Data source:", .Left = 12, .Top = 10, .AutoSize = True})
            Controls.Add(cboSource)
            Controls.Add(New Label With {.Text = "Connection string:", .Left = 12, .Top = 64, .AutoSize = True})
            Controls.Add(txtConnection)
            Dim ok As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Left = 216, .Top = 122}
            Dim cancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 297, .Top = 122}
            Controls.Add(ok)
            Controls.Add(cancel)
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        Public ReadOnly Property DataSources As New List(Of DataSource)

        Public Property SelectedDataSource As DataSource
            Get
                Return TryCast(cboSource.SelectedItem, DataSource)
            End Get
            Set(ByVal value As DataSource)
                cboSource.SelectedItem = value
            End Set
        End Property

        Public Property ConnectionString As String
            Get
                Return txtConnection.Text
            End Get
            Set(ByVal value As String)
                txtConnection.Text = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            cboSource.Items.Clear()
            cboSource.Items.AddRange(DataSources.ToArray)
            If cboSource.Items.Count > 0 AndAlso cboSource.SelectedIndex < 0 Then cboSource.SelectedIndex = 0
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>Shows the dialog; OK means ConnectionString holds what the user typed.</summary>
        Public Overloads Shared Function Show(ByVal Dialog As DataConnectionDialog) As DialogResult
            Return Dialog.ShowDialog()
        End Function
    End Class

End Namespace
