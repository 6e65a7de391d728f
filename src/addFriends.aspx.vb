' Adds a friend link from three text boxes. Clicking submit passes the name, address and
' description to OtherOperation.AddFriendLink, then writes a script ahead of the page reporting
' the result.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient

Public Class addFriends
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents submit As System.Web.UI.WebControls.Button
    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    Protected WithEvents webSiteName As System.Web.UI.WebControls.TextBox
    Protected WithEvents websiteAdress As System.Web.UI.WebControls.TextBox
    Protected WithEvents description As System.Web.UI.WebControls.TextBox
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Dim myDB As New EduRes
    ''' <summary>
    ''' Both helpers are created with each page instance, so a new pair exists for every request.
    ''' </summary>
    Dim addFriendOP As New OtherOperation

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub

    Private Sub submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submit.Click

        ' Texts are passed untrimmed, and Option Strict On requires a Boolean result here. The
        ' boxes keep their values after the postback through view state.
        If addFriendOP.AddFriendLink(webSiteName.Text, websiteAdress.Text, description.Text) Then
            Response.Write("<script language = 'javascript'>confirm('添加成功 ');</script>")
        Else
            Response.Write("<script language = 'javascript'>alert('没有添加成功 ');</script>")
        End If

    End Sub

End Class
