' Confirmation dialog that deletes a set of custom-table records: Yes reads the table and record
' list from session, deletes each row, then closes the window; No just closes it.
Imports ACT
Imports Infragistics.WebUI.UltraWebGrid.Excel
Imports Infragistics.WebUI.UltraWebGrid
Imports Act.Web.Framework
Imports Act.Framework.CustomEntities
Imports System.Web.UI

Partial Public Class Designer_DeleteRecord
    Inherits System.Web.UI.Page

    Protected Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        ' The page that opens this dialog must first put both the table and the chosen records into
        ' session.
        Dim designs As DRARAVAN.CustomTable = CType(Session("DeleteTable"), DRARAVAN.CustomTable)
        Dim objInfo As List(Of Act.Framework.CustomEntities.CustomSubEntity)
        objInfo = CType(Session("DeleteRecord"), List(Of Act.Framework.CustomEntities.CustomSubEntity))
        Try
            ' Rows deleted before a failure stay deleted; the loop stops at the first exception.
            For Each Record As Act.Framework.CustomEntities.CustomSubEntity In objInfo
                designs.DeleteRow(Record)
            Next
        Catch Ex As Exception
            ' The error text is HTML-encoded before it is written, and the early return keeps the
            ' window open so the message stays visible.
            Me.Response.Write(Server.HtmlEncode("Error deleting record: " & Ex.ToString))
            Return
        End Try
        ' The window closes only after every DeleteRow succeeds.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Close", "<script language='javascript'> window.close();</script>", False)
    End Sub

    Protected Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Close", "<script language='javascript'> window.close();</script>", False)
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Focus starts on No so the default keyboard action declines the delete.
        btnNo.Focus()
    End Sub
End Class
