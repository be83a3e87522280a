<%@ Application Language="vb" CodeBehind="Global.asax.vb" Inherits="Dallenor.Global" %>
