Imports System.IO
Imports Act.Framework.CustomEntities

''' <summary>
''' The ACT! program loads the Designer and logs on. The activation check runs first (the
''' activation dialog asks the licence server stand-in, which refuses). Behind the check (the test
''' sets the edition by its own call) logon loads the metadata from the metadata file, adds the
''' Tools/File/Write menus and the nav-bar group, and shows the welcome window; logoff saves the
''' personal settings and removes the menus.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LogonShowsTheActivationDialogAndTheServiceRefusal()
        Using server As New LicenceServerRun, s As New DesignerSession
            s.LogOn("Admin", "admin", DuringDialog:=Sub(f)
                                                         CType(f.Controls.Find("TabControl1", True)(0), TabControl).SelectedIndex = 1
                                                         f.Controls.Find("txtSerialNumber", True)(0).Text = "xk1234567"
                                                         CType(f.Controls.Find("btnNext", True)(0), Button).PerformClick()
                                                     End Sub)
            Assert.True(s.DialogShown)
            Assert.Empty(s.Errors)
            Assert.Equal({"Your serial number could not be validated by the activation service.  Please make sure you typed it in correctly."}, s.Messages)
            ' With no trial file the check answers "None": Activate leaves the edition unset and the
            ' Designer has no feature and no custom table.
            Dim mm As Object = s.MetadataManager
            Assert.Null(mm.Edition)
            Assert.False(CBool(mm.IsActivated()))
            Assert.False(CBool(mm.ContainsFeature(WelvoVia.Designer.Globals.Features.ListViews)))
            Assert.Empty(CType(mm.CTM.CustomTables, IList).Cast(Of Object))
        End Using
    End Sub

    <Fact>
    Public Sub LogonBehindTheCheckAddsTheMenusAndShowsTheWelcomeWindow()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Assert.True(s.DialogShown)
            Assert.Empty(s.Errors)
            Assert.Equal("Standard", s.MetadataManager.Edition)
            For Each menu As String In {"Tools/WelvoVia DesignerManager", "Tools/DefineCustomTables", "Tools/WelvoViaDesignerQuickView", "Tools/DefineScreens",
                                        "File/DesignerMigrate", "File/DesignerImport", "Write/WelvoViaDesigner", "Write/WelvoViaDesigner/MergeToWord"}
                Assert.True(s.MenuItem(menu) IsNot Nothing, menu)
            Next
            Assert.Equal("Define Custom Tables...", s.MenuItem("Tools/DefineCustomTables").Text)
            ' The hidden control that hands the metadata manager to code holding only the main window.
            Assert.Same(s.MetadataManager, s.App.Controls.Find("WelvoViaDesigner", True).Single.Tag)
            Assert.True(DialogDriver.WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType.Name = "WelcomeWindow" AndAlso f.Visible)))
        End Using
    End Sub

    <Fact>
    Public Sub AStandardUserGetsNoDesignMenus()
        Using s As New DesignerSession
            s.LogOn("Sam", "standard", "Standard")
            Assert.NotNull(s.MenuItem("Tools/WelvoVia DesignerManager"))
            Assert.Null(s.MenuItem("Tools/DefineCustomTables"))
            Assert.False(Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType.Name = "WelcomeWindow"))
        End Using
    End Sub

    <Fact>
    Public Sub LogonLoadsTheMetadataFileAndAddsTheNavBarGroup()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' The Designer's own calls make a custom table (a real table in the database) and
            ' write the metadata file, in which the table shows a list view.
            Dim mm As Object = s.MetadataManager
            Dim table As Object = Nothing
            s.Run(Sub()
                      table = mm.CTM.CreateNewTable("Vehicles", "Vehicles", ParentEntity.Contact)
                      table.ShowListView = True
                      mm.Save(mm.MetadataFile, "test")
                  End Sub)
            Assert.Empty(s.Errors)
            Assert.NotNull(table)
            Dim metadataFile As String = CStr(mm.MetadataFile)
            Assert.Equal(Path.Combine(s.Folder, "Demo-database files", "Layouts", "Metadata.draravan.xml"), metadataFile.Replace("\", "/"))
            Assert.Contains("ShowListViewInMenu=""True""", File.ReadAllText(metadataFile.Replace("\", "/")))
            s.LogOff()
            ' A stray U+0001 (not allowed in XML) is stripped before the file is parsed.
            File.WriteAllText(metadataFile.Replace("\", "/"), File.ReadAllText(metadataFile.Replace("\", "/")).Replace("<Table ", ChrW(1) & "<Table "))

            s.LogOn("Admin", "admin", "Standard")
            Assert.Empty(s.Errors)
            Dim loaded As Object = s.MetadataManager.CTM.CustomTable("Vehicles")
            Assert.True(CBool(loaded.ShowListView))
            Assert.True(DialogDriver.WaitFor(Function() s.App.NavBar.Groups.Any(Function(g) g.Key = "Vehicles")))
            Dim group = s.App.NavBar.Groups.First(Function(g) g.Key = "Vehicles")
            Assert.Equal("Vehicles", group.Container.Name)
        End Using
    End Sub

    <Fact>
    Public Sub LogoffSavesThePersonalSettingsAndRemovesTheMenus()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Assert.NotNull(s.MenuItem("Tools/DefineCustomTables"))
            Assert.Empty(s.PersonalFiles)
            s.LogOff()
            Assert.Single(s.PersonalFiles)
            Assert.Contains("<PersonalSettings ShowWelcomeScreen=""True""", File.ReadAllText(s.PersonalFiles(0)))
            For Each menu As String In {"Tools/WelvoVia DesignerManager", "Tools/DefineCustomTables", "File/DesignerMigrate", "Write/WelvoViaDesigner"}
                Assert.True(s.MenuItem(menu) Is Nothing, menu)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnloadingThePluginAfterLogoffDetachesItsLogonHandler()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            s.LogOff()
            s.Plugin.OnUnLoad()
            ' Once unloaded, a logon no longer starts the Designer.
            s.LogOn("Admin", "admin")
            Assert.False(s.DialogShown)
            Assert.Null(s.MetadataManager)
        End Using
    End Sub

End Class
