' Lists products that match the name and category passed in the query string, one page at a time
' through the AspNetPager control. The same SH_selectProductDetail procedure serves two roles.
' With @docount True it returns the total match count, which is stored once on the first request
' as the pager's RecordCount. With @docount False it returns the rows for the pager's current
' page. Each page change rebinds through GetSecondInfoData.
Imports System.Data.SqlClient
Imports Wuqi.Webdiyer

Public Class secondInfoList
    Inherits System.Web.UI.Page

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

        Dim productName As String = Request.QueryString("productName")
        ' The query string text is converted implicitly, so a non-numeric value throws
        ' InvalidCastException.
        Dim bigClassId As integer = Request.QueryString("bigClassId")
        If Not IsPostBack Then
            'RecordCount计算总记录条数
            Dim cmd1 As SqlCommand
            Dim mycon1 As SqlConnection
            Dim mydb As New EduRes
            mycon1 = New SqlConnection(mydb.getconstr)
            cmd1 = New SqlCommand("SH_selectProductDetail", mycon1)
            cmd1.CommandType = CommandType.StoredProcedure
            cmd1.Parameters.Add("@pageindex", 1)
            cmd1.Parameters.Add("@pagesize", 1)
            cmd1.Parameters.Add("@docount", True)
            cmd1.Parameters.Add("@productName", SqlDbType.VarChar,100).value=productName
            cmd1.Parameters.Add("@bigClassId", SqlDbType.Int,4).value=bigClassId
            'After execute, the RecordCount property has the result, so you can do anything to it
            mycon1.Open()
            ' The count must be set before GetSecondInfoData runs, because its info text reads
            ' RecordCount and PageCount.
            Me.pager.RecordCount = cmd1.ExecuteScalar
            mycon1.Close()
            '加载第一页
            GetSecondInfoData()
        End If
    End Sub
    Sub GetSecondInfoData()
        
        ' Request searches the query string along with other collections, so on a postback these
        ' values still come from the URL the page was opened with.
        Dim productName As String = Request("productName")
        Dim bigClassId As Integer = Request("bigClassId")
        Dim mydb As New EduRes
        Dim mycon As New SqlConnection(mydb.getconstr)
        Dim comm As New SqlCommand("SH_selectProductDetail", mycon)
        comm.CommandType = Data.CommandType.StoredProcedure

        comm.Parameters.Add("@pageindex", Me.pager.CurrentPageIndex)
        comm.Parameters.Add("@pagesize", Me.pager.PageSize)
        comm.Parameters.Add("@docount", False)
        comm.Parameters.Add("@productName", SqlDbType.VarChar,100).value=productName
        comm.Parameters.Add("@bigClassId", SqlDbType.Int,4).value=bigClassId
        mycon.Open()


        ' The reader needs the open connection while DataBind runs, so Close comes only after
        ' binding.
        Me.secondInfoDataList.DataSource = comm.ExecuteReader
        Me.secondInfoDataList.DataKeyField = "ProductId"
        Me.secondInfoDataList.DataBind()

        mycon.Close()
        Me.pager.CustomInfoText = "记录总数：<font color =blue>" & "<b>" & _
        Me.pager.RecordCount.ToString & _
        "</b></font>"
        Me.pager.CustomInfoText += " 总页数：<font color=blue><b>" & _
        Me.pager.PageCount.ToString & "</b></font>"
        Me.pager.CustomInfoText += " 当前页：<font color=red><b>" & _
        Me.pager.CurrentPageIndex.ToString & "</b></font>"
    End Sub

    ''' <summary>
    ''' The pager has already moved CurrentPageIndex, so reloading fetches the new page's rows;
    ''' RecordCount is not recomputed.
    ''' </summary>
    Private Sub pager_PageChanged(ByVal src As System.Object, ByVal e As Wuqi.Webdiyer.PageChangedEventArgs) Handles pager.PageChanged
        GetSecondInfoData()
    End Sub
End Class
