<%@ Page Language="vb" AutoEventWireup="false" Codebehind="ChangeBuyInfo.aspx.vb" Inherits="_mirerix.ChangeBuyInfo" %>
<html>
<head><title>修改求购信息</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>修改求购信息</h1>
<p>修改编号为 <%= Server.HtmlEncode(Request.QueryString("ProductId")) %> 的求购信息</p>
<p><a href="admin_index.aspx">返回后台首页</a></p>
</form>
</body>
</html>
