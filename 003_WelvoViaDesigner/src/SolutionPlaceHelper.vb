Imports WelvoVia.Designer.Store
Imports WelvoVia.Designer.Scripting

Public Class SolutionPlaceHelper

    ''' <summary>
    ''' Used to read the stored purchase metadata, the installed tables and scripts, the current
    ''' user and the assembly versions.
    ''' </summary>
    Private MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
    End Sub

    ''' <summary>
    ''' Purchases are read and deserialized from the stored XML again on each call, so every lookup
    ''' sees the current metadata. Empty metadata and XML that fails to deserialize both give an
    ''' empty array instead of an exception.
    ''' </summary>
    Private Function GetPurchasesFromDesignerUser() As Purchase()
        'Gets the Purchase[] from the DesignerUser.Metadata property.
        Dim DUC As New DesignerUserController(MetadataManager)
        Dim Metadata As String = DUC.GetPurchaseMetadata()
        If String.IsNullOrEmpty(Metadata) = True Then
            Return New Purchase() {}
        Else
            Try
                Dim PurchaseList() As Purchase = DirectCast(Globals.DeserializeObjectFromXML(Metadata, GetType(Purchase())), Purchase())

                Return PurchaseList
            Catch
                Return New Purchase() {}
            End Try
        End If
    End Function

    ''' <summary>
    ''' Only a purchase that GetPurchase accepts counts, so a SKU whose only entry is an expired
    ''' trial reports False even though that entry is still stored.
    ''' </summary>
    Public Function IsSKUPurchased(ByVal SKU As String) As Boolean
        'Returns True if there is a full license or a trial that hasn't expired, otherwise returns False
        Dim Purchase As Purchase = GetPurchase(SKU)

        Return (Purchase IsNot Nothing)
    End Function

    ''' <summary>
    ''' Scans the purchases in stored order and returns the first one whose product SKU equals the
    ''' argument and that is either a full purchase or a trial expiring after the current local
    ''' time. Example: an expired trial listed before a full purchase of the same SKU is skipped,
    ''' and the full purchase is returned. If only the expired trial exists, the result is Nothing.
    ''' Entries with no product are ignored.
    ''' </summary>
    Public Function GetPurchase(ByVal SKU As String) As Purchase
        Dim AllPurchases() As Purchase = GetPurchasesFromDesignerUser()

        Dim Purchase As Purchase
        For i As Integer = 0 To AllPurchases.Length - 1
            Purchase = AllPurchases(i)
            If Purchase.Product IsNot Nothing AndAlso Purchase.Product.SKU = SKU Then
                If Purchase.Type = PurchaseType.Full Then Return Purchase
                If Purchase.Type = PurchaseType.Trial AndAlso Purchase.TrialExpirationDate > Now() Then Return Purchase
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' True only when the purchase GetPurchase picks is a trial; with both a live trial and a full
    ''' purchase stored, whichever comes first decides.
    ''' </summary>
    Public Function IsTrial(ByVal SKU As String) As Boolean
        Dim Purchase As Purchase = GetPurchase(SKU)
        If Purchase IsNot Nothing Then
            If Purchase.Type = PurchaseType.Trial Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns Date.MaxValue both for a full purchase and for a SKU with no active purchase, so
    ''' this value alone cannot tell the two apart.
    ''' </summary>
    Public Function GetTrialExpirationDate(ByVal SKU As String) As Date
        Dim Purchase As Purchase = GetPurchase(SKU)
        If Purchase IsNot Nothing Then
            If Purchase.Type = PurchaseType.Trial Then Return Purchase.TrialExpirationDate
        End If
        Return Date.MaxValue
    End Function

    ''' <summary>
    ''' Unlike GetPurchase, this does not filter by SKU or look at the product; purchase types other
    ''' than Full and Trial are left out.
    ''' </summary>
    Public Function GetActivePurchases() As Purchase()
        'Returns all of the Purchases that have not expired
        Dim AvailablePurchases As New List(Of Purchase)

        Dim AllPurchases() As Purchase = GetPurchasesFromDesignerUser()

        Dim Purchase As Purchase
        For i As Integer = 0 To AllPurchases.Length - 1
            Purchase = AllPurchases(i)
            If Purchase.Type = PurchaseType.Full Then
                AvailablePurchases.Add(Purchase)
            ElseIf Purchase.Type = PurchaseType.Trial Then
                If Purchase.TrialExpirationDate > Now() Then AvailablePurchases.Add(Purchase)
            End If
        Next

        Return AvailablePurchases.ToArray()
    End Function

    Public Function HasActivePurchases() As Boolean
        Dim ActivePurchases() As Purchase = GetActivePurchases()
        If ActivePurchases IsNot Nothing AndAlso ActivePurchases.Length > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns the version from the lock info of the first custom table, or failing that the first
    ''' script, tagged with the SKU. A table therefore wins over a script. 0 means nothing installed
    ''' is locked to this SKU.
    ''' </summary>
    Public Function GetInstalledVersionNumber(ByVal SKU As String) As Decimal
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            If t.LockInfo IsNot Nothing AndAlso t.LockInfo.ProductSKU = SKU Then Return t.LockInfo.ProductVersion
        Next

        For Each s As Script In MetadataManager.ScriptManager.Scripts
            If s.LockInfo IsNot Nothing AndAlso s.LockInfo.ProductSKU = SKU Then Return s.LockInfo.ProductVersion
        Next

        Return 0D
    End Function

    ''' <summary>
    ''' Licenses other than per-user admit every user. For a per-user license, the current user's ID
    ''' is compared as plain text with each listed ID, so the stored text must match the ID's
    ''' ToString form exactly.
    ''' </summary>
    Public Function IsUserInPerUserLicenseList(ByVal SKU As String) As Boolean
        'Gets the Purchase from the SKU.
        Dim Purchase As Purchase = GetPurchase(SKU)

        If Purchase.Product.LicenseType = LicenseTypes.PerUser Then
            'Loop through all of the users in the Purchase's LicenseDetails.Users property.
            For Each UserID As String In GetUsersFromPurchaseLicense(Purchase)
                'If the found user is the specified user, then the specified user is in the per user license list for the specified Purchase.
                If MetadataManager.ActFwk.CurrentUser.ID.ToString() = UserID Then Return True
            Next
        Else
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' LicenseDetails is split on '|' into sections; the first section starting with 'Users:'
    ''' supplies a ';'-separated ID list. Example: 'Seats:5|Users:&lt;g1&gt;;bad;&lt;g2&gt;' keeps
    ''' the two entries that parse as GUIDs, in their original text, and drops 'bad'. Later 'Users:'
    ''' sections are ignored, and if no such section exists the list is empty.
    ''' </summary>
    Public Function GetUsersFromPurchaseLicense(ByVal Purchase As Purchase) As List(Of String)
        'Returns all of the users associated with the Purchase.LicenseDetails property as a list of strings.
        'If no valid users exist, the list is empty.
        If Purchase.LicenseDetails Is Nothing Then Return New List(Of String)

        Dim Licenses As String() = Purchase.LicenseDetails.Split(New Char() {"|"c})
        If Licenses.Length > 0 Then
            For Each l As String In Licenses
                If l.StartsWith("Users:") = True Then
                    l = l.Replace("Users:", "")

                    Dim UserIDs As String() = l.Split(New Char() {";"c})
                    Dim UserIDList As New List(Of String)
                    For Each u As String In UserIDs
                        Try
                            ' Building the Guid serves only as a format check; an entry that fails
                            ' to parse lands in the empty Catch and is skipped.
                            Dim ID As New Guid(u)
                            UserIDList.Add(u)
                        Catch
                        End Try
                    Next

                    Return UserIDList
                End If
            Next
        End If

        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Both ranges are inclusive at each end, and both must hold. The running versions come from
    ''' the assemblies defining the framework object and the metadata manager. A product version
    ''' string that Version cannot parse throws here instead of returning False.
    ''' </summary>
    Public Function IsCompatibleACTDesignerVersion(ByVal Purchase As Purchase) As Boolean
        Dim MaxACTVersion As New Version(Purchase.Product.MaxACTVersion)
        Dim MinACTVersion As New Version(Purchase.Product.MinACTVersion)
        Dim MaxDesignerVersion As New Version(Purchase.Product.MaxDesignerVersion)
        Dim MinDesignerVersion As New Version(Purchase.Product.MinDesignerVersion)

        Dim ACTVersion As Version = MetadataManager.ActFwk.GetType().Assembly.GetName().Version
        Dim DesignerVersion As Version = MetadataManager.GetType().Assembly.GetName().Version

        If (ACTVersion >= MinACTVersion AndAlso ACTVersion <= MaxACTVersion) AndAlso (DesignerVersion >= MinDesignerVersion AndAlso DesignerVersion <= MaxDesignerVersion) Then Return True

        Return False
    End Function

End Class
