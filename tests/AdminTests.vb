' The back end over HTTP, and AddBigClass in-process.
Public Class AdminTests
    Private ReadOnly web As New Browser
    Private ReadOnly db As New EduRes

    ''' <summary>
    ''' Publishes through the buy page when the trade style is "求购" and through the goods page for
    ''' any other style, then reads back the new row's ProductId by trade style and name.
    ''' </summary>
    Private Function Publish(ByVal tradeStyle As String, ByVal name As String) As Integer
        web.Publish(If(tradeStyle = "求购", "publishBuyInfo.aspx", "publishGoodsInfo.aspx"), name)
        Return CInt(Browser.Product(tradeStyle, name)("ProductId"))
    End Function

    <Fact>
    Public Sub IndexLinksBackEndAndLogsOut()
        Dim index As String = web.Open("Admin/admin_index.aspx")
        Assert.Contains("href=""ManageBuyInfo.aspx""", index)
        ' Posting the logout button from the index page must land on the front site's home page,
        ' shown by its heading and the final URL.
        Assert.Contains("<h1>二手交易市场</h1>", web.Post("Admin/admin_index.aspx", index, "LogoutBtn", "退出"))
        Assert.EndsWith("/mireRix/Second_index.aspx", web.LastUrl)
    End Sub

    <Fact>
    Public Sub SmallClassIsAddedRenamedAndDeleted()
        Dim name As String = DatabaseTests.Unique("小类")
        ' Big class "3" is picked in the list; the assert below expects that big class name, 图书音像,
        ' next to the id SmallClassID finds for the new name.
        Dim page As String = web.Post("Admin/AddGoodsClass.aspx", web.Open("Admin/AddGoodsClass.aspx"), "bigClassList", "3", "smallClassTxtBox", name, "addSmallClassBtn", "添加小类")
        Assert.Contains("<td>图书音像</td><td>" & New OtherOperation().SmallClassID(name, 3) & "</td><td>" & name & "</td>", page)
        ' Posting a link's target as __EVENTTARGET acts as clicking it; in the listed row the
        ' first link opens the row for editing.
        Dim editing As String = web.Post("Admin/AddGoodsClass.aspx", page, "__EVENTTARGET", Browser.Row(page, name, Browser.PostBacks)(0))
        ' While editing, the second link of the row cancels, so afterwards the row must hold no
        ' text box.
        Dim cancelled As String = web.Post("Admin/AddGoodsClass.aspx", editing, "__EVENTTARGET", Browser.Row(editing, name, Browser.PostBacks)(1))
        Assert.Empty(Browser.Row(cancelled, name, Browser.TextBoxes))
        editing = web.Post("Admin/AddGoodsClass.aspx", cancelled, "__EVENTTARGET", Browser.Row(cancelled, name, Browser.PostBacks)(0))
        ' In edit mode the first link saves, and the row's first text box carries the new name
        ' along with the postback.
        Dim renamed As String = web.Post("Admin/AddGoodsClass.aspx", editing, "__EVENTTARGET", Browser.Row(editing, name, Browser.PostBacks)(0),
            Browser.Row(editing, name, Browser.TextBoxes)(0), name & "新")
        Assert.Contains("<td>" & name & "新</td>", renamed)
        ' After the rename the second link of the row deletes it; SmallClassID then gives 0, as it
        ' does for any unknown name.
        Dim deleted As String = web.Post("Admin/AddGoodsClass.aspx", renamed, "__EVENTTARGET", Browser.Row(renamed, name & "新", Browser.PostBacks)(1))
        Assert.DoesNotContain("<td>" & name & "新</td>", deleted)
        Assert.Equal(0, New OtherOperation().SmallClassID(name & "新", 3))
    End Sub

    <Fact>
    Public Sub FriendLinkIsAddedListedAndEdited()
        Dim name As String = DatabaseTests.Unique("友情")
        ' Adding a friend link must answer with a confirm dialog that begins 添加成功.
        Assert.Contains("confirm('添加成功", web.Post("Admin/addFriends.aspx", web.Open("Admin/addFriends.aspx"), "webSiteName", name, "websiteAdress", "http://example.org", "description", "说明", "submit", "添加"))
        Dim list As String = web.Open("Admin/ManageFriend.aspx")
        Assert.Contains("<td>" & name & "</td><td>http://example.org</td><td>说明</td>", list)
        Dim editing As String = web.Post("Admin/ManageFriend.aspx", list, "__EVENTTARGET", Browser.Row(list, name, Browser.PostBacks)(0))
        Dim boxes As List(Of String) = Browser.Row(editing, name, Browser.TextBoxes)
        ' The row's text boxes come in the order name, address, description, matching the three
        ' columns checked below.
        Dim saved As String = web.Post("Admin/ManageFriend.aspx", editing, "__EVENTTARGET", Browser.Row(editing, name, Browser.PostBacks)(0),
            boxes(0), name & "改", boxes(1), "http://example.com", boxes(2), "新说明")
        Assert.Contains("<td>" & name & "改</td><td>http://example.com</td><td>新说明</td>", saved)
        Assert.Contains("<td>" & name & "改</td>", web.Open("Admin/ManageFriend.aspx"))
    End Sub

    <Fact>
    Public Sub TradeGuidesAreListed()
        Dim title As String = DatabaseTests.Unique("指南")
        ' The guide is published through the front site with no quote box ticked, so the back end
        ' lists its source as 原创.
        web.Post("TradeGuideInfo.aspx", web.Open("TradeGuideInfo.aspx"), "infoTitle", title, "AuthorName", "王五", "guideInfoContent", "内容", "subMitBtn", "发布")
        Assert.Contains("<td>" & title & "</td><td>王五</td><td>原创</td>", web.Open("Admin/ManageTradeGuideInfo.aspx"))
    End Sub

    <Fact>
    Public Sub BuyRequestOpensForChangeAndIsDeletedWhileSaleOfferStays()
        Dim name As String = DatabaseTests.Unique("buy")
        Dim id As Integer = Publish("求购", name)
        ' The sale offer's name only adds "s", so the asserts wrap names in td tags to tell the
        ' two rows apart.
        Publish("出售", name & "s")
        Dim list As String = web.Open("Admin/ManageBuyInfo.aspx")
        Assert.Contains("<td>" & name & "</td>", list)
        Assert.DoesNotContain("<td>" & name & "s</td>", list)
        Assert.Contains("<td>" & name & "s</td>", web.Open("Admin/ManageSellInfo.aspx"))
        Dim change As String = web.Post("Admin/ManageBuyInfo.aspx", list, "__EVENTTARGET", Browser.Row(list, name, Browser.PostBacks)(0))
        Assert.Contains("修改编号为 " & id & " 的求购信息", change)
        ' The delete is posted from the first list page, not from the change page, and must remove
        ' the buy request while the sale offer stays listed.
        Dim deleted As String = web.Post("Admin/ManageBuyInfo.aspx", list, "__EVENTTARGET", Browser.Row(list, name, Browser.PostBacks)(1))
        Assert.DoesNotContain("<td>" & name & "</td>", deleted)
        Assert.Contains("<td>" & name & "s</td>", web.Open("Admin/ManageSellInfo.aspx"))
    End Sub

    <Fact>
    Public Sub AddBigClassReturnsIdThatIsListed()
        Dim name As String = DatabaseTests.Unique("大类")
        Dim id As Integer = New OtherOperation().AddBigClass(name)
        ' Single throws unless exactly one listed row has the returned id, so the id must be new
        ' and unique.
        Assert.Equal(name, db.DS("SH_selectInfoBigClasses").Tables(0).Select("bigClassId = " & id).Single()("bigClassName"))
    End Sub
End Class
