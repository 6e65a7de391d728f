<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ManageBuyInfo.aspx.vb" Inherits="_mirerix.ManageBuyInfo" %>
<html>
<head><title>求购信息管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>求购信息管理</h1>
<asp:DataGrid id="BuyInfoDgrid" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="ProductId" HeaderText="编号" />
<asp:BoundColumn DataField="tradeStyle" HeaderText="类型" />
<asp:BoundColumn DataField="productName" HeaderText="商品名称" />
<asp:BoundColumn DataField="unitPrice" HeaderText="单价" />
<asp:BoundColumn DataField="tradeNum" HeaderText="数量" />
<asp:BoundColumn DataField="oldRank" HeaderText="新旧程度" />
<asp:BoundColumn DataField="linkMan" HeaderText="联系人" />
<asp:ButtonColumn Text="修改" CommandName="update" />
<asp:TemplateColumn HeaderText="删除"><ItemTemplate>[<asp:LinkButton runat="server" CommandName="Delete" Text="删除" />]</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
