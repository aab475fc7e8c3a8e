Imports WelvoVia.Designer
Imports FieldType = WelvoVia.Designer.MetaDataManager.FieldDataTypes

''' <summary>
''' The "Projects" table that the record tests work on, made through the Designer's own calls
''' (MetaDataManager, CustomTableManager, CustomTable, LayoutManager) behind the licence check:
''' fields Project Name (required) and Budget, a screen of both, a tab on the contact detail view,
''' and on the contact a "Project Count" field that a count calculation fills.
''' </summary>
Public Class RecordProjects
    Implements IDisposable

    Public ReadOnly Session As New DesignerSession
    Public Manager As MetaDataManager
    Public Projects As CustomTable
    Public ReadOnly Screen As Layout.Screen
    Public ContactLink As Relationship

    Public Sub New(Optional ByVal User As String = "Admin", Optional ByVal Password As String = "admin")
        LogOn(User, Password)
        Session.Run(Sub()
                        Dim t As CustomTable = Manager.CTM.CreateNewTable("Projects", "Projects", Act.Framework.CustomEntities.ParentEntity.Contact)
                        For Each f As String() In {New String() {"Project Name", CStr(CInt(FieldType.Character))}, New String() {"Budget", CStr(CInt(FieldType.Currency))}}
                            Dim fd As Act.Framework.Database.FieldDescriptor = t.AddField(f(0), f(0), f(0), CType(CInt(f(1)), Act.Framework.Database.FieldDataType), False)
                            Manager.CTM.SetRequired(fd, f(0) = "Project Name", True)
                            t.AddFieldToList(fd)
                        Next
                        Dim count As New Act.Framework.Database.FieldDescriptor("Project Count", "Project Count", Act.Framework.RecordType.Contact, CType(FieldType.Number, Act.Framework.Database.FieldDataType))
                        Manager.ActFwk.Fields.Save(count)
                    End Sub)
        Assert.Empty(Session.Errors)
        Projects = Manager.CTM("Projects")
        Manager.ATM(MetaDataManager.EntityTypes.Contact).RefreshFieldDescriptorList()
        Screen = Manager.LayoutManager.AddScreen("Project Details")
        Screen.Table = Projects
        Screen.NumRows = 3
        Screen.AddControl(New Layout.ControlItem(Field("Project Name"), New Layout.TableLayoutPosition(0, 0, 1, 1), Screen))
        Screen.AddControl(New Layout.ControlItem(Field("Budget"), New Layout.TableLayoutPosition(1, 0, 1, 1), Screen))
        Projects.ShowContactTab = True
        ContactLink = Manager.Relationships.Single(Function(r) r.ParentTableName = "Contact" AndAlso r.ChildTableName = "Projects")
        Manager.AddCalculation(New Calculation(Manager, "Count of projects", ContactLink, Manager.ATM(MetaDataManager.EntityTypes.Contact).GetField("Project Count"), Nothing, Calculation.Operations.CountChildRecords))
        Assert.Empty(Session.Errors)
    End Sub

    ''' <summary>Logs on behind the licence check (the edition set by the test's own call while the activation dialog is up).</summary>
    Private Sub LogOn(ByVal User As String, ByVal Password As String)
        Session.LogOn(User, Password, "Standard")
        Manager = CType(Session.MetadataManager, MetaDataManager)
        Assert.Equal("", String.Join(vbLf, Session.Errors))
    End Sub

    Public Function Field(ByVal DisplayName As String) As WelvoVia.Designer.Field
        Return Projects.FieldDescriptors.Single(Function(f) f.DisplayName = DisplayName)
    End Function

    ''' <summary>The demo contact of this last name.</summary>
    Public Function Contact(ByVal LastName As String) As Act.Framework.Contacts.Contact
        Return Manager.ActFwk.Contacts.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).First(Function(c) CStr(c.Fields("TBL_CONTACT.LASTNAME", True)) = LastName)
    End Function

    ''' <summary>A project record linked to the contact, written through the table's manager.</summary>
    Public Function AddProject(ByVal Name As String, ByVal Budget As Decimal, ByVal Owner As Act.Framework.Contacts.Contact) As Act.Framework.CustomEntities.CustomSubEntity
        Dim r As Act.Framework.CustomEntities.CustomSubEntity = Projects.CreateRow
        Field("Project Name").SetValue(r, Name)
        Field("Budget").SetValue(r, Budget)
        r.Update()
        r.SetContacts(Manager.ActFwk.Contacts.GetContactAsContactList(Owner))
        Return r
    End Function

    ''' <summary>Saves the metadata, logs off (which keeps the personal settings) and on again.</summary>
    Public Sub LogOnAgain()
        Manager.Save(Manager.MetadataFile, "test")
        Session.LogOff()
        LogOn("Admin", "admin")
        Projects = Manager.CTM("Projects")
        ContactLink = Manager.Relationships.Single(Function(r) r.ParentTableName = "Contact" AndAlso r.ChildTableName = "Projects")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Session.Dispose()
    End Sub
End Class
