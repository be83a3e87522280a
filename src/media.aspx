<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="media.aspx.vb" Inherits="Dallenor.media" %>
<%@ Register TagPrefix="uc" TagName="topbar" Src="inc_topbar.ascx" %>
<%@ Register TagPrefix="uc" TagName="copyright" Src="inc_copyright.ascx" %>
<html>
<head><title>New Discussion</title></head>
<body>
<form id="form1" runat="server">
<uc:topbar runat="server" />
<asp:ValidationSummary ID="Vsum" runat="server" />
<asp:Label ID="LblMsg" runat="server" Visible="False" />
<table>
<tr><td>Name</td><td><asp:TextBox ID="TxtName" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TxtName" ErrorMessage="Enter your name">*</asp:RequiredFieldValidator></td></tr>
<tr><td>E-mail</td><td><asp:TextBox ID="TxtEmail" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TxtEmail" ErrorMessage="Enter your e-mail" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TxtEmail" ErrorMessage="Enter a valid e-mail" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td>Location</td><td><asp:TextBox ID="TxtLocation" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TxtLocation" ErrorMessage="Enter your location">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Title</td><td><asp:TextBox ID="TxtThreadTitle" runat="server" />
<asp:RequiredFieldValidator ID="RfvTitle" runat="server" ControlToValidate="TxtThreadTitle" ErrorMessage="Enter a title">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="TxtThreadDesc" runat="server" TextMode="MultiLine" Rows="6" Columns="40" />
<asp:RequiredFieldValidator ID="RfvDesc" runat="server" ControlToValidate="TxtThreadDesc" ErrorMessage="Enter a description">*</asp:RequiredFieldValidator>
<asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TxtThreadDesc" Display="None" /></td></tr>
</table>
<asp:Button ID="BtnPostMsg" runat="server" Text="Post" />
<asp:Button ID="Button1" runat="server" Text="Cancel" CausesValidation="False" />
<uc:copyright runat="server" />
</form>
</body>
</html>
