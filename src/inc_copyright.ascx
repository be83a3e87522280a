<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="inc_copyright.ascx.vb" Inherits="Dallenor.inc_copyright" %>
<hr />
<div>Copyright &copy; Dallenor. All rights reserved.</div>
