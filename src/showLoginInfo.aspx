<%@ Page Language="vb" AutoEventWireup="false" Codebehind="showLoginInfo.aspx.vb" Inherits="_mirerix.showLoginInfo" %>
<html>
<head><title>登录信息</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>登录信息</h1>
</form>
</body>
</html>
