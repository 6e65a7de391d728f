' Lists products in a grid filtered by a trade-style value, and lets the user open a product for
' change or delete it. Binding happens only on the first request. ItemCommand maps a row index to
' its ProductId through DataKeys, and ItemDataBound adds a delete prompt and a hover highlight.
Imports System.Data
Imports System.Data.SqlClient
Public Class ManageBuyInfo
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents BuyInfoDgrid As System.Web.UI.WebControls.DataGrid

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If IsPostBack = False Then
            BindingBuyInfoDgrid()
        End If

    End Sub

    Sub BindingBuyInfoDgrid()
        Dim myDb As New EduRes
        Dim myDs As DataSet
        myDs = myDb.DS("求购", "@tradeStyle", "SH_selectBuyInfo2")
        BuyInfoDgrid.DataSource = myDs
        BuyInfoDgrid.DataKeyField = "ProductId"
        BuyInfoDgrid.DataBind()
        Session("BuyInfo") = myDs

    End Sub

    Private Sub BuyInfoDgrid_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles BuyInfoDgrid.ItemCommand

        If e.CommandName = "update" Then
            Dim productId As Integer
            productId = CInt(BuyInfoDgrid.DataKeys(e.Item.ItemIndex))
            ' Response.Redirect ends the response by default. The target page receives the id in
            ' the query string.
            Response.Redirect("changeBuyInfo.aspx?ProductId=" & productId.ToString)

        End If
        If e.CommandName = "Delete" Then
            Dim myDb As New EduRes
            ' Deletes the product by the row's key through SH_deleteProductInfo, then rebinds so
            ' the row disappears.
            myDb.Execute(BuyInfoDgrid.DataKeys(e.Item.ItemIndex), "@ProductId", "SH_deleteProductInfo")
            BindingBuyInfoDgrid()
        End If

    End Sub

    Private Shared Function ToJsStringContent(ByVal value As String) As String
        Dim text As String = System.Web.HttpUtility.HtmlDecode(value)
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        If text Is Nothing Then Return String.Empty
        For i = 0 To text.Length - 1
            Dim c As Char = text.Chars(i)
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u" & AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub BuyInfoDgrid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuyInfoDgrid.SelectedIndexChanged

    End Sub

    Private Sub BuyInfoDgrid_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles BuyInfoDgrid.ItemDataBound

        If ((e.Item.ItemType = ListItemType.AlternatingItem) Or (e.Item.ItemType = ListItemType.EditItem) Or (e.Item.ItemType = ListItemType.Item)) Then

            Dim doButton As LinkButton
            ' The delete link is the second control of the ninth cell. The prompt names the third
            ' cell's text.
            doButton = CType(e.Item.Cells(8).Controls(1), LinkButton)

            doButton.Attributes.Add("onclick", "javascript:return confirm('确定删除" & ToJsStringContent(e.Item.Cells(2).Text) & "?');")
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#eaeaea'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")

        End If
    End Sub
End Class
