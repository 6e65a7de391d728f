<%@ Page Language="vb" AutoEventWireup="false" Codebehind="secondInfoList.aspx.vb" Inherits="_mirerix.secondInfoList" %>
<%@ Register TagPrefix="webdiyer" Namespace="Wuqi.Webdiyer" Assembly="AspNetPager" %>
<html>
<head><title>搜索结果</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>搜索结果</h1>
<asp:DataList id="secondInfoDataList" runat="server">
<ItemTemplate>
<b><%# Eval("productName") %></b> 价格：<%# Eval("unitPrice") %> <%# Eval("tradeStyle") %>
地点：<%# Eval("provinceName") %> <%# Eval("cityName") %> 联系人：<%# Eval("linkMan") %> <%# Eval("linkPhone") %>
</ItemTemplate>
</asp:DataList>
<webdiyer:AspNetPager id="pager" runat="server" PageSize="10" />
<p><a href="Second_index.aspx">返回首页</a></p>
</form>
</body>
</html>
