<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageGongGao.aspx.vb" Inherits="_mirerix.ManageGongGao" %>
<html>
<head><title>公告管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>公告管理</h1>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
