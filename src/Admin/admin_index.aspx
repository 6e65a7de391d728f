<%@ Page Language="vb" AutoEventWireup="false" Codebehind="admin_index.aspx.vb" Inherits="_mirerix.admin_index" %>
<html>
<head><title>后台管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>后台管理</h1>
<ul>
<li><a href="AddGoodsClass.aspx">商品小类管理</a></li>
<li><a href="addFriends.aspx">添加友情链接</a></li>
<li><a href="ManageFriend.aspx">友情链接管理</a></li>
<li><a href="ManageTradeGuideInfo.aspx">交易指南管理</a></li>
<li><a href="ManageBuyInfo.aspx">求购信息管理</a></li>
<li><a href="ManageSellInfo.aspx">出售信息管理</a></li>
<li><a href="ManageUsers.aspx">会员管理</a></li>
<li><a href="ManageGongGao.aspx">公告管理</a></li>
<li><a href="ManageCopyRight.aspx">版权信息管理</a></li>
</ul>
<asp:Button id="LogoutBtn" runat="server" Text="退出" OnClick="LogoutBtn_Click" />
<p><a href="../Second_index.aspx">返回首页</a></p>
</form>
</body>
</html>
