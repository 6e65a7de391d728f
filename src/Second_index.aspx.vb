' Search entry page. On first load it fills the category dropdown from SH_selectInfoBigClasses,
' and the search button passes the trimmed product name and the chosen category id to
' secondInfoList.aspx in the query string.
Imports System.Data
Imports System.Data.SqlClient
Public Class Second_index
    Inherits System.Web.UI.Page
    Dim mydb As New EduRes()
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding only on the first request lets postbacks keep the user's selection instead of
        ' rebinding and resetting it.
        If Not IsPostBack Then
            getbigClass()
        End If
    End Sub

    Private Sub InfoSearchBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoSearchBtn.Click
        '获取商品名称以及大类编号
        Dim productName As String = productNametxtBox.Text.Trim
        ' CInt throws if the list has no items, because SelectedValue is then an empty string.
        Dim bigClassId As Integer = CInt(bigClassList.SelectedValue)
        Response.Redirect("secondInfoList.aspx?productName=" & Server.UrlEncode(productName) & "&bigClassId=" & bigClassId.ToString)
    End Sub
    '加载商品大类目录
    Public Function getbigClass()
        Dim ds As DataSet
        ds = mydb.DS("SH_selectInfoBigClasses")

        Me.bigClassList.DataSource = ds
        Me.bigClassList.DataTextField = "bigClassName"
        Me.bigClassList.DataValueField = "bigClassId"
        '将数据表里的数据传到dropdownlist上面
        Me.bigClassList.DataBind()

    End Function
End Class
