<%@ Page Language="vb" AutoEventWireup="false" Codebehind="WebForm2.aspx.vb" Inherits="_mirerix.WebForm2" %>
<html>
<head><title>测试页二</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>测试页二</h1>
<asp:Image id="Image1" runat="server" AlternateText="图片" />
<asp:DataList id="DataList1" runat="server"><ItemTemplate></ItemTemplate></asp:DataList>
</form>
</body>
</html>
