<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="inc_topbar.ascx.vb" Inherits="Dallenor.inc_topbar" %>
<div><b>Dallenor Discussion Forum</b> | <a href="discussionforum.aspx">Discussions</a></div>
<hr />
