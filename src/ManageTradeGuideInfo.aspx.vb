' Shows entries from SH_selectGuideInfo in a grid. The grid is bound only on the first request and
' restored from view state afterwards. DataKeys hold each row's infoGuideId, and ItemDataBound
' adds a hover highlight to data rows.
Imports System.Data
Imports System.Data.SqlClient
Public Class ManageTradeGuideInfo
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents TradeGuideDgrid As System.Web.UI.WebControls.DataGrid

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
            BindingTradeGuideInfoToGrid()
        End If
    End Sub

    Sub BindingTradeGuideInfoToGrid()
        Dim myDb As New EduRes
        Dim myDs As DataSet
        myDs = myDb.DS("SH_selectGuideInfo")
        TradeGuideDgrid.DataSource = myDs
        TradeGuideDgrid.DataKeyField = "infoGuideId"
        TradeGuideDgrid.DataBind()
    End Sub

    Private Sub TradeGuideDgrid_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles TradeGuideDgrid.ItemDataBound
        ' Only Item and AlternatingItem rows get the handlers. The saved color lives in one
        ' page-global script variable, which each mouseover overwrites and mouseout reads back.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#eaeaea'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
End Class
