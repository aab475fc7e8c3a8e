Imports System.IO
Imports System.Reflection
Imports WelvoVia.Designer
Imports WelvoVia.Designer.Store

''' <summary>
''' A script or table locked for resale (LockItem) stays disabled, with its reason, unless a
''' Full purchase or an unexpired trial of its product is recorded. The purchases are read from
''' the Designer user "designer x do not delete", where the app store (not in the repo) keeps
''' them; here only the test's own call records one.
''' </summary>
Public Class LockTests
    Private Const SKU As String = "HARBOR-REMIND"

    ''' <summary>Opens the lock dialog (by Open) and fills it as the seller does.</summary>
    Private Shared Sub Lock(ByVal s As DesignerSession, ByVal Open As Action)
        Dim d As New DesignerDialogs
        d.Add("LockItem", Sub(f)
                              DesignerDialogs.Find(Of TextBox)(f, "txtSKU").Text = SKU
                              DesignerDialogs.Find(Of TextBox)(f, "txtCompany").Text = "Harbor Apps"
                              DesignerDialogs.Find(Of TextBox)(f, "txtPassword").Text = "s3cret"
                              DesignerDialogs.Find(Of TextBox)(f, "txtVersion").Text = "1.5"
                              DesignerDialogs.OK(f)
                          End Sub)
        d.Run(s, Open)
        Assert.Contains("LockItem", d.Shown)
    End Sub

    ''' <summary>
    ''' Records a purchase of the product as the app store leaves it: the Designer user with the
    ''' "Designer Purchases" field of its contact holding the Purchase[] XML.
    ''' </summary>
    Private Shared Sub RecordPurchase(ByVal s As DesignerSession, ByVal Type As PurchaseType, ByVal TrialExpires As Date)
        Dim m As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
        If m.DesignerUser Is Nothing Then
            m.ActFwk.Fields.Save(New Act.Framework.Database.FieldDescriptor("Designer Purchases", "Designer Purchases", Act.Framework.RecordType.Contact, Act.Framework.Database.FieldDataType.Memo))
            DesignerDialogs.Sql(s, "INSERT INTO TBL_USER (USERID, LOGONNAME, DISPLAYNAME, PASSWORD, ROLE, STATUS, ALLOWDELETE) VALUES ('80000000-0000-0000-0000-0000000000d1', 'designer x do not delete', 'Designer User', '', 'Administrator', 'Active', 0)")
        End If
        Dim purchase As New Purchase With {.Type = Type, .TrialExpirationDate = TrialExpires,
            .Product = New Product With {.SKU = SKU, .LicenseType = LicenseTypes.PerAccount, .MinACTVersion = "0.0", .MaxACTVersion = "99.0", .MinDesignerVersion = "0.0", .MaxDesignerVersion = "99.0"}}
        Dim xml As New StringWriter
        Call New Xml.Serialization.XmlSerializer(GetType(Purchase())).Serialize(xml, New Purchase() {purchase})
        m.DesignerContact.ContactFields("Designer Purchases", Act.Framework.MutableEntities.FieldNameType.Display) = xml.ToString
        m.DesignerContact.Update()
    End Sub

    <Fact>
    Public Sub ALockedScriptIsDisabledWithItsReasonUntilAPurchaseIsRecorded()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Dim m As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            Dim script As New Scripting.Script(m) With {.Name = "Reminder", .TriggerEvent = Scripting.ScriptManager.Events.ACT}
            m.ScriptManager.AddScript(script)
            Assert.False(script.IsDisabled)

            Using host As New Form, panel As New ManageScripts(m)
                host.Controls.Add(panel)
                host.Show()
                Application.DoEvents()
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(panel, "grdScripts")
                grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Single(Function(r) r.ListObject Is script).Selected = True
                Lock(s, Sub() DesignerDialogs.Click(panel, "lnkLockScript"))
            End Using
            Assert.True(script.IsLocked)
            Assert.Equal(SKU, script.LockInfo.ProductSKU)
            Assert.True(script.IsDisabled)
            Assert.Equal("You have not purchased this item", script.DisabledReason)
            ' A locked item makes the whole metadata save in the locked (encrypted) form.
            m.Save(m.MetadataFile, "")
            Dim saved As String = File.ReadAllText(m.MetadataFile)
            Assert.Contains("Type=""Locked""", saved)
            Assert.DoesNotContain("Reminder", saved)

            RecordPurchase(s, PurchaseType.Full, Date.MinValue)
            Assert.False(script.IsDisabled)
            Assert.Equal("", script.DisabledReason)
        End Using
    End Sub

    <Fact>
    Public Sub ALockedTableTakesNoRecordsOnAnExpiredTrialAndDoesOnARunningOne()
        Using p As New RecordProjects
            Lock(p.Session, Sub() Call New LockItem With {.Item = p.Projects}.ShowDialog())
            Assert.True(p.Projects.IsDisabled)
            Assert.Null(p.Projects.CreateRow)

            RecordPurchase(p.Session, PurchaseType.Trial, Now.AddDays(-1))
            Assert.True(p.Projects.IsDisabled)
            Assert.Equal("You have not purchased this item", p.Projects.DisabledReason)

            RecordPurchase(p.Session, PurchaseType.Trial, Now.AddDays(14))
            Assert.False(p.Projects.IsDisabled)
            Assert.NotNull(p.Projects.CreateRow)
        End Using
    End Sub
End Class
