''' <summary>The Entity Manager's panel of the calculations (sums or counts of child records).</summary>
Public Class DesignCalculation

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    Public Property CustomTable As CustomTable

    ''' <summary>Lists the calculations of the metadata.</summary>
    Public Sub UpdateCalculations()
        lstCalculations.Items.Clear()
        For Each c As Calculation In MetadataManager.Calculations
            lstCalculations.Items.Add(c.Relationship.RelationshipName)
        Next
    End Sub
End Class
