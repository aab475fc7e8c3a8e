Imports Act.Framework.CustomEntities

''' <summary>Replaces the value of one field in the records chosen.</summary>
Public Class ReplaceField
    Private ReadOnly MetadataManager As MetaDataManager
    Private _CustomTable As CustomTable

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    ''' <summary>The table whose fields (those that can be written) are offered.</summary>
    Public Property CustomTable As CustomTable
        Get
            Return _CustomTable
        End Get
        Set(ByVal value As CustomTable)
            _CustomTable = value
            cboField.DisplayMember = "DisplayName"
            cboField.DataSource = value.FieldDescriptors.Where(Function(f) TypeOf f.FieldDescriptor Is ACTFieldDescriptor AndAlso Not f.IsReadOnly).ToList
        End Set
    End Property

    Public Property Entities As CustomEntityList(Of CustomSubEntity)

    ''' <summary>Writes the value typed into the chosen field of every record, then closes.</summary>
    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As Field = CType(cboField.SelectedItem, Field)
        If f IsNot Nothing AndAlso Entities IsNot Nothing Then
            For Each record As CustomSubEntity In Entities
                f.SetValue(record, If(txtValue.Text = "", Nothing, txtValue.Text))
                record.Update()
            Next
        End If
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
