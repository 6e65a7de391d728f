<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageUsers.aspx.vb" Inherits="_mirerix.ManageUsers" %>
<html>
<head><title>会员管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>会员管理</h1>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
