<%@ Page Language="vb" AutoEventWireup="false" Codebehind="register.aspx.vb" Inherits="_mirerix.register" %>
<html>
<head><title>会员注册</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>会员注册</h1>
用户名：<asp:TextBox id="UserNameTxt" runat="server" /><br />
密码：<asp:TextBox id="UserPswTxtBox" runat="server" TextMode="Password" /><br />
确认密码：<asp:TextBox id="PswAgainTxtBox" runat="server" TextMode="Password" /><br />
电子邮件：<asp:TextBox id="EmailTxtBox" runat="server" /><br />
QQ：<asp:TextBox id="QQTxtBox" runat="server" /><br />
<asp:Button id="regBtn" runat="server" Text="注册" />
<p><a href="Second_index.aspx">返回首页</a></p>
</form>
</body>
</html>
