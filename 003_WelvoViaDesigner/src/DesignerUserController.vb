''' <summary>
''' The ACT! user "designer x do not delete", whose contact record keeps the Designer's metadata and
''' purchases for the whole database, and the database's ID. Without that user the metadata lives
''' in the metadata file alone.
''' </summary>
Public Class DesignerUserController
    Private ReadOnly MetadataManager As MetaDataManager
    Private Shared DatabaseId As String

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
    End Sub

    ''' <summary>Whether the database has the Designer user (logged).</summary>
    Public Function VerifyDesignerUser() As Boolean
        Dim found As Boolean = MetadataManager.DesignerUser IsNot Nothing
        If Not found Then Log.WriteToLog("The database has no Designer user; the metadata is kept in the metadata file only.", Log.DiagnosticLevel.InfoLog)
        Return found
    End Function

    ''' <summary>The database's ID, read once per logon: its name and the path of its files.</summary>
    Public Function CreateDatabaseId() As String
        If DatabaseId Is Nothing Then DatabaseId = MetadataManager.ActFwk.CurrentDatabase & "|" & MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path
        Return DatabaseId
    End Function

    Public Shared Sub ResetCachedDatabaseId()
        DatabaseId = Nothing
    End Sub

    ''' <summary>The metadata XML kept on the Designer user's contact, or "".</summary>
    Public Function GetDesignerMetadata() As String
        Return GetContactField("Designer Metadata")
    End Function

    ''' <summary>Keeps the metadata XML encrypted the way MetaDataManager's loader reads it back (Decrypt with its key "").</summary>
    Public Sub SaveDesignerMetadata(ByVal Metadata As String)
        SetContactField("Designer Metadata", Encryption.Encrypt(Metadata, ""))
    End Sub

    ''' <summary>The purchases (Purchase[] XML) kept on the Designer user's contact, or "".</summary>
    Public Function GetPurchaseMetadata() As String
        Return GetContactField("Designer Purchases")
    End Function

    Private Function GetContactField(ByVal Name As String) As String
        If MetadataManager.DesignerContact Is Nothing Then Return ""
        Return CStr(If(MetadataManager.DesignerContact.ContactFields(Name, Act.Framework.MutableEntities.FieldNameType.Display), ""))
    End Function

    Private Sub SetContactField(ByVal Name As String, ByVal Value As String)
        If MetadataManager.DesignerContact Is Nothing Then Return
        MetadataManager.DesignerContact.ContactFields(Name, Act.Framework.MutableEntities.FieldNameType.Display) = Value
        MetadataManager.DesignerContact.Update()
    End Sub
End Class
