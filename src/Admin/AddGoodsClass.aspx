<%@ Page Language="vb" AutoEventWireup="false" Codebehind="AddGoodsClass.aspx.vb" Inherits="_mirerix.AddGoodsClass" %>
<html>
<head><title>商品小类管理</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>商品小类管理</h1>
大类：<asp:DropDownList id="bigClassList" runat="server" />
小类名称：<asp:TextBox id="smallClassTxtBox" runat="server" />
<asp:Button id="addSmallClassBtn" runat="server" Text="添加小类" />
<asp:DataGrid id="productClassGrid" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="bigClassName" HeaderText="大类" ReadOnly="True" />
<asp:BoundColumn DataField="smallClassId" HeaderText="小类编号" ReadOnly="True" />
<asp:BoundColumn DataField="smallClassName" HeaderText="小类名称" />
<asp:EditCommandColumn EditText="编辑" UpdateText="更新" CancelText="取消" />
<asp:TemplateColumn HeaderText="删除"><ItemTemplate>[<asp:LinkButton runat="server" CommandName="Delete" Text="删除" />]</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
