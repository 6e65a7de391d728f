<%@ Page Language="vb" AutoEventWireup="false" Codebehind="TradeGuideInfo.aspx.vb" Inherits="_mirerix.TradeGuideInfo" %>
<html>
<head><title>发布交易指南</title></head>
<body>
<form id="Form1" method="post" runat="server">
<h1>发布交易指南</h1>
标题：<asp:TextBox id="infoTitle" runat="server" /><br />
作者：<asp:TextBox id="AuthorName" runat="server" /><br />
<asp:CheckBoxList id="IsQuoteCheck" runat="server" AutoPostBack="True">
<asp:ListItem Value="0">引用</asp:ListItem>
</asp:CheckBoxList>
<asp:Panel id="QuotePanel" runat="server">来源网站：<asp:TextBox id="webSiteTxtBox" runat="server" /></asp:Panel>
内容：<asp:TextBox id="guideInfoContent" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /><br />
<asp:Button id="subMitBtn" runat="server" Text="发布" />
<p><a href="Second_index.aspx">返回首页</a></p>
</form>
</body>
</html>
