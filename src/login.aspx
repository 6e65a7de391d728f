<%@ Page Language="vb" AutoEventWireup="false" Codebehind="login.aspx.vb" Inherits="_mirerix.login" %>
<%@ Register TagPrefix="uc1" TagName="userLogin" Src="userLogin.ascx" %>
<html>
<head><title>会员登录</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>会员登录</h1>
<uc1:userLogin id="UserLogin1" runat="server" />
</form>
</body>
</html>
