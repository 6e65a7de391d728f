<%@ Page Language="vb" AutoEventWireup="false" Codebehind="Second_index.aspx.vb" Inherits="_mirerix.Second_index" %>
<%@ Register TagPrefix="uc1" TagName="userLogin" Src="userLogin.ascx" %>
<html>
<head><title>二手交易市场</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>二手交易市场</h1>
<uc1:userLogin id="UserLogin1" runat="server" />
<p>
商品名称：<asp:TextBox id="productNametxtBox" runat="server" />
大类：<asp:DropDownList id="bigClassList" runat="server" />
<asp:Button id="InfoSearchBtn" runat="server" Text="搜索" />
</p>
<p>
<a href="register.aspx">会员注册</a> |
<a href="publishBuyInfo.aspx">发布求购信息</a> |
<a href="publishGoodsInfo.aspx">发布出售信息</a> |
<a href="TradeGuideInfo.aspx">发布交易指南</a>
</p>
</form>
</body>
</html>
