<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="Grid.ascx.vb" Inherits="Designer_Grid" %>
<%@ Register Assembly="Infragistics.WebUI.UltraWebGrid" Namespace="Infragistics.WebUI.UltraWebGrid" TagPrefix="igtbl" %>
<div id="Main" runat="server">
<asp:UpdatePanel ID="UpdatePanel" runat="server"><ContentTemplate>
<asp:ImageButton ID="imgAdd" runat="server" AlternateText="Add" />
<asp:ImageButton ID="imgDelete" runat="server" AlternateText="Delete" />
<asp:ImageButton ID="imgChangeColumns" runat="server" AlternateText="Columns" />
<asp:Panel ID="Filter" runat="server">
<asp:TextBox ID="txtSearchText" runat="server" />
<asp:ImageButton ID="btnSearch" runat="server" AlternateText="Search" ImageUrl="img/search.png" />
</asp:Panel>
<asp:Label ID="lblSearchEmpty" runat="server" Visible="false" Text="Enter a search" />
<igtbl:UltraWebGrid ID="grdData" runat="server" PageSize="20" />
</ContentTemplate></asp:UpdatePanel>
</div>
