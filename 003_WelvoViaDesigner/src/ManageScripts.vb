''' <summary>
''' Shows the scripts bound to the ACT trigger event in a grid and lets the user open, create,
''' delete and lock them. Loading binds the grid to the ScriptManager's ACT script list, and every
''' editing path opens a ScriptEditor modally, then disposes it. Opening an existing script or the
''' global script requires the Scripting feature; otherwise the user gets the feature-not-available
''' notice. A new script is given the ACT trigger and added to the ScriptManager before its editor
''' opens. Deletion removes each selected script and then rebinds the grid.
''' </summary>
Public Class ManageScripts
    Inherits BaseEntityManagerPanel

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    Public Sub UpdateScripts()

    End Sub

    Private Sub ManageScripts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        grdScripts.DataSource = MetadataManager.ScriptManager.Scripts(Scripting.ScriptManager.Events.ACT)
    End Sub

    Private Sub grdScripts_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles grdScripts.DoubleClickRow
        If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
            If grdScripts.Selected.Rows.Count > 0 Then
                ' Only unlocked scripts open; the row's object is cast to both ILockableItem and
                ' Script, so it must implement both.
                If CType(grdScripts.Selected.Rows(0).ListObject, ILockableItem).IsLocked = False Then
                    Dim editor As New ScriptEditor(MetadataManager)
                    editor.Script = CType(grdScripts.Selected.Rows(0).ListObject, Scripting.Script)
                    editor.ShowDialog(Me)
                    ' ShowDialog does not dispose a form, so the editor is disposed explicitly
                    ' once it closes.
                    editor.Dispose()
                End If
            End If
        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub

    Private Sub grdScripts_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lnkGlobalScript_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGlobalScript.LinkClicked
        If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
            Dim editor As New ScriptEditor(MetadataManager)
            ' This is the single ACT script from Script, not an entry from the Scripts list shown
            ' in the grid.
            editor.Script = MetadataManager.ScriptManager.Script(Scripting.ScriptManager.Events.ACT)
            editor.ShowDialog(Me)
            editor.Dispose()
        Else
            Globals.FeatureNotAvailable()
        End If

    End Sub

    Private Sub lnkAddGlobalScript_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddGlobalScript.LinkClicked
        Dim name As String = InputBox("What is the name of the new script?")
        ' InputBox returns an empty string on cancel, so cancelling and leaving the name blank
        ' both create nothing.
        If String.IsNullOrEmpty(name) = False Then
            Dim script As New Scripting.Script(MetadataManager)
            script.Name = name
            script.TriggerEvent = Scripting.ScriptManager.Events.ACT
            MetadataManager.ScriptManager.AddScript(script)

            Dim editor As New ScriptEditor(MetadataManager)
            editor.Script = script
            editor.ShowDialog(Me)
            editor.Dispose()
        End If

    End Sub

    Private Sub lnkDeleteScript_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeleteScript.LinkClicked
        If grdScripts.Selected.Rows.Count > 0 Then
            If MsgBox("Are you sure you want to delete the selected scripts?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each r As Infragistics.Win.UltraWinGrid.UltraGridRow In grdScripts.Selected.Rows
                    MetadataManager.ScriptManager.DeleteScript(CType(r.ListObject, Scripting.Script))
                Next
                ' Clearing the DataSource first makes the grid drop its old binding before the
                ' refreshed list is assigned.
                grdScripts.DataSource = Nothing
                grdScripts.DataSource = MetadataManager.ScriptManager.Scripts(Scripting.ScriptManager.Events.ACT)
            End If
        End If
    End Sub

    Private Sub lnkLockScript_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLockScript.LinkClicked
        If grdScripts.Selected.Rows.Count > 0 Then
            Dim lock As New LockItem
            ' Only the first selected row is locked, even when several rows are selected.
            lock.Item = CType(grdScripts.Selected.Rows(0).ListObject, ILockableItem)
            lock.ShowDialog()
            lock.Dispose()
        End If
    End Sub
End Class
