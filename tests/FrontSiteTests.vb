' The front site over HTTP, as a browser uses the site.
Public Class FrontSiteTests
    Private ReadOnly web As New Browser
    Private ReadOnly db As New EduRes

    Private Function Search(ByVal name As String, ByVal bigClassId As String) As String
        ' Each search starts from a freshly opened home page, and the result is the page the post
        ' finally lands on.
        Return web.Post("Second_index.aspx", web.Open("Second_index.aspx"), "productNametxtBox", name, "bigClassList", bigClassId, "InfoSearchBtn", "搜索")
    End Function

    <Fact>
    Public Sub HomeListsBigClasses()
        Dim home As String = web.Open("Second_index.aspx")
        Assert.Contains(">电脑数码</option>", home)
        Assert.Contains(">图书音像</option>", home)
    End Sub

    <Fact>
    Public Sub SearchFindsProductOfChosenBigClassOnly()
        ' The name holds '+' and a space, so the search below has to find such a name as typed.
        Dim name As String = DatabaseTests.Unique("C++ ")
        web.Publish("publishGoodsInfo.aspx", name)
        Dim found As String = Search(name, "1")
        Assert.Contains("secondInfoList.aspx", web.LastUrl)
        Assert.Contains("<b>" & name & "</b>", found)
        ' The same name searched under big class 2 must not show the product published through the
        ' goods page.
        Assert.DoesNotContain("<b>" & name & "</b>", Search(name, "2"))
    End Sub

    <Fact>
    Public Sub PageLinkShowsTheRest()
        Dim name As String = DatabaseTests.Unique("page")
        ' Eleven products against the 10 rows shown on the first page leave exactly 1 row for page
        ' 2.
        For i As Integer = 1 To 11
            web.Publish("publishGoodsInfo.aspx", name)
        Next
        Dim first As String = Search(name, "1")
        Assert.Contains("记录总数：<font color =blue><b>11</b>", first)
        Assert.Equal(10, CountOf(first, "<b>" & name & "</b>"))
        ' Posts back to the search result's own path with the pager as event target and "2" as
        ' argument, as the pager's page-2 link would.
        Dim second As String = web.Post(web.LastUrl.Substring(Browser.Url.Length), first, "__EVENTTARGET", "pager", "__EVENTARGUMENT", "2")
        Assert.Equal(1, CountOf(second, "<b>" & name & "</b>"))
        Assert.Contains("当前页：<font color=red><b>2</b>", second)
    End Sub

    Private Shared Function CountOf(ByVal html As String, ByVal text As String) As Integer
        ' Removing every occurrence and dividing the lost length by the text's length counts the
        ' occurrences: 3 copies of a 5-character text shorten the page by 15, giving 3.
        Return (html.Length - html.Replace(text, "").Length) \ text.Length
    End Function

    <Fact>
    Public Sub RegisterStoresMemberAndRefusesTakenName()
        Dim name As String = DatabaseTests.Unique("reg")
        Dim fields As String() = {"UserNameTxt", name, "UserPswTxtBox", "pw", "PswAgainTxtBox", "pw", "EmailTxtBox", "a@b.c", "QQTxtBox", "1", "regBtn", "注册"}
        Assert.Contains("恭喜您", web.Post("register.aspx", web.Open("register.aspx"), fields))
        ' Posting the very same fields a second time must be refused, because the name is taken.
        Assert.Contains("对不起，没有添加成功", web.Post("register.aspx", web.Open("register.aspx"), fields))
        ' The site stores the hashpassword form of the password, so the direct login here passes
        ' that form, not "pw" itself.
        Assert.True(db.Login("SH_loginUser", name, db.hashpassword("pw")) > 0)
    End Sub

    ' Registers a new member through the site and logs in with the login box; gives the page it lands on.
    Private Function LogIn(ByVal name As String) As String
        web.Post("register.aspx", web.Open("register.aspx"), "UserNameTxt", name, "UserPswTxtBox", "pw", "regBtn", "注册")
        ' A wrong password must first give the not-a-member alert and leave UserLogin1_Panel2 out
        ' of the page.
        Dim wrong As String = web.Post("login.aspx", web.Open("login.aspx"), "UserLogin1$TxtUserName", name, "UserLogin1$TxtUserPassword", "bad", "UserLogin1$loginBtn", "登录")
        Assert.Contains("alert('你还没有成为我们的会员", wrong)
        Assert.DoesNotContain("UserLogin1_Panel2", wrong)
        Return web.Post("login.aspx", web.Open("login.aspx"), "UserLogin1$TxtUserName", name, "UserLogin1$TxtUserPassword", "pw", "UserLogin1$loginBtn", "登录")
    End Function

    <Fact>
    Public Sub LoginShowsNameAndLogoutHidesIt()
        Dim name As String = DatabaseTests.Unique("login")
        Dim home As String = LogIn(name)
        Assert.EndsWith("Second_index.aspx", web.LastUrl)
        Assert.Contains("<span id=""UserLogin1_Label1"">" & name & "</span>", home)
        Dim loggedOut As String = web.Post("Second_index.aspx", home, "__EVENTTARGET", "UserLogin1$logoutBtn")
        Assert.Contains("UserLogin1_Panel1", loggedOut)
        ' Reopening home still shows the login panel, so the logout holds beyond its own postback.
        Assert.Contains("UserLogin1_Panel1", web.Open("Second_index.aspx"))
    End Sub

    <Fact>
    Public Sub LoginBoxLeadsToRegisterAndBackEnd()
        web.Post("Second_index.aspx", web.Open("Second_index.aspx"), "UserLogin1$registBtn", "注册")
        Assert.EndsWith("/mireRix/register.aspx", web.LastUrl)
        ' A member just registered through LogIn reaches the back-end index through the box's
        ' manage link.
        web.Post("Second_index.aspx", LogIn(DatabaseTests.Unique("admin")), "__EVENTTARGET", "UserLogin1$ManageLinkBtn")
        Assert.EndsWith("/mireRix/Admin/admin_index.aspx", web.LastUrl)
    End Sub

    <Fact>
    Public Sub PublishBuyInfoStoresRowWithAndWithoutPicture()
        Dim name As String = DatabaseTests.Unique("求购")
        Assert.Contains("上传成功", web.Publish("publishBuyInfo.aspx", name, "photo.jpeg"))
        Dim photo As String = Browser.Product("求购", name)("photo").ToString()
        Assert.EndsWith(".jpeg", photo)
        ' The picture is then served from Photos under its stored name and must be 3 bytes long.
        Assert.Equal(3, web.Open("Photos/" & photo).Length)
        Dim other As String = name & "b"
        ' Without a picture the page warns about the allowed extensions, yet the row is still
        ' stored, with a NULL photo.
        Assert.Contains("只能上传扩展名为", web.Publish("publishBuyInfo.aspx", other))
        Assert.True(IsDBNull(Browser.Product("求购", other)("photo")))
    End Sub

    <Fact>
    Public Sub PublishGoodsInfoStoresRowWithTradeMode()
        Dim name As String = DatabaseTests.Unique("出售")
        Assert.Contains("confirm('添加成功", web.Publish("publishGoodsInfo.aspx", name, "photo.gif"))
        Dim row As DataRow = Browser.Product("出售", name)
        Assert.Equal("邮寄", row("tradeMode"))
        Assert.EndsWith(".gif", row("photo").ToString())
    End Sub

    <Fact>
    Public Sub TradeGuideStoresOriginalOrQuotedSource()
        Dim title As String = DatabaseTests.Unique("指南")
        Dim form As String = web.Open("TradeGuideInfo.aspx")
        web.Post("TradeGuideInfo.aspx", form, "infoTitle", title, "AuthorName", "李四", "guideInfoContent", "内容", "subMitBtn", "发布")
        ' Ticking the quote box posts back and must add the web site text box; the quoted guide is
        ' then posted from that page.
        Dim quoted As String = web.Post("TradeGuideInfo.aspx", form, "IsQuoteCheck$0", "0", "__EVENTTARGET", "IsQuoteCheck$0")
        Assert.Contains("webSiteTxtBox", quoted)
        web.Post("TradeGuideInfo.aspx", quoted, "IsQuoteCheck$0", "0", "infoTitle", title & "q", "AuthorName", "李四", "webSiteTxtBox", "example.org", "guideInfoContent", "内容", "subMitBtn", "发布")
        Dim guides As DataTable = db.DS("SH_selectGuideInfo").Tables(0)
        ' An unquoted guide stores 原创 as its source and a quoted one the site typed; the titles
        ' come from Unique and hold no quote mark that would break the Select filter.
        Assert.Equal("原创", guides.Select("title = '" & title & "'").Single()("quoteSite"))
        Assert.Equal("example.org", guides.Select("title = '" & title & "q'").Single()("quoteSite"))
    End Sub
End Class
