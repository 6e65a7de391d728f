<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageTradeGuideInfo.aspx.vb" Inherits="_mirerix.ManageTradeGuideInfo" %>
<html>
<head><title>交易指南管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>交易指南管理</h1>
<asp:DataGrid id="TradeGuideDgrid" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="infoGuideId" HeaderText="编号" />
<asp:BoundColumn DataField="title" HeaderText="标题" />
<asp:BoundColumn DataField="authorName" HeaderText="作者" />
<asp:BoundColumn DataField="quoteSite" HeaderText="来源" />
<asp:BoundColumn DataField="publishDate" HeaderText="发布时间" />
</Columns>
</asp:DataGrid>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
