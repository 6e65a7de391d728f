Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Data.SqlClient

''' <summary>
''' Code-behind for a form that saves a trade guide article; the quote panel's visibility set in
''' Page_Load decides whether the click handler keeps the typed source website.
''' </summary>
Public Class TradeGuideInfo
    Inherits System.Web.UI.Page

    Protected WithEvents AuthorName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents webSiteTxtBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents guideInfoContent As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents subMitBtn As Global.System.Web.UI.WebControls.Button
    Protected WithEvents infoTitle As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents IsQuoteCheck As Global.System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents QuotePanel As Global.System.Web.UI.WebControls.Panel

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

    ''' <summary>
    ''' Runs on every request, postbacks included, and before the click handler, so
    ''' QuotePanel.Visible always reflects the checkbox selection that was posted with the click;
    ''' with no item selected, SelectedValue is an empty string and the panel is hidden.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) _
        Handles MyBase.Load

        If IsQuoteCheck.SelectedValue = "0" Then
            QuotePanel.Visible = True
        Else
            QuotePanel.Visible = False
        End If

    End Sub


    Private Sub subMitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) _
         Handles subMitBtn.Click
        ' A hidden panel means the article is not quoted, so whatever is in the website box is
        ' replaced by the fixed "原创" text before saving.
        If QuotePanel.Visible = False Then
            webSiteTxtBox.Text = "原创"
        End If
        Dim othertools As New OtherOperation
        ' Every article is saved under user id 1, whoever submits the form.
        Dim userID As Integer = 1
        ' The Boolean returned by addTradeGuideInfo chooses which script message is written into
        ' the response.
        If othertools.addTradeGuideInfo(infoTitle.Text, AuthorName.Text, webSiteTxtBox.Text, guideInfoContent.Text, userID) Then
            Response.Write("<script language = 'javascript'>confirm('添加成功 ');</script>")
        Else
            Response.Write("<script language = 'javascript'>alert('没有添加成功 ');</script>")
        End If
    End Sub


End Class
