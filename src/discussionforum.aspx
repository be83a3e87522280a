<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="discussionforum.aspx.vb" Inherits="Dallenor.discussionforum" %>
<%@ Register TagPrefix="uc" TagName="topbar" Src="inc_topbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="copyright" Src="inc_copyright.ascx" %>
<html>
<head><title>Discussion Forum</title></head>
<body>
<form id="form1" runat="server">
<uc:topbar runat="server" />
<p><asp:Label ID="LblMsg" runat="server" /></p>
<asp:DataGrid ID="DGforum" runat="server" AutoGenerateColumns="True" CellPadding="4" />
<asp:DataGrid ID="dgThreads" runat="server" />
<p><asp:Label ID="lblmsg1" runat="server" Visible="False" /></p>
<asp:Button ID="btnNew" runat="server" Text="New Discussion" />
<uc:copyright runat="server" />
</form>
</body>
</html>
