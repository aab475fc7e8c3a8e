' Master page for dialogs; content pages can recolour its body.
Imports ACT
Imports Infragistics.WebUI.UltraWebGrid
Imports Act.Framework.CustomEntities
Imports Act.Shared.Collections
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class BaseDialog
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub SetphMainBackColor(bgColor As System.Drawing.Color)
        ' ToHtml yields a CSS colour string, set as an inline style on the body control.
        Me.body.Style.Add("background-color", System.Drawing.ColorTranslator.ToHtml(bgColor))
    End Sub

End Class
