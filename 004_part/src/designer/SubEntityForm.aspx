<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="SubEntityForm.aspx.vb" Inherits="Designer_SubEntityForm" %>
<html>
<head id="Head1" runat="server"><title></title></head>
<body id="body" runat="server">
<form id="form1" runat="server">
<%-- Not ID "ScriptManager": Mono's page compiler finds that name twice (the page's WithEvents
     property and System.Web.UI.Page's own internal property) and stops. --%>
<asp:ScriptManager ID="PageScriptManager" runat="server" />
<asp:Label ID="HeaderText" runat="server" />
<div id="lblMessage" runat="server" visible="false"></div>
<asp:PlaceHolder ID="phTable" runat="server" />
<asp:PlaceHolder ID="phFooter" runat="server" />
</form>
</body>
</html>
