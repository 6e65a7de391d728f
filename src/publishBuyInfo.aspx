<%@ Page Language="vb" AutoEventWireup="false" Codebehind="publishBuyInfo.aspx.vb" Inherits="_mirerix.publishBuyInfo" %>
<html>
<head><title>发布求购信息</title></head>
<body>
<form id="Form1" method="post" enctype="multipart/form-data" runat="server">
<h1>发布求购信息</h1>
商品名称：<asp:TextBox id="productNameTxtBox" runat="server" /><br />
大类：<asp:DropDownList id="productBigClassList" runat="server" AutoPostBack="True" />
小类：<asp:DropDownList id="productSmallClassList" runat="server" /><br />
新旧程度：<asp:DropDownList id="productRankList" runat="server">
<asp:ListItem Selected="True">全新</asp:ListItem><asp:ListItem>九成新</asp:ListItem><asp:ListItem>七成新</asp:ListItem><asp:ListItem>五成新以下</asp:ListItem>
</asp:DropDownList><br />
单价：<asp:TextBox id="priceTxtBox" runat="server" /> 数量：<asp:TextBox id="NumTxtBox" runat="server" /><br />
有效天数：<asp:TextBox id="EffectDayTxtBox" runat="server" /><br />
图片：<input id="FileUp" type="file" runat="server" /> <asp:Label id="Label1" runat="server" /><br />
详细说明：<asp:TextBox id="productDetailTxtBox" runat="server" TextMode="MultiLine" /><br />
省份：<input type="text" name="shen" /> 城市：<input type="text" name="city" /><br />
仅限同城：<asp:RadioButtonList id="theSameCityRlist" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Selected="True">是</asp:ListItem><asp:ListItem>否</asp:ListItem>
</asp:RadioButtonList>
联系人：<asp:TextBox id="linkManTxtBox" runat="server" /> 电话：<asp:TextBox id="linkPhoneTxtBox" runat="server" /><br />
地址：<asp:TextBox id="linkAdressTxtBox" runat="server" /><br />
电子邮件：<asp:TextBox id="EmailTxtBox" runat="server" /> QQ：<asp:TextBox id="linkQQTxtBox" runat="server" /><br />
<asp:Button id="submitBtn" runat="server" Text="发布" />
<p><a href="Second_index.aspx">返回首页</a></p>
</form>
</body>
</html>
