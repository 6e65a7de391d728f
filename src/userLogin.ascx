<%@ Control Language="vb" AutoEventWireup="false" Codebehind="userLogin.ascx.vb" Inherits="_mirerix.userLogin" %>
<asp:Panel id="Panel1" runat="server">
用户名：<asp:TextBox id="TxtUserName" runat="server" /><br />
密　码：<asp:TextBox id="TxtUserPassword" runat="server" TextMode="Password" /><br />
验证码：<asp:TextBox id="TextBox1" runat="server" Columns="4" /> <asp:Image id="Image1" runat="server" AlternateText="验证码" /><br />
<asp:CheckBox id="CheckRemember" runat="server" Text="记住我" /><br />
<asp:Button id="loginBtn" runat="server" Text="登录" /> <asp:Button id="registBtn" runat="server" Text="注册" />
</asp:Panel>
<asp:Panel id="Panel2" runat="server">
欢迎您，<asp:Label id="Label1" runat="server" /><br />
<asp:LinkButton id="logoutBtn" runat="server" Text="退出" /> <asp:LinkButton id="ManageLinkBtn" runat="server" Text="进入后台" />
</asp:Panel>
