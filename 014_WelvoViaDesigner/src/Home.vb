' Home panel of the designer: it shows the title, the version and the welcome-screen preference,
' and turns each link click into an action. Help opens an online page chosen by the user's
' administrator status, or a local PDF when no network is available. Other links import a schema
' under a database lock, open the export dialog or welcome window, raise a navigation action
' through the base panel, or save personal settings as the default.
Imports Infragistics.Win.UltraWinGrid

Public Class Home
    Inherits BaseEntityManagerPanel

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        lblTitle.Text = "WelvoVia Designer"
        lblVersion.Text = "v" & Globals.Version
        ' If the stored value differs from the checkbox's initial state, this raises
        ' CheckedChanged, which writes the same value back to Globals.
        chkShowWelcomeScreen.Checked = Globals.ShowWelcomeScreen
    End Sub


    Private Sub lnkHelpFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHelpFile.LinkClicked
        ' IsAvailable only reports a network connection, not whether the help site responds; with
        ' no network the local PDF is opened instead.
        If My.Computer.Network.IsAvailable Then
            If MetadataManager.IsUserAdministrator Then
                System.Diagnostics.Process.Start("http://www.vendor.example/products/designer/help/")
            Else
                System.Diagnostics.Process.Start("http://www.vendor.example/products/designer/help/User_Functions.htm")
            End If
        Else
            Try
                System.Diagnostics.Process.Start(Globals.ProgramFilesFolder & "\DesignerHelp.pdf")
            Catch ex As System.ComponentModel.Win32Exception
                ' A Win32Exception from Process.Start is reported as a missing file; any other
                ' failure gets the message about the PDF reader.
                MsgBox("Unable to find file 'DesignerHelp.pdf'")
            Catch ex As Exception
                MsgBox("Unable to load the help file.  The help file is in PDF format.  If you do not have Adobe Acrobat Reader installed, please install it and try again")
            End Try
        End If
    End Sub

    Private Sub lnkGettingStarted_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGettingStarted.LinkClicked
        ' The database is locked for schema management for the whole template import, and unlocked
        ' once ImportSchema ends, whether or not it succeeds.
        MetadataManager.ActFwk.Database.LockDatabase(Act.Framework.DatabaseLockReason.SchemaManagement)
        ' The Try starts after LockDatabase, so if locking itself throws, UnlockDatabase is not
        ' called.
        Try
            Dim UIHelper As New UIHelper(MetadataManager)
            UIHelper.ImportSchema()
        Finally
            MetadataManager.ActFwk.Database.UnlockDatabase()
        End Try
    End Sub

    Private Sub lnkExportSchema_LinkClicked(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkExportSchema.LinkClicked
        Dim frmExport As New ExportSchema(MetadataManager)
        ' ShowDialog is modal and owned by this panel, so the handler waits here until the export
        ' form closes.
        frmExport.ShowDialog(Me)

    End Sub

    Private Sub lnkGoToTables_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGoToTables.LinkClicked
        ' Asks listeners of the base panel's action event to navigate to tables, passing "Tables"
        ' as the single argument.
        onActionOccured(Me, New BaseEntityManagerPanel.ActionOccuredEventArgs(BaseEntityManagerPanel.ActionOccuredEventArgs.Actions.GoToTable, New String() {"Tables"}))
    End Sub

    Private Sub chkShowWelcomeScreen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowWelcomeScreen.CheckedChanged
        Globals.ShowWelcomeScreen = chkShowWelcomeScreen.Checked
    End Sub

    Private Sub lnkOpenWelcomeScreen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpenWelcomeScreen.LinkClicked
        Dim fWelcome As New WelcomeWindow(MetadataManager)
        ' Show is modeless and owned by the host UI window, so the handler returns at once while
        ' the welcome window stays above its owner.
        fWelcome.Show(MetadataManager.ActUI)
    End Sub

    Private Sub lnkSaveDefaultPersonalSettings_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaveDefaultPersonalSettings.LinkClicked
        Try
            ' Only the success message follows, because it is skipped if the save throws.
            MetadataManager.SavePersonalSettingsAsDefault()
            MsgBox("Your settings have now been set as the default.  Users can use these default settings by erasing their current settings.  They can do this by going to Tools->WelvoVia Designer - Manager.  If they are not taken to the about screen, have them click on the About button.  They should then click on the link to Erase Personal Settings and then restart ACT!.", MsgBoxStyle.Information, "Complete")
        Catch ex As Exception
            ' On failure the error is logged and the user is told the save failed.
            Log.WriteToLog("Unable to save personal settings as default.", ex, Log.DiagnosticLevel.ErrorLog)
            MsgBox("Unable to save personal settings as default.", MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub
End Class
