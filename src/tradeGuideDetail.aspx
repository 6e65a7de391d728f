<%@ Page Language="vb" AutoEventWireup="false" Codebehind="tradeGuideDetail.aspx.vb" Inherits="_mirerix.tradeGuideDetail" %>
<html>
<head><title>交易指南详情</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>交易指南详情</h1>
</form>
</body>
</html>
