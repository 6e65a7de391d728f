' Lists products for one trade-style value in a grid with a row hover highlight. It binds only on
' the first request, through the same procedure the buy page uses with a different trade-style
' value.
Imports System.Data
Imports System.Data.SqlClient
Public Class ManageSellInfo
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents SellInfoDgrid As System.Web.UI.WebControls.DataGrid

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
            BindingSellInfoDgrid()
        End If

    End Sub

    ''' <summary>
    ''' DataKeyField is set before DataBind so DataKeys holds each row's ProductId. The DataSet goes
    ''' into the same BuyInfo session key the buy page uses, so whichever page bound last owns that
    ''' entry.
    ''' </summary>
    Sub BindingSellInfoDgrid()
        Dim myDb As New EduRes
        Dim myDs As DataSet
        myDs = myDb.DS("出售", "@tradeStyle", "SH_selectBuyInfo2")
        SellInfoDgrid.DataSource = myDs
        SellInfoDgrid.DataKeyField = "ProductId"
        SellInfoDgrid.DataBind()
        Session("BuyInfo") = myDs

    End Sub

    Private Sub SellInfoDgrid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SellInfoDgrid.SelectedIndexChanged
    End Sub


    Private Sub SellInfoDgrid_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles SellInfoDgrid.ItemDataBound
        ' Header, footer and edit rows are skipped. Mouseover saves the row's background in a
        ' page-global script variable, and mouseout restores it.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#eaeaea'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub


End Class
