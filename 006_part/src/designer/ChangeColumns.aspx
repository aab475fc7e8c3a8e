<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="BaseDialog.Master" CodeBehind="ChangeColumns.aspx.vb" Inherits="ChangeColumns" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<table><tr>
<td><asp:ListBox ID="lstAllFields" runat="server" Rows="10" /></td>
<td><asp:Button ID="btnMoveRight" runat="server" Text="&gt;" /><br /><asp:Button ID="btnMoveLeft" runat="server" Text="&lt;" /></td>
<td><asp:ListBox ID="lstSelectedFields" runat="server" Rows="10" /></td>
<td><asp:Button ID="btnMoveUp" runat="server" Text="Up" /><br /><asp:Button ID="btnMoveDown" runat="server" Text="Down" /></td>
</tr></table>
<asp:Button ID="btnOK" runat="server" Text="OK" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
</asp:Content>
