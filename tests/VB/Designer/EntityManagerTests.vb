Imports System.IO
Imports System.Reflection
Imports Infragistics.Win.UltraWinTree
Imports WelvoVia.Designer

''' <summary>
''' Tools > WelvoVia Designer - Manager (EntityManager) with its panels: a table added on the
''' Tables panel gets its node in the tree, the tables list goes to Excel (the stand-in's workbook),
''' OK saves the metadata, the tree's Delete Table drops a table; it is for managers and
''' administrators, another user is told why and gets the About box instead.
''' </summary>
Public Class EntityManagerTests

    ''' <summary>
    ''' The permissions check runs when the menu item is opened. A standard logon gets one message
    ''' box saying why, and then the About box instead of EntityManager. The About box's step reads
    ''' its info label and OKs it.
    ''' </summary>
    <Fact>
    Public Sub AStandardUserIsToldWhyAndGetsTheAboutBox()
        Using s As New DesignerSession
            ' The third argument sets the edition while the activation dialog is up, so the run
            ' goes on behind the licence check.
            s.LogOn("Sam", "standard", "Standard")
            Dim about As String = Nothing
            Dim d As New DesignerDialogs
            ' The label's text is copied out inside the step, before OK closes the window, because
            ' the assertions run only after RunMenu returns.
            d.Add("AboutBox", Sub(f)
                                  about = DesignerDialogs.Find(Of Label)(f, "lblInfo").Text
                                  DesignerDialogs.OK(f)
                              End Sub)
            d.RunMenu(s, "Tools/WelvoVia DesignerManager")
            Assert.Empty(s.Errors)
            ' Messages holds every message box of the run, each closed with the default OK answer.
            ' Exactly one is expected: the permissions notice.
            Assert.Equal({"You do not have permissions to make modifications to this database."}, s.Messages)
            ' Shown records the type name of every new window, whether or not it has a step, so
            ' this proves EntityManager never opened at all.
            Assert.DoesNotContain("EntityManager", d.Shown)
            ' vbCrLf is the break the About box puts between the product line and its version
            ' line.
            Assert.StartsWith("WelvoVia Designer" & vbCrLf & "Version ", about)
        End Using
    End Sub

    ''' <summary>
    ''' The tree lists each table as a child of Home &gt; Tables. Its key is the table name plus
    ''' "\TableOptions", which is the form the assertions look for.
    ''' </summary>
    Private Shared Function TableNodes(ByVal f As Form) As List(Of String)
        Dim tree As UltraTree = DesignerDialogs.Find(Of UltraTree)(f, "treeNav")
        Return tree.Nodes("Home").Nodes("Tables").Nodes.Cast(Of UltraTreeNode).Select(Function(n) n.Key).ToList
    End Function

    ''' <summary>
    ''' A table named in the wizard must appear in the navigation tree and in the Excel export, and
    ''' must be written to the metadata file when the manager is OK'd.
    ''' </summary>
    <Fact>
    Public Sub ATableAddedOnTheTablesPanelIsInTheTreeInExcelAndInTheMetadata()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Standard")
            s.App.UIContactManager.ShowDetailView()
            Dim d As New DesignerDialogs
            Dim nodes As List(Of String) = Nothing
            Dim workbook As String = Nothing
            ' The wizard opens from the Add Table click inside the manager's step. Its own step is
            ' queued by BeginInvoke and names the table, then OKs it. The tree is read right after
            ' Click, so the wizard must be closed by then.
            d.Add("TableWizard", Sub(w)
                                     DesignerDialogs.Find(Of TextBox)(w, "txtName").Text = "Projects"
                                     DesignerDialogs.OK(w)
                                 End Sub)
            d.Add("EntityManager", Sub(f)
                                       Dim tree As UltraTree = DesignerDialogs.Find(Of UltraTree)(f, "treeNav")
                                       ' Selecting the Tables node brings up the panel that holds
                                       ' lnkAddTable. Find needs exactly one control of that name
                                       ' on the form.
                                       tree.Nodes("Home").Nodes("Tables").Selected = True
                                       DesignerDialogs.Click(f, "lnkAddTable")
                                       nodes = TableNodes(f)
                                       ' The cutoff is one second before now. A workbook written
                                       ' in the same second as the click still passes the time
                                       ' filter despite coarse file times.
                                       Dim before As DateTime = DateTime.Now.AddSeconds(-1)
                                       ' The export menu item is a non-public property of the
                                       ' form, so it is read by reflection and then clicked.
                                       CType(f.GetType.GetProperty("mnuExportToExcel", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ToolStripMenuItem).PerformClick()
                                       ' Single fails if no workbook, or more than one, was
                                       ' written since the cutoff. This keeps workbooks left in
                                       ' the temp Excel folder by other runs out of the check.
                                       workbook = Directory.GetFiles(Path.Combine(Path.GetTempPath(), "Excel"), "Book*.xls").Where(Function(b) File.GetLastWriteTime(b) >= before).Single
                                       DesignerDialogs.OK(f)
                                   End Sub)
            d.RunMenu(s, "Tools/WelvoVia DesignerManager")
            Assert.Empty(s.Errors)
            Assert.Contains("Projects\TableOptions", nodes)
            Dim cells As String = File.ReadAllText(workbook)
            ' The workbook is deleted before the asserts, so a failing check leaves no stray file
            ' behind.
            File.Delete(workbook)
            Assert.Contains("Custom Tables Export", cells)
            Assert.Contains("Projects", cells)
            ' MetadataFile is read late-bound from the Object that MetadataManager returns.
            ' Backslashes in the path are turned into slashes before the file is read.
            Assert.Contains("<Table Name=""Projects""", File.ReadAllText(CStr(s.MetadataManager.MetadataFile).Replace("\", "/")))
        End Using
    End Sub

    ''' <summary>
    ''' The delete is run through the tree's right-click handler. The run's single Answer replies to
    ''' every message box, including both confirmations.
    ''' </summary>
    <Fact>
    Public Sub DeleteTableInTheTreeDropsTheTableAfterTwoConfirmations()
        Using s As New DesignerSession
            ' The shared helper logs on and leaves a Projects table in place. The manager it
            ' returns is not used in this test.
            Dim mm As MetaDataManager = DefineTablesTests.LogOnWithProjects(s)
            Dim nodes As List(Of String) = Nothing
            Dim d As New DesignerDialogs
            d.Add("EntityManager", Sub(f)
                                       Dim tree As UltraTree = DesignerDialogs.Find(Of UltraTree)(f, "treeNav")
                                       ' The table's node is selected first, as a right-click
                                       ' would do. The handler is then invoked by reflection with
                                       ' a null sender.
                                       tree.Nodes("Home").Nodes("Tables").Nodes("Projects\TableOptions").Selected = True
                                       ' The tree's right-click menu item "Delete Table".
                                       f.GetType.GetMethod("mnuDeleteTable_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {Nothing, EventArgs.Empty})
                                       nodes = TableNodes(f)
                                       DesignerDialogs.OK(f)
                                   End Sub)
            ' DialogResult.Yes closes every message box of the run, so both confirmation prompts
            ' get Yes.
            d.RunMenu(s, "Tools/WelvoVia DesignerManager", DialogResult.Yes)
            Assert.Empty(s.Errors)
            ' Two message boxes are expected: first the warning that names the table, then a
            ' second prompt.
            Assert.Equal(2, s.Messages.Count)
            Assert.StartsWith("WARNING: Deleting this table (Projects)", s.Messages(0))
            Assert.DoesNotContain("Projects\TableOptions", nodes)
            ' The check reads TBL_SYSENTITY straight from the database through the session's
            ' command loader. It does not rely on the Designer's own metadata.
            Assert.Equal(0, CInt(DesignerDialogs.Sql(s, "SELECT COUNT(*) FROM TBL_SYSENTITY WHERE NAME = 'Projects'").Rows(0)(0)))
        End Using
    End Sub


    ''' <summary>
    ''' On the Home panel, one link saves the current personal settings as the default and another
    ''' switches to the Tables panel.
    ''' </summary>
    <Fact>
    Public Sub HomeSavesTheDefaultPersonalSettingsAndGoesToTheTablesPanel()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Standard")
            s.App.UIContactManager.ShowDetailView()
            Dim panels As New List(Of String)
            Dim d As New DesignerDialogs
            d.Add("EntityManager", Sub(f)
                                       ' The current panel is the first child of pnlDesigners. Its
                                       ' type name is read before and after the two links, giving
                                       ' Home and then Tables.
                                       Dim designers As Control = f.Controls.Find("pnlDesigners", True).Single
                                       panels.Add(designers.Controls(0).GetType.Name)
                                       DesignerDialogs.Click(f, "lnkSaveDefaultPersonalSettings")
                                       DesignerDialogs.Click(f, "lnkGoToTables")
                                       panels.Add(designers.Controls(0).GetType.Name)
                                       DesignerDialogs.OK(f)
                                   End Sub)
            d.RunMenu(s, "Tools/WelvoVia DesignerManager")
            Assert.Empty(s.Errors)
            Assert.Equal({"Home", "Tables"}, panels)
            ' The save raises exactly one message box. Afterwards the metadata file must carry a
            ' non-empty DefaultPersonalSettings attribute.
            Assert.StartsWith("Your settings have now been set as the default.", s.Messages.Single)
            Assert.Matches("DefaultPersonalSettings=""[^""]+""", File.ReadAllText(CStr(s.MetadataManager.MetadataFile).Replace("\", "/")))
        End Using
    End Sub

End Class
