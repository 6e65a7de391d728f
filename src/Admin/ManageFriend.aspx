<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageFriend.aspx.vb" Inherits="_mirerix.ManageFriend" %>
<html>
<head><title>友情链接管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>友情链接管理</h1>
<asp:DataGrid id="FriendsDgird" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="friendLinkId" HeaderText="编号" ReadOnly="True" />
<asp:BoundColumn DataField="friendLinkName" HeaderText="网站名称" />
<asp:BoundColumn DataField="friendWebSite" HeaderText="网站地址" />
<asp:BoundColumn DataField="webDescription" HeaderText="网站说明" />
<asp:EditCommandColumn EditText="编辑" UpdateText="更新" CancelText="取消" />
</Columns>
</asp:DataGrid>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
