Imports Act.Framework
Imports Act.Framework.CustomEntities

''' <summary>
''' Looks up the records of a custom table: the records whose chosen field holds the value typed
''' are listed in a record grid (double-click opens one).
''' </summary>
Public Class Lookup
    Private ReadOnly MetadataManager As MetaDataManager
    Private _CustomTable As CustomTable

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property CustomTable As CustomTable
        Get
            Return _CustomTable
        End Get
        Set(ByVal value As CustomTable)
            _CustomTable = value
            ' The value must not be Nothing, because its DisplayName and fields are read at once.
            Title = "Lookup " & value.DisplayName
            cboField.DisplayMember = "DisplayName"
            ' Only fields backed by an ACTFieldDescriptor are offered, because the search casts
            ' the chosen field to that type to build its filter.
            cboField.DataSource = value.FieldDescriptors.Where(Function(f) TypeOf f.FieldDescriptor Is ACTFieldDescriptor).ToList
            grdResults.MetadataManager = MetadataManager
            grdResults.ShowType = CSEDataGrid.ShowTypes.ResultSet
            grdResults.CustomTable = value
        End Set
    End Property

    Private Sub lnkFind_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkFind.LinkClicked
        Dim f As Field = CType(cboField.SelectedItem, Field)
        If f Is Nothing Then Return
        ' The search is an exact Equals comparison between the field and the typed text, so
        ' partial text finds nothing.
        Dim criteria As New ComparisonFilterCriteria(CType(f.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor, ComparisonFilterCriteria.Operation.Equals, txtValue.Text)
        grdResults.CustomEntityList = CustomTable.GetRows(Nothing, criteria)
        ' The grid is redrawn only after its record list is replaced.
        grdResults.UpdateGrid()
    End Sub
End Class
