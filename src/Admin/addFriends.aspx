<%@ Page Language="vb" AutoEventWireup="false" Codebehind="addFriends.aspx.vb" Inherits="_mirerix.addFriends" %>
<html>
<head><title>添加友情链接</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>添加友情链接</h1>
网站名称：<asp:TextBox id="webSiteName" runat="server" /><br />
网站地址：<asp:TextBox id="websiteAdress" runat="server" /><br />
网站说明：<asp:TextBox id="description" runat="server" TextMode="MultiLine" /><br />
<asp:Button id="submit" runat="server" Text="添加" />
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
