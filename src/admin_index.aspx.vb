''' <summary>
''' Page_Init calls the empty designer method and Page_Load does nothing. The one handler clears the
''' session and leaves the page.
''' </summary>
Public Class admin_index
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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
    End Sub

    ''' <summary>
    ''' Clears every session value, then redirects to Second_index.aspx one folder up. Redirect ends
    ''' the response.
    ''' </summary>
    Protected Sub LogoutBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Clear()
        Response.Redirect("../Second_index.aspx")
    End Sub


End Class
