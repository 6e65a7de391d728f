Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Web page where a user posts a purchase request: it fills the category lists, saves an uploaded
''' image and passes the form values to a stored procedure.
''' </summary>
Public Class publishBuyInfo
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents linkAdressTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents linkPhoneTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents linkManTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents linkQQTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents productNameTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents productDetailTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents priceTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents productRankList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents NumTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents EffectDayTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents theSameCityRlist As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents submitBtn As System.Web.UI.WebControls.Button
    Protected WithEvents EmailTxtBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents FileUp As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents productBigClassList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents productSmallClassList As System.Web.UI.WebControls.DropDownList

    'NOTE: 下面的占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Created with each page instance; it supplies the connection string and runs the queries
    ''' behind both category lists.
    ''' </summary>
    Dim myDb As New EduRes
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The lists are filled only on the first request, since posted-back lists keep their items
        ' from view state. The big-class list must be bound first, because the small-class query
        ' filters on its selected value.
        If Not IsPostBack Then
            GetBigClass()
            getsmallClass()
        End If
    End Sub
    '获取大类
    Sub GetBigClass()
        Dim str As String = "select   bigClassId,bigClassName   from  SH_bigClass "
        Dim ds As DataSet
        ds = myDb.DatasetdropDown(str)
        productBigClassList.DataSource = ds
        productBigClassList.DataValueField = "bigClassId"
        productBigClassList.DataTextField = "bigClassName"
        productBigClassList.DataBind()


    End Sub
    '获取小类
    Sub getsmallClass()
        ' Single quotes in the selected big-class id are doubled before it is placed inside the
        ' SQL string literal.
        Dim str As String = "select   smallClassId,smallClassName   from   SH_smallClass  where   bigClassId   =   '" & productBigClassList.SelectedValue.ToString().Replace("'", "''") & "'"
        Dim ds As DataSet
        ds = myDb.DatasetdropDown(str)
        productSmallClassList.DataSource = ds
        productSmallClassList.DataValueField = "smallClassId"
        productSmallClassList.DataTextField = "smallClassName"
        productSmallClassList.DataBind()

    End Sub
    ' 提交 信息操作代码
    Private Sub submitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submitBtn.Click
        ' The province and city come straight from posted form fields named "shen" and "city", not
        ' from server controls on this page.
        Dim connStr As String = myDb.getconstr() '连接的路径
        Dim proVince As String = Request.Form.Get("shen")
        Dim city As String = Request.Form.Get("city")


        '添加对象到数据库中。 
        Using myConnection As New SqlConnection(connStr)
            myConnection.Open()


            Dim myCommand As New SqlCommand("SH_AddBuyInfo", myConnection)
            myCommand.CommandType = CommandType.StoredProcedure
            With myCommand.Parameters
                .Add("@productName", SqlDbType.NChar, 100).Value = productNameTxtBox.Text.Trim
                ' The image is saved to disk here, while the parameters are built and before the
                ' procedure runs. This call also sets Label1's message.
                .Add("@photo", SqlDbType.NChar, 100).Value = Me.GetProductPhoto()
                ' The selected list values are strings and are assigned to Int parameters as they
                ' stand.
                .Add("@bigClassId", SqlDbType.Int, 4).Value = productBigClassList.SelectedValue
                .Add("@smallClassId", SqlDbType.Int, 4).Value = productSmallClassList.SelectedValue
                .Add("@tradeStyle", SqlDbType.NVarChar, 50).Value = "求购"
                ' CDbl and CInt throw if the price or quantity text is empty or not numeric, so
                ' nothing is inserted in that case.
                .Add("@unitPrice", SqlDbType.Float).Value = CDbl(priceTxtBox.Text)
                .Add("@tradeNum", SqlDbType.Int, 4).Value = CInt(NumTxtBox.Text)
                .Add("@oldRank ", SqlDbType.NVarChar, 50).Value = productRankList.SelectedItem.Text
                .Add("@linkAdress", SqlDbType.VarChar, 100).Value = linkAdressTxtBox.Text.Trim
                .Add("@remark", SqlDbType.NVarChar, 500).Value = productDetailTxtBox.Text.Trim
                .Add("@linkMan", SqlDbType.NVarChar, 50).Value = linkManTxtBox.Text.Trim
                .Add("@email ", SqlDbType.NVarChar, 100).Value = EmailTxtBox.Text.Trim
                .Add("@provinceName ", SqlDbType.VarChar, 50).Value = proVince
                .Add("@cityName", SqlDbType.VarChar, 50).Value = city
                .Add("@linkPhone", SqlDbType.NVarChar, 100).Value = linkPhoneTxtBox.Text.Trim
                .Add("@qicQ", SqlDbType.NVarChar, 100).Value = linkQQTxtBox.Text.Trim
                .Add("@thisCity", SqlDbType.VarChar, 10).Value = theSameCityRlist.SelectedItem.Text.Trim

                ' The user id is always the constant 1, and the trade style and trade mode are
                ' also fixed literals rather than form input.
                .Add("@userId", SqlDbType.Int, 4).Value = 1  '用户ID
                .Add("@withinDate", SqlDbType.Int, 4).Value = CInt(EffectDayTxtBox.Text.Trim)
                .Add("@tradeMode", SqlDbType.VarChar, 50).Value = "任意"
            End With


            ' Any nonzero affected-row count is treated as success.
            Dim R As Integer = myCommand.ExecuteNonQuery()
            myConnection.Close()


            If R <> 0 Then
                ' The script is written straight into the response, so the browser shows the
                ' message when the page loads.
                Response.Write("<script language = 'javascript'>confirm('添加成功 ');</script>")

            Else
                Response.Write("<script language = 'javascript'>alert('没有添加成功 ');</script>")

            End If

        End Using
    End Sub

    '产品图片上传放置在服务器的目录
    Public Function GetProductPhoto() As String
        Dim arrstr(5) As String
        Dim typ As String
        Dim packetname, tempMessage As String  '设置目录
        ' The time parts are joined without zero padding. For example, hour 9, minute 5 and second
        ' 7 add "957" to the end of the name.
        arrstr(0) = Year(Now)
        arrstr(1) = Month(Now)
        arrstr(2) = DateAndTime.Now.Day
        arrstr(3) = DateAndTime.Now.Hour
        arrstr(4) = DateAndTime.Now.Minute
        arrstr(5) = DateAndTime.Now.Second
        Dim UpPic_Name As String = String.Concat(arrstr)
        ' The extension check looks only at the last three characters of the client path,
        ' lowercased.
        typ = LCase(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Trim(FileUp.Value), 3))
        If typ = "gif" Or typ = "jpg" Or typ = "bmp" Or typ = "png" Or typ = "tif" Or LCase(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Trim(FileUp.Value), 4)) = "jpeg" Then '许可分类
            ' A name ending in "photo.JPEG" gives "peg" as its last three characters, which is not
            ' allowed. Its last four characters, "jpeg", do match, so typ is replaced with the
            ' full four-letter extension.
            If LCase(Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Trim(FileUp.Value), 4)) = "jpeg" Then typ = "jpeg"

            packetname = UpPic_Name + "." + typ
            ' The physical path is built under a Photos folder beside the current page. Only the
            ' bare file name is returned for storage.
            uppic_name = Server.MapPath(".") & "\Photos\" & packetname '文件所在的路径,这个Photos文件要在当前的目录中先建立起来。
            FileUp.PostedFile.SaveAs(uppic_name)  '上传图片
            Label1.Text = "上传成功！"
            tempMessage = packetname
        Else
            ' When the extension is not allowed, no file is saved and tempMessage is never
            ' assigned, so the function returns Nothing.
            Label1.Text = "对不起，只能上传扩展名为gif、jpg、bmp、png、tif或jpeg等图片文件！" '只能上传图片文件
        End If
        Return tempMessage
    End Function

    Private Sub productBigClassList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles productBigClassList.SelectedIndexChanged
        ' Rebinds the small-class list from the newly selected big class, replacing its previous
        ' items.
        getsmallClass() ' 当动态小类列表
    End Sub
End Class
