' Registers a new user. On the button click it sends the trimmed name, hashed password, email and
' QQ number to the SH_RegisterUsers procedure, then writes a script that shows a success or
' failure message based on the affected row count.
Imports DAC
Imports System.Data.SqlClient
Public Class register
    Inherits System.Web.UI.Page
    Dim myDb As New EduRes()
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
        '在此处放置用户代码以初始化页面

    End Sub

    Private Sub regBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles regBtn.Click


        Dim constr As String = myDb.getconstr
        '创建一个数据库链接，
        Using mycon As New SqlClient.SqlConnection(constr)
            '链接数据库，
            mycon.Open()
            '创建一个命令对象，myCommand，调用自己创建的sh_register的一个存储过程，
            Dim myCommand As New SqlClient.SqlCommand("SH_RegisterUsers", mycon)
            '把一个命令对象的类型设置成存储过程，
            myCommand.CommandType = CommandType.StoredProcedure
            '创建param对象，对于该命令对象的每一个属性添加到存储过程里面的对应参数
            With myCommand.Parameters
                .Add("@userName", SqlDbType.NChar, 100).Value = UserNameTxt.Text.Trim
                ' The password goes through myDb.hashpassword before it is sent, so the procedure
                ' receives the hash rather than the text the user typed.
                .Add("@userPsw", SqlDbType.Char, 100).Value = myDb.hashpassword(UserPswTxtBox.Text.Trim)
                .Add("@userEmail", SqlDbType.Char, 100).Value = EmailTxtBox.Text.Trim
                .Add("@userQq", SqlDbType.Char, 100).Value = QQTxtBox.Text.Trim
            End With
            Dim count As Integer = myCommand.ExecuteNonQuery
            '关闭数据库连接,
            mycon.Close()
            ' Unlike the helpers in OtherOperation, only a positive count means success here, so a
            ' -1 row count (no count reported) shows the failure message.
            If (count > 0) Then
                Response.Write("<script language = 'javascript'>confirm('恭喜您，您已经正式成为我们的会员');</script>")

            Else
                Response.Write("<script language = 'javascript'>alert('对不起，没有添加成功！');</script>")
            End If

        End Using
    End Sub
End Class
