<%@ Page Language="vb" AutoEventWireup="false" Codebehind="getCode.aspx.vb" Inherits="_mirerix.getCode" %>
<html>
<head><title>验证码</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>验证码</h1>
</form>
</body>
</html>
