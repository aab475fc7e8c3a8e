<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="default.aspx.vb" Inherits="_Default" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body>
<form id="form1" runat="server">
<%-- Not ID "ScriptManager": Mono's page compiler finds that name twice (the page's WithEvents
     property and System.Web.UI.Page's own internal property) and stops. --%>
<asp:ScriptManager ID="PageScriptManager" runat="server" />
<asp:PlaceHolder ID="phGrid" runat="server" />
</form>
</body>
</html>
