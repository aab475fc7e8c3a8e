Imports System.IO
Imports System.Reflection
Imports WelvoVia.Designer
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' Word templates made with the merge toolbars, and merges of "Projects" records (as the
''' record grid merges its selected rows), of the current contact (Write menu) and of a group's
''' license records into a Word document and to e-mail, behind the licence check, on the Word,
''' Excel and Outlook stand-ins.
''' </summary>
Public Class MergeTests

    ''' <summary>The Projects table with two projects of one contact, whose e-mail is set.</summary>
    Private Shared Function TwoProjects(ByVal p As RecordProjects) As ArrayList
        ' Every project in these tests belongs to this one contact, the first the framework
        ' returns for a Nothing filter; an empty contact list makes the index throw.
        Dim owner As Act.Framework.Contacts.Contact = FirstContact(p)
        ' The address is stored and committed before the projects are added, so the e-mail merge
        ' finds it through each project's contact.
        owner.Fields("E-mail", False) = "owner@example.com"
        owner.Update()
        ' The rows are returned in the order added; PerformMerge takes this list as the records to
        ' merge, one page or one mail per row.
        Return New ArrayList From {p.AddProject("Harbor Survey", 1200, owner), p.AddProject("Pier Repair", 800, owner)}
    End Function

    Private Shared Function FirstContact(ByVal p As RecordProjects) As Act.Framework.Contacts.Contact
        Return CType(p.Manager.ActFwk.Contacts.GetContacts(Nothing)(0), Act.Framework.Contacts.Contact)
    End Function

    ''' <summary>
    ''' Makes a new template (Open opens the toolbar) as a user does: the text typed in Word, each
    ''' field ("record type|field") chosen in the toolbar, then the toolbar's save button and the
    ''' file name.
    ''' </summary>
    Private Shared Function NewTemplate(ByVal s As DesignerSession, ByVal Open As Action, ByVal Parts As String()) As String
        ' The template always gets the same name under the session folder, so each call writes
        ' over the one file; the DialogForm handler below types this full path.
        Dim folder As String = Path.Combine(s.Folder, "Templates")
        Directory.CreateDirectory(folder)
        Dim template As String = Path.Combine(folder, "Template.adtd")
        Dim d As New DesignerDialogs
        ' One handler serves both toolbar forms registered below; the Word document it types into
        ' is read from the toolbar's non-public Doc field.
        Dim toolbar As Action(Of Form) = Sub(t)
                                             Dim doc As Word.Document = CType(t.GetType.GetField("Doc", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(t), Word.Document)
                                             Dim types As ComboBox = DesignerDialogs.Find(Of ComboBox)(t, "cboFieldType")
                                             Dim fields As ComboBox = DesignerDialogs.Find(Of ComboBox)(t, "cboFields")
                                             For Each part As String In Parts
                                                 ' A part without "|" is literal text typed at the
                                                 ' selection. A part such as "Projects|Budget" picks
                                                 ' the record type "Projects" first, so cboFields
                                                 ' holds that type's fields, and then the descriptor
                                                 ' whose DisplayName is "Budget". Single throws if
                                                 ' that name is missing or listed twice.
                                                 If Not part.Contains("|") Then
                                                     doc.ActiveWindow.Selection.TypeText(part)
                                                     Continue For
                                                 End If
                                                 types.SelectedItem = part.Split("|"c)(0)
                                                 fields.SelectedItem = fields.Items.Cast(Of ComponentModel.PropertyDescriptor).Single(Function(f) f.DisplayName = part.Split("|"c)(1))
                                             Next
                                             ' Closing the toolbar leads to the file dialog, which
                                             ' the DialogForm handler answers; the File.Exists
                                             ' check confirms the template was written to that
                                             ' path.
                                             DesignerDialogs.Find(Of Button)(t, "btnClose").PerformClick()
                                         End Sub
        d.Add("MergeWordToolbar", toolbar)
        d.Add("LLMergeWordToolbar", toolbar)
        d.Add("DialogForm", Sub(f) AnswerFileDialog(f, template))
        d.Run(s, Open)
        Assert.True(File.Exists(template))
        Return template
    End Function

    ''' <summary>Types the file name into Mono's file dialog and clicks its Save or Open button.</summary>
    Private Shared Sub AnswerFileDialog(ByVal f As Form, ByVal FileName As String)
        ' The file-name box is taken as the second control whose exact type is ComboBox, so
        ' subclasses are skipped. Matching the button by its text serves both the Save dialog of a
        ' new template and the Open dialog of a merge.
        f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1).Text = FileName
        f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>The texts (pages joined by ChrW(12)) of the documents the Word stand-in shows while Action runs.</summary>
    Private Shared Function ShownDocuments(ByVal Action As Action) As List(Of String)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "Word")
        Directory.CreateDirectory(folder)
        ' Files already in the folder are listed first and excluded afterwards, so only documents
        ' shown during Action are returned.
        Dim before As String() = Directory.GetFiles(folder)
        Action()
        ' Each new file is XML whose root Text elements are pages. A two-page file becomes one
        ' string with a single ChrW(12), which the first test splits back into two pages.
        Return Directory.GetFiles(folder).Except(before).Select(Function(f) String.Join(ChrW(12), Xml.Linq.XDocument.Load(f).Root.Elements("Text").Select(Function(t) t.Value))).ToList
    End Function

    ''' <summary>The Word program a merge left showing, as the user switches to it.</summary>
    Private Shared Function ShownWord() As Word.Application
        ' Reads the non-public static Running list and takes its last entry, the Word instance
        ' added most recently; Last throws if the list is empty.
        Return CType(GetType(Word.Application).GetField("Running", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), List(Of Word.Application)).Last
    End Function

    <Fact>
    Public Sub ATemplateMadeWithTheToolbarMergesTwoProjectsIntoOneDocument()
        Using p As New RecordProjects
            Dim rows As ArrayList = TwoProjects(p)
            ' The parts alternate literal text and fields, so the finished page reads "Project:
            ' <name> costs <budget> for <contact>".
            Dim template As String = NewTemplate(p.Session, Sub() Call New MergeToWord(p.Manager).EditTemplate(True, p.Projects), {"Project: ", "Projects|Project Name", " costs ", "Projects|Budget", " for ", "Contact|Contact"})
            ' A chosen field is saved as a merge field; its "Primary" prefix marks Projects as the
            ' merge's main record type.
            Assert.Contains("«Primary__Project_Name»", File.ReadAllText(template))

            ' The record grid of the Projects list view merges its selected rows.
            p.Projects.ShowListView = True
            ' With ShowListView set, the View command opens the Projects list view, and the Single
            ' below throws unless that view holds exactly one CSEDataGrid.
            p.Session.Run(Sub() p.Session.App.ExecuteCommand("act-ui://com.act/application/menu/View/Projects"))
            Dim grid As CSEDataGrid = CType(p.Session.App.CurrentView, TableList).Controls.OfType(Of CSEDataGrid).Single
            ' The application is shown and events are pumped so the grid has built its rows before
            ' they are selected.
            p.Session.App.Show()
            Application.DoEvents()
            For Each r As Infragistics.Win.UltraWinGrid.UltraGridRow In grid.Grid.Rows
                r.Selected = True
            Next
            Dim d As New DesignerDialogs
            d.Add("DialogForm", Sub(f) AnswerFileDialog(f, template))
            ' The merge item is a non-public property of the grid. Clicking it merges the selected
            ' rows once the file dialog has picked the template.
            Dim merge As ToolStripItem = CType(grid.GetType.GetProperty("mnuMergeToWord", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(grid), ToolStripItem)
            Dim docs As List(Of String) = ShownDocuments(Sub() d.Run(p.Session, Sub() merge.PerformClick()))
            Assert.Empty(p.Session.Errors)
            ' Exactly one document must be shown, with one page per selected row.
            Dim pages As String() = Assert.Single(docs).Split(ChrW(12))
            Dim owner As String = CStr(FirstContact(p).Fields("Contact", False))
            Assert.Equal(2, pages.Length)
            ' The \D* around the amount accept any currency sign or decimals, so "$1,200.00"
            ' matches, while ^ and $ require the whole page to be the template's text.
            Assert.Single(pages, Function(page) Text.RegularExpressions.Regex.IsMatch(page, "^Project: Harbor Survey costs \D*1,200\D* for " & owner & "$"))
            Assert.Single(pages, Function(page) Text.RegularExpressions.Regex.IsMatch(page, "^Project: Pier Repair costs \D*800\D* for " & owner & "$"))
        End Using
    End Sub

    <Fact>
    Public Sub PrintingTheMergedDocumentRecordsALetterSentHistoryOfEachProject()
        Using p As New RecordProjects
            Dim rows As ArrayList = TwoProjects(p)
            Dim template As String = NewTemplate(p.Session, Sub() Call New MergeToWord(p.Manager).EditTemplate(True, p.Projects), {"Project: ", "Projects|Project Name"})
            ' The Word merge leaves its document open, and ShownWord reaches it when it is printed
            ' below.
            p.Session.Run(Sub() Call New MergeToWord(p.Manager).PerformMerge(rows, p.Projects, template, MergeToWord.MergeTypes.Word))
            ' ACT!'s own history type, which the demo database lacks.
            DesignerDialogs.Sql(p.Session, "INSERT INTO TBL_HISTORYTYPE (NAME) VALUES ('Letter Sent')")
            Dim d As New DesignerDialogs
            d.Add("MailMergeRecordHistoryForm", Sub(f)
                                                     ' A fresh Guid gives the history filename a value no
                                                     ' earlier run has used.
                                                     DesignerDialogs.Find(Of TextBox)(f, "txtFilename").Text = "Projects " & Guid.NewGuid.ToString("N")
                                                     DesignerDialogs.OK(f)
                                                 End Sub)
            ' Printing the merged document is what brings up MailMergeRecordHistoryForm, which the
            ' next assertion checks.
            d.Run(p.Session, Sub() ShownWord.ActiveDocument.PrintOut())
            Assert.Contains("MailMergeRecordHistoryForm", d.Shown)
            ' Counts "Letter Sent" histories linked to the projects' one contact; one history per
            ' project gives 2.
            Dim letters As DataTable = DesignerDialogs.Sql(p.Session, "SELECT h.HISTORYID FROM TBL_HISTORY h JOIN TBL_RECORDLINK l ON l.ENTITY = 'HISTORY' AND l.RECORDID = h.HISTORYID " &
                                                           "WHERE h.REGARDING = 'Letter Sent' AND l.LINKEDENTITY = 'CONTACT' AND l.LINKEDID = '" & FirstContact(p).ID.ToString & "'")
            Assert.Equal(2, letters.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TheCurrentContactMergesThroughTheWriteMenu()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' This template is made from the Write menu with no table, so only contact fields are
            ' used.
            Dim template As String = NewTemplate(s, Sub() s.App.ExecuteCommand("act-ui://com.act/application/menu/Write/WelvoViaDesigner/CreateMergeToWordTemplate"), {"Dear ", "Contact|Contact", ","})
            ' Index 1 takes a contact other than the first, so the result shows the merge uses the
            ' current contact. The database must hold at least two contacts.
            Dim contact As Act.Framework.Contacts.Contact = CType(s.App.ActFramework.Contacts.GetContacts(Nothing)(1), Act.Framework.Contacts.Contact)
            s.App.ApplicationState.CurrentContact = contact
            Dim d As New DesignerDialogs
            d.Add("DialogForm", Sub(f) AnswerFileDialog(f, template))
            Dim docs As List(Of String) = ShownDocuments(Sub() d.RunMenu(s, "Write/WelvoViaDesigner/MergeToWord"))
            Assert.Empty(s.Errors)
            ' A single one-page document: "Dear ", the contact's name, then ",".
            Assert.Equal("Dear " & CStr(contact.Fields("Contact", False)) & ",", Assert.Single(docs))
        End Using
    End Sub

    <Fact>
    Public Sub TheLicenseAndLookupMergesStayOffTheMenusWithoutTheirCustomOption()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' After a plain logon only the ordinary Write menu merge is present; every license
            ' item and the lookup merge are checked to be absent.
            Assert.NotNull(s.MenuItem("Write/WelvoViaDesigner/MergeToWord"))
            For Each item As String In {"Write/LLCreateMergeWord", "Write/LLEditMergeWord", "Write/LLMergeWord", "Write/LLEmailMergeWord", "Write/WelvoViaDesigner/MergeToWordOnLookup"}
                Assert.Null(s.MenuItem(item))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ALicenseTemplateMergesTheLicenseAndBuyerOppOfAGroup()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Dim m As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            Dim group As Act.Framework.Groups.Group = CType(m.ActFwk.Groups.GetGroups(Nothing)(0), Act.Framework.Groups.Group)
            Dim rows As New List(Of Act.Framework.CustomEntities.CustomSubEntity)
            s.Run(Sub()
                      ' Each entry gives a table name, one character field on the table's list,
                      ' and that field's value in the table's single row.
                      For Each t As String() In {New String() {"Licenses", "License Number", "LL-4471"}, New String() {"Buyer Opps", "Wine Buyer", "Harbor Wines"}}
                          Dim table As CustomTable = m.CTM.CreateNewTable(t(0), t(0), Act.Framework.CustomEntities.ParentEntity.Group)
                          Dim field As WelvoVia.Designer.Field = table.AddFieldToList(table.AddField(t(1), t(1), t(1), Act.Framework.Database.FieldDataType.Character, True))
                          Dim row As Act.Framework.CustomEntities.CustomSubEntity = table.CreateRow
                          field.SetValue(row, t(2))
                          ' The row is stored with Update before SetGroups links it to the first
                          ' group.
                          row.Update()
                          row.SetGroups(m.ActFwk.Groups.GetGroupAsGroupList(group))
                          rows.Add(row)
                      Next
                  End Sub)
            Dim licenses As CustomTable = m.CTM("Licenses"), buyers As CustomTable = m.CTM("Buyer Opps")
            ' One row returned for the group confirms the link made above.
            Assert.Equal(1, licenses.GetRows(group, Nothing).Count)
            ' Both tables are passed, so the toolbar offers Licenses, Buyer Opps and Group fields.
            Dim template As String = NewTemplate(s, Sub() Call New LLMergeToWord(m).EditTemplate(True, licenses, buyers), {"License ", "Licenses|License Number", " sold to ", "Buyer Opps|Wine Buyer", " (", "Group|Group Name", ")"})
            Dim d As New DesignerDialogs
            d.Add("DialogForm", Sub(f) AnswerFileDialog(f, template))
            ' rows(0) is the license row and rows(1) the buyer row, in the order the loop created
            ' them.
            Dim docs As List(Of String) = ShownDocuments(Sub() d.Run(s, Sub() Call New LLMergeToWord(m).MergeToWord(rows(0), rows(1), licenses, buyers, Nothing, LLMergeToWord.MergeTypes.Word)))
            Assert.Empty(s.Errors)
            ' The page must read "License LL-4471 sold to Harbor Wines (<group name>)".
            Assert.Equal("License LL-4471 sold to Harbor Wines (" & CStr(group.Fields("Group Name", False)) & ")", Assert.Single(docs))
        End Using
    End Sub

    <Theory>
    <InlineData("<Field Type=""-1"" Code=""[ACTFIELD] Contact"" Result=""Dear"" />", "This template was created as an ACT! template, not as a WelvoVia Designer template")>
    <InlineData("", "There are no fields in this document to merge.")>
    Public Sub ATemplateOfACTOrWithoutMergeFieldsIsRefused(ByVal Content As String, ByVal Message As String)
        Using p As New RecordProjects
            Dim rows As ArrayList = TwoProjects(p)
            Dim template As String = Path.Combine(p.Session.Folder, "Other.adtd")
            ' The template is written directly in the XML form that ShownDocuments reads, with one
            ' Text page and the case's content after it.
            File.WriteAllText(template, "<Document><Text>Dear friend</Text>" & Content & "</Document>")
            Dim docs As List(Of String) = ShownDocuments(Sub() p.Session.Run(Sub() Call New MergeToWord(p.Manager).PerformMerge(rows, p.Projects, template, MergeToWord.MergeTypes.Word)))
            ' Exactly one message must be shown; StartsWith lets its text continue past the
            ' expected sentence.
            Assert.StartsWith(Message, Assert.Single(p.Session.Messages))
            Assert.Empty(docs)
        End Using
    End Sub

    <Fact>
    Public Sub AMergeToEmailWritesOneMailPerProjectToTheChosenAddressField()
        Using p As New RecordProjects
            Dim rows As ArrayList = TwoProjects(p)
            ' The last part adds the contact's E-mail field to the template, which the popup later
            ' names as Contact__Email.
            Dim template As String = NewTemplate(p.Session, Sub() Call New MergeToWord(p.Manager).EditTemplate(True, p.Projects), {"Dear ", "Contact|Contact", ", your project ", "Projects|Project Name", " is booked.", "Contact|E-mail"})
            Dim mails As String = Directory.CreateDirectory(Path.Combine(p.Session.Folder, "Mail")).FullName
            ' The variable gives the Outlook side a folder to write each mail into as an .eml
            ' file; the Finally clears it even if the merge throws.
            Environment.SetEnvironmentVariable("OUTLOOK_MAIL_DIR", mails)
            Try
                Dim d As New DesignerDialogs
                d.Add("WordEmailPopup", Sub(f)
                                            ' The chosen address field decides each mail's To
                                            ' line, and Subject fills its Subject line.
                                            DesignerDialogs.Find(Of ComboBox)(f, "cboEmailField").SelectedItem = "Contact__Email"
                                            DesignerDialogs.Find(Of TextBox)(f, "txtSubject").Text = "Your project"
                                            DesignerDialogs.OK(f)
                                        End Sub)
                d.Run(p.Session, Sub() Call New MergeToWord(p.Manager).PerformMerge(rows, p.Projects, template, MergeToWord.MergeTypes.Email))
            Finally
                Environment.SetEnvironmentVariable("OUTLOOK_MAIL_DIR", Nothing)
            End Try
            Dim sent As List(Of String) = Directory.GetFiles(mails, "*.eml").Select(Function(f) File.ReadAllText(f)).ToList
            Assert.Equal(2, sent.Count)
            ' Every mail must show To directly followed by Subject, both projects going to the
            ' address set in TwoProjects.
            Assert.All(sent, Sub(m) Assert.Contains("To: owner@example.com" & vbCrLf & "Subject: Your project", m))
            ' Matching each project name exactly once shows that each project gets its own mail.
            Assert.Single(sent, Function(m) m.Contains("your project Harbor Survey is booked."))
            Assert.Single(sent, Function(m) m.Contains("your project Pier Repair is booked."))
        End Using
    End Sub
End Class
