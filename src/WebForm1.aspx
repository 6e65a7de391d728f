<%@ Page Language="vb" AutoEventWireup="false" Codebehind="WebForm1.aspx.vb" Inherits="_mirerix.WebForm1" %>
<html>
<head><title>测试页一</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>测试页一</h1>
</form>
</body>
</html>
