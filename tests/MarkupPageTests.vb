Imports System.Net.Http

' The pages made of markup alone open with their heading.
Public Class MarkupPageTests
    ''' <summary>
    ''' Each InlineData row runs this test once, pairing a page path relative to Browser.Url with
    ''' the heading text it must show.
    ''' </summary>
    <Theory>
    <InlineData("getCode.aspx", "验证码")>
    <InlineData("infoClassDetail.aspx", "信息分类详情")>
    <InlineData("tradeGuideDetail.aspx", "交易指南详情")>
    <InlineData("showLoginInfo.aspx", "登录信息")>
    <InlineData("WebForm1.aspx", "测试页一")>
    <InlineData("WebForm2.aspx", "测试页二")>
    <InlineData("login.aspx", "会员登录")>
    <InlineData("Admin/ManageCopyRight.aspx", "版权信息管理")>
    <InlineData("Admin/ManageUsers.aspx", "会员管理")>
    <InlineData("Admin/ManageGongGao.aspx", "公告管理")>
    Public Sub PageOpensWithItsHeading(ByVal page As String, ByVal heading As String)
        Using client As New HttpClient
            ' A fresh HttpClient shares no cookies with any Browser instance, so each page is
            ' fetched without an earlier session; .Result blocks until the response arrives.
            Dim response = client.GetAsync(Browser.Url & page).Result
            Assert.Equal(200, CInt(response.StatusCode))
            ' The heading must appear exactly as an attribute-free h1 element, anywhere in the
            ' body.
            Assert.Contains("<h1>" & heading & "</h1>", response.Content.ReadAsStringAsync().Result)
        End Using
    End Sub
End Class
