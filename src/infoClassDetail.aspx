<%@ Page Language="vb" AutoEventWireup="false" Codebehind="infoClassDetail.aspx.vb" Inherits="_mirerix.infoClassDetail" %>
<html>
<head><title>信息分类详情</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>信息分类详情</h1>
</form>
</body>
</html>
