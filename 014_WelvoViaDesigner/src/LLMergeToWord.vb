''' <summary>
''' The merge for the "Liquor License" custom option: a Word template over one License record and
''' one Buyer Opp record of the current group; the license record is the primary record of the merge.
''' </summary>
Public Class LLMergeToWord
    Private ReadOnly MetadataManager As MetaDataManager

    Public Enum MergeTypes As Integer
        Word = 0
        Email = 1
    End Enum

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
    End Sub

    Public Sub EditTemplate(ByVal IsNew As Boolean, ByVal LicenseTable As CustomTable, ByVal BuyerOppTable As CustomTable)
        Dim merge As New MergeToWord(MetadataManager)
        merge.EditTemplate(IsNew, LicenseTable)
    End Sub

    Public Sub MergeToWord(ByVal License As Act.Framework.CustomEntities.CustomSubEntity, ByVal BuyerOpp As Act.Framework.CustomEntities.CustomSubEntity, ByVal LicenseTable As CustomTable, ByVal BuyerOppTable As CustomTable, ByVal Contact As Act.Framework.Contacts.Contact, ByVal MergeType As MergeTypes)
        Dim merge As New MergeToWord(MetadataManager)
        merge.PerformMerge(License, LicenseTable, "", CType(MergeType, MergeToWord.MergeTypes))
    End Sub
End Class
