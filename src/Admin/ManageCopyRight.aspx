<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageCopyRight.aspx.vb" Inherits="_mirerix.ManageCopyRight" %>
<html>
<head><title>版权信息管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>版权信息管理</h1>
版权所有：<asp:TextBox id="TextBox1" runat="server" /><br />
联系方式：<asp:TextBox id="TextBox2" runat="server" /><br />
<asp:Button id="Submit" runat="server" Text="提交" />
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
