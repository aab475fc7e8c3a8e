<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="DeleteRecord.aspx.vb" Inherits="Designer_DeleteRecord" %>
<html>
<head runat="server"><title>Delete Record</title></head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="PageScriptManager" runat="server" />
<p>Delete this record?</p>
<asp:Button ID="btnYes" runat="server" Text="Yes" />
<asp:Button ID="btnNo" runat="server" Text="No" />
</form>
</body>
</html>
