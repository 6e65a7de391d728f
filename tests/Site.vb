Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

' A browser's part for the tests against the started site (the README's start command): it keeps
' cookies, and posts a page's form back with its hidden fields.
Public Class Browser
    Public Const Url As String = "http://127.0.0.1:8080/mireRix/"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public LastUrl As String

    Public Function Open(ByVal page As String) As String
        Return Read(client.GetAsync(Url & page).Result)
    End Function

    ' fields: name, value, name, value, ...
    Public Function Post(ByVal page As String, ByVal html As String, ByVal ParamArray fields As String()) As String
        Return Read(client.PostAsync(Url & page, New FormUrlEncodedContent(Values(html, fields))).Result)
    End Function

    ' Posts as multipart, with a file in the field FileUp.
    Public Function PostFile(ByVal page As String, ByVal html As String, ByVal fileName As String, ByVal ParamArray fields As String()) As String
        Dim content As New MultipartFormDataContent()
        For Each pair In Values(html, fields)
            content.Add(New StringContent(pair.Value), pair.Key)
        Next
        content.Add(New ByteArrayContent(New Byte() {1, 2, 3}), "FileUp", fileName)
        Return Read(client.PostAsync(Url & page, content).Result)
    End Function

    Private Shared Function Values(ByVal html As String, ByVal fields As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            result(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            result(fields(i)) = fields(i + 1)
        Next
        Return result
    End Function

    Private Function Read(ByVal response As HttpResponseMessage) As String
        LastUrl = response.RequestMessage.RequestUri.ToString()
        Assert.Equal(200, CInt(response.StatusCode))
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' Publishes one product through the page (publishBuyInfo or publishGoodsInfo) in the big class shown first.
    Public Function Publish(ByVal page As String, ByVal name As String, Optional ByVal fileName As String = "photo.txt") As String
        Dim form As String = Open(page)
        Return PostFile(page, form, fileName, "productNameTxtBox", name,
            "productBigClassList", Browser.Selected(form, "productBigClassList"),
            "productSmallClassList", Browser.Selected(form, "productSmallClassList"),
            "productRankList", "全新", "TradeModeList", "邮寄", "theSameCityRlist", "是",
            "priceTxtBox", "12.5", "NumTxtBox", "1", "EffectDayTxtBox", "30", "shen", "广东", "city", "广州",
            "linkManTxtBox", "张三", "linkPhoneTxtBox", "123", "linkAdressTxtBox", "中山路", "EmailTxtBox", "a@b.c",
            "linkQQTxtBox", "1", "productDetailTxtBox", "九成新", "submitBtn", "发布")
    End Function

    ' The row that SH_selectBuyInfo2 gives for the product of that trade style and name.
    Public Shared Function Product(ByVal tradeStyle As String, ByVal name As String) As DataRow
        Return New EduRes().DS(tradeStyle, "@tradeStyle", "SH_selectBuyInfo2").Tables(0).Select("productName = '" & name & "'").Single()
    End Function

    ' What pattern's first group finds in the grid row that shows text, in a cell or in a text box.
    Public Shared Function Row(ByVal html As String, ByVal text As String, ByVal pattern As String) As List(Of String)
        Dim tr As String = html.Split({"<tr"}, StringSplitOptions.None).First(Function(r) r.Contains("<td") AndAlso (r.Contains("<td>" & text & "</td>") OrElse r.Contains("value=""" & text & """")))
        Return Regex.Matches(tr, pattern).Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Public Const PostBacks As String = "__doPostBack\(&#39;([^&]+)&#39;"
    Public Const TextBoxes As String = "<input type=""text"" value=""[^""]*"" name=""([^""]+)"""

    ' The value of the option that a select shows as chosen.
    Public Shared Function Selected(ByVal html As String, ByVal name As String) As String
        Return Regex.Match(html, "name=""" & Regex.Escape(name) & """[^>]*>\s*<option (?:selected=""selected"" )?value=""([^""]*)""").Groups(1).Value
    End Function
End Class
