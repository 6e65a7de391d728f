Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Data.SqlClient


''' <summary>
''' Code-behind for a goods posting form: cascading category dropdowns filled from SH_bigClass and
''' SH_smallClass, a photo upload, and an insert through the SH_AddGoodsInfo stored procedure.
''' </summary>
Public Class publishGoodsInfo
    Inherits System.Web.UI.Page

    Protected WithEvents TextBox5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TradeModeList As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents DropDownList3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TextBox3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RadioButtonList1 As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents linkAdressTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents linkPhoneTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents linkManTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents linkQQTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents productSmallClassList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents productNameTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents productDetailTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents priceTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents productRankList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NumTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents productBigClassList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents FileUp As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents EffectDayTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents theSameCityRlist As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents submitBtn As Global.System.Web.UI.WebControls.Button
    Protected WithEvents EmailTxtBox As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Shared by the category loaders for dropdown data sets and by the submit handler for its
    ''' connection string.
    ''' </summary>
    Dim myDb As New EduRes

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding only on the first request lets view state keep the user's dropdown choices
        ' across postbacks, so the submit handler reads what the user picked rather than a freshly
        ' rebound first item; the big list must be bound before getsmallClass, which filters on
        ' its SelectedValue.
        If IsPostBack = False Then
            GetBigClass()
            getsmallClass()
        End If
    End Sub
    ''' <summary>
    ''' 获取大类别
    ''' </summary>
    Sub GetBigClass()
        Dim Sql As String, ds As DataSet
        Sql = "select   bigClassId,bigClassName   from  SH_bigClass "
        ds = myDb.DatasetdropDown(Sql)
        Me.productBigClassList.DataSource = ds
        Me.productBigClassList.DataValueField = "bigClassId"
        Me.productBigClassList.DataTextField = "bigClassName"
        Me.productBigClassList.DataBind()
    End Sub
    ''' <summary>
    ''' 获取小类别
    ''' </summary>
    Sub getsmallClass()
        Dim Sql As String, ds As DataSet
        ' Single quotes in the selected id are doubled so the value stays inside the quoted
        ' literal, e.g. a'b becomes 'a''b'; when the big list is empty, SelectedValue is an empty
        ' string and the query matches bigClassId = ''.
        Sql = "select   smallClassId,smallClassName   from   SH_smallClass  where   bigClassId   =   '" & Me.productBigClassList.SelectedValue.ToString.Replace("'", "''") & "'"
        ds = myDb.DatasetdropDown(Sql)
        Me.productSmallClassList.DataSource = ds
        Me.productSmallClassList.DataValueField = "smallClassId"
        Me.productSmallClassList.DataTextField = "smallClassName"
        Me.productSmallClassList.DataBind()

    End Sub
    ''' <summary>
    ''' 提交
    ''' </summary>
    Private Sub submitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) _
         Handles submitBtn.Click

        ' The connection string is taken from the same EduRes helper that serves the dropdown
        ' queries.
        Dim myConstr As String = myDb.getconstr

        ' City and province are read from raw posted form fields named "city" and "shen" rather
        ' than from server controls, so they are Nothing if the page did not post those fields.
        Dim cityName As String = Request.Form.Get("city")
        Dim provinceName As String = Request.Form.Get("shen")

        ' The Using block disposes the connection even when a conversion or the procedure throws.
        Using myconn As New SqlConnection(myConstr)
            myconn.Open()
            Dim cmd As New SqlCommand("SH_AddGoodsInfo", myconn)

            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters

                .Add("@productName", SqlDbType.NChar, 100).Value = productNameTxtBox.Text.Trim()
                ' The upload is written to disk here, while the parameters are built, so a later
                ' failure such as a non-numeric price still leaves the saved file behind; a
                ' rejected extension yields Nothing as the value.
                .Add("@photo", SqlDbType.NChar, 100).Value = GetProductPhoto()
                ' The selected values are strings; SqlClient converts them to int only when the
                ' command executes.
                .Add("@bigClassId", SqlDbType.Int, 4).Value = Me.productBigClassList.SelectedValue

                .Add("@smallClassId", SqlDbType.Int, 4).Value = Me.productSmallClassList.SelectedValue

                .Add("@tradeStyle", SqlDbType.NVarChar, 50).Value = "出售"

                ' CDbl and CInt throw on empty or non-numeric text, which aborts the handler
                ' before any row is inserted.
                .Add("@unitPrice", SqlDbType.Float).Value = CDbl(priceTxtBox.Text)
                .Add("@tradeNum", SqlDbType.Int, 4).Value = CInt(NumTxtBox.Text)

                .Add("@oldRank ", SqlDbType.NVarChar, 50).Value = Me.productRankList.SelectedItem.Text

                .Add("@linkAdress", SqlDbType.VarChar, 100).Value = Me.linkAdressTxtBox.Text.Trim()

                .Add("@remark", SqlDbType.NVarChar, 500).Value = Me.productDetailTxtBox.Text.Trim()

                .Add("@linkMan", SqlDbType.NVarChar, 50).Value = linkManTxtBox.Text.Trim()
                .Add("@email ", SqlDbType.NVarChar, 100).Value = EmailTxtBox.Text.Trim()

                .Add("@provinceName ", SqlDbType.VarChar, 50).Value = provinceName
                .Add("@cityName", SqlDbType.VarChar, 50).Value = cityName
                .Add("@linkPhone", SqlDbType.NVarChar, 100).Value = linkPhoneTxtBox.Text.Trim()
                .Add("@qicQ", SqlDbType.NVarChar, 100).Value = linkQQTxtBox.Text.Trim()
                ' SelectedItem is Nothing when no radio option is chosen, so this line and the
                ' trade mode line throw in that case.
                .Add("@thisCity", SqlDbType.VarChar, 10).Value = Me.theSameCityRlist.SelectedItem.Text.Trim()
                ' Every posting is stored under user id 1.
                .Add("@userId", SqlDbType.Int, 4).Value = 1
                .Add("@withinDate", SqlDbType.Int, 4).Value = CInt(EffectDayTxtBox.Text.Trim())

                .Add("@tradeMode", SqlDbType.VarChar, 50).Value = Me.TradeModeList.SelectedItem.Value

            End With
            ' Any nonzero count reported by ExecuteNonQuery is shown as success and only zero as
            ' failure.
            Dim rows As Integer = cmd.ExecuteNonQuery()
            myconn.Close()

            If rows <> 0 Then
                Response.Write("<script language = 'javascript'>confirm('添加成功 ');</script>")
            Else
                Response.Write("<script language = 'javascript'>alert('没有添加成功 ');</script>")
            End If
        End Using
    End Sub
    ''' <summary>
    ''' 保存上传的图片，以当前时间为文件名
    ''' </summary>
    Function GetProductPhoto() As String
        Dim Ext, FileName As String, FullPath As String
        ' Date and time parts are concatenated without zero padding, so hour 9, minute 5 and
        ' second 7 contribute "957", and two uploads within the same second get the same name.
        Dim photoDate As String = Now.Year & Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second
        ' Only the last three characters are checked first, so "a.JPEG" gives "peg", which fails
        ' that test and is accepted only by the four-character jpeg check.
        Ext = LCase(Right(Trim(FileUp.Value), 3))
        If Ext = "gif" Or Ext = "jpg" Or Ext = "bmp" Or Ext = "png" Or Ext = "tif" Or LCase(Right(Trim(FileUp.Value), 4)) = "jpeg" Then
            ' A jpeg file keeps the four-letter extension instead of the truncated "peg".
            If LCase(Right(Trim(FileUp.Value), 4)) = "jpeg" Then
                Ext = "jpeg"
            End If
            FileName = photoDate & "." & Ext
            ' The file goes into a Photos folder under the page's own directory, and only the
            ' generated name, not this full path, is returned for storing in the database.
            FullPath = Server.MapPath(".") & "\Photos\" & FileName


            FileUp.PostedFile.SaveAs(FullPath)

            Return FileName
        Else
            ' Files without one of the listed image extensions are not saved, and the photo
            ' parameter receives Nothing.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 点击大类别的时候
    ''' </summary>
    Private Sub productBigClassList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles productBigClassList.SelectedIndexChanged
        ' Rebinding the small list with the new big class id keeps the two dropdowns consistent,
        ' and the first small class becomes the selection.
        getsmallClass()
    End Sub

End Class
