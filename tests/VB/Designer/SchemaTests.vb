Imports System.IO
Imports WelvoVia.Designer

''' <summary>
''' A schema exported from one demo database (Define Custom Tables > Export Schema) is imported
''' into a fresh one (Define Custom Tables > Import Schema) behind the licence check: tables, fields,
''' pick lists, relationships, and the layouts and templates written to the workgroup's folders.
''' </summary>
Public Class SchemaTests

    ''' <summary>Opens Define Custom Tables, clicks Link there with Steps answering the dialog it opens, and closes it.</summary>
    Private Shared Function DefineFieldsLink(ByVal s As DesignerSession, ByVal Link As String, ByVal Dialog As String, ByVal [Step] As Action(Of Form)) As List(Of String)
        ' The inner dialog's Step is registered under its form name. When Define Custom Tables
        ' opens, its handler clicks Link and then closes the form. Shown lists, in order, the
        ' names of the dialogs that appeared.
        Dim d As New DesignerDialogs
        d.Add(Dialog, [Step])
        d.Add("DefineFields", Sub(f)
                                  DesignerDialogs.Click(f, Link)
                                  f.Close()
                              End Sub)
        d.RunMenu(s, "Tools/DefineCustomTables")
        Return d.Shown
    End Function

    <Fact>
    Public Sub TheSchemaExportedFromOneDatabaseImportsIntoAFreshOne()
        ' A random GUID in "N" format gives a unique temp file name. The Finally block deletes the
        ' file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".draravan.xml")
        Try
            ' These three descriptions are taken from the exporting database and compared against
            ' the importing one.
            Dim tables, fields, relationships As String
            Using s As New DesignerSession
                s.LogOn("Maria", "manager", "Standard")
                Dim projects As CustomTable = ImportTests.MakeProjects(s)
                ' The Phone field is saved to the framework before it is added to the table's
                ' list, the same order that RecordProjects uses.
                Dim phone As Act.Framework.Database.FieldDescriptor = projects.AddField("Site Phone", "Site Phone", "Site Phone", Act.Framework.Database.FieldDataType.Phone, False)
                s.App.ActFramework.Fields.Save(phone)
                projects.AddFieldToList(phone)
                Dim wg As String = s.App.ActFramework.SupplementalFileManager.Workgroup.Path
                ' The layout text includes ChrW(233) so the import must keep non-ASCII characters
                ' intact.
                IO.File.WriteAllText(Path.Combine(wg, "Layouts", "Projects.cly"), "<Layout>Projects Caf" & ChrW(233) & "</Layout>")
                IO.File.WriteAllText(Path.Combine(wg, "Templates", "Projects Letter.adtd"), "Dear {Contact}")
                DefineFieldsLink(s, "lnkExportSchema", "ExportSchema", Sub(f)
                                                                          DesignerDialogs.Find(Of TextBox)(f, "txtFileName").Text = file
                                                                          ' Templates and every listed layout are ticked so
                                                                          ' the exported schema carries the files written
                                                                          ' above.
                                                                          DesignerDialogs.Find(Of CheckBox)(f, "chkExportTemplates").Checked = True
                                                                          Dim layouts As CheckedListBox = DesignerDialogs.Find(Of CheckedListBox)(f, "chkLayouts")
                                                                          For i As Integer = 0 To layouts.Items.Count - 1
                                                                              layouts.SetItemChecked(i, True)
                                                                          Next
                                                                          DesignerDialogs.OK(f)
                                                                      End Sub)
                Assert.Empty(s.Errors)
                Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
                tables = Describe(mm, fields, relationships)
                Assert.Contains("Projects.Status", fields)
                Assert.Contains("Projects.Site Phone:Phone", fields)
                Assert.Contains("Project Owner:Contact>", relationships)
            End Using
            ' The exported file must hold the Projects table element after the first session is
            ' disposed.
            Assert.Contains("<Table Name=""Projects""", IO.File.ReadAllText(file))

            Using s As New DesignerSession
                s.LogOn("Maria", "manager", "Standard")
                ' The contact detail view is shown before importing so the import runs with ACT!'s
                ' main view up.
                s.App.UIContactManager.ShowDetailView()
                Dim log As String = ""
                Dim shown As List(Of String) = DefineFieldsLink(s, "lnkImportSchema", "ImportSchema", Sub(f)
                                                                                                        DesignerDialogs.Find(Of TextBox)(f, "txtFile").Text = file
                                                                                                        DesignerDialogs.OK(f)
                                                                                                        ' After the first OK the dialog stays open to show
                                                                                                        ' its log. The log is read and the second OK closes
                                                                                                        ' the dialog.
                                                                                                        Assert.True(f.Visible)
                                                                                                        log = String.Join(vbLf, DesignerDialogs.Find(Of ListBox)(f, "lstLog").Items.Cast(Of String))
                                                                                                        DesignerDialogs.OK(f)
                                                                                                    End Sub)
                Assert.Empty(s.Errors)
                ' "Updating" and "WelcomeWindow" are filtered out, so only Define Custom Tables
                ' and the import dialog must remain, in that order.
                Assert.Equal({"DefineFields", "ImportSchema"}, shown.Where(Function(n) n <> "Updating" AndAlso n <> "WelcomeWindow"))
                Assert.Contains("Creating New Table: Projects", log)
                Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
                Dim importedFields, importedRelationships As String
                ' Equal descriptions mean each table, field type and relationship came across
                ' unchanged.
                Assert.Equal(tables, Describe(mm, importedFields, importedRelationships))
                Assert.Equal(fields, importedFields)
                Assert.Equal(relationships, importedRelationships)
                Dim wg As String = s.App.ActFramework.SupplementalFileManager.Workgroup.Path
                Assert.Equal("<Layout>Projects Caf" & ChrW(233) & "</Layout>", IO.File.ReadAllText(Path.Combine(wg, "Layouts", "Projects.cly")))
                Assert.Equal("Dear {Contact}", IO.File.ReadAllText(Path.Combine(wg, "Templates", "Projects Letter.adtd")))
                ' The pick list items are read straight from the database and ordered by ORDINAL,
                ' so both values and their order must survive the import.
                Assert.Equal({"Open", "Closed"}, DesignerDialogs.Sql(s, "SELECT i.VALUE FROM TBL_SYSFIELD f JOIN TBL_PICKLISTITEM i ON i.PICKLISTID = f.PICKLISTID WHERE f.COLUMNNAME = 'CUST_STATUS' ORDER BY i.ORDINAL").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExportAsksForAFileNameAndAnImportIntoTheSameDatabaseKeepsWhatIsThere()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Standard")
            ImportTests.MakeProjects(s)
            Dim file As String = Path.Combine(s.Folder, "Demo Export.draravan.xml")
            ' The loop runs twice, first with an empty name and then with a real file name, which
            ' the import below reads.
            For Each name As String In {"", file}
                Dim closed As Boolean = False, stayedOpen As Boolean = False
                DefineFieldsLink(s, "lnkExportSchema", "ExportSchema", Sub(f)
                                                                          AddHandler f.FormClosed, Sub() closed = True
                                                                          DesignerDialogs.Find(Of TextBox)(f, "txtFileName").Text = name
                                                                          DesignerDialogs.OK(f)
                                                                          ' closed is set by the FormClosed handler. If it is
                                                                          ' still False after OK, the dialog refused and
                                                                          ' stayed open, so the test closes it.
                                                                          stayedOpen = Not closed
                                                                          If stayedOpen Then f.Close()
                                                                      End Sub)
                ' An empty name must give exactly the one message and no file; a real name must
                ' give no message at all.
                Assert.Equal(If(name = "", {"You must enter a filename before you can save."}, {}), s.Messages)
                Assert.Equal(name = "", stayedOpen)
            Next

            Dim log As String = ""
            DefineFieldsLink(s, "lnkImportSchema", "ImportSchema", Sub(f)
                                                                      DesignerDialogs.Find(Of TextBox)(f, "txtFile").Text = file
                                                                      DesignerDialogs.OK(f)
                                                                      log = String.Join(vbLf, DesignerDialogs.Find(Of ListBox)(f, "lstLog").Items.Cast(Of String))
                                                                      DesignerDialogs.OK(f)
                                                                  End Sub)
            ' Importing into the same database only logs that the table, field and relationship
            ' already exist.
            For Each line As String In {"Table Already Exists: Projects", "Field Already Exists: Status", "Relationship already exists."}
                Assert.Contains(line, log)
            Next
            Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            ' Single shows that the import added no second Projects table or Project Owner
            ' relationship.
            Assert.Single(mm.CTM.CustomTables.Where(Function(t) t.Name = "Projects"))
            Assert.Single(mm.Relationships.Cast(Of Relationship).Where(Function(r) r.RelationshipName = "Project Owner"))
        End Using
    End Sub

    ''' <summary>The custom tables, their fields (name and type) and the relationships, as text.</summary>
    Private Shared Function Describe(ByVal mm As MetaDataManager, ByRef Fields As String, ByRef Relationships As String) As String
        ' Each field is written as table.field:type, for example "Projects.Site Phone:Phone". The
        ' entries are sorted and joined with "; ", so two databases compare equal whatever order
        ' their metadata is listed in.
        Fields = String.Join("; ", mm.CTM.CustomTables.SelectMany(Function(t) t.FieldDescriptors.Select(Function(f) t.Name & "." & f.DisplayName & ":" & f.ACTFieldType.ToString)).OrderBy(Function(x) x))
        ' Each relationship is written as name:parent>child.field/display, so "Project
        ' Owner:Contact>" matches one whose parent is Contact.
        Relationships = String.Join("; ", mm.Relationships.Cast(Of Relationship).Select(Function(r) r.RelationshipName & ":" & r.ParentTableName & ">" & r.ChildTableName & "." & r.ChildTableFieldName & "/" & r.DisplayField).OrderBy(Function(x) x))
        ' Tables are written as name/display name/AllowedLinkToContact and sorted the same way as
        ' fields.
        Return String.Join("; ", mm.CTM.CustomTables.Select(Function(t) t.Name & "/" & t.DisplayName & "/" & t.AllowedLinkToContact).OrderBy(Function(x) x))
    End Function

End Class
