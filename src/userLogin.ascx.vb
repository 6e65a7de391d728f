Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Public Class userLogin
	Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Dim myData As New EduRes

	''' <summary>
	''' Runs on every request, postbacks included, before any click handler, so the panels reflect
	''' the session as it stood when the request arrived.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		IsVisiblePanel()
	End Sub
	Public Sub IsVisiblePanel()
		' Panel2 with the user name shows once a successful login has set Session("UserId");
		' otherwise Panel1 shows.
		If Session("UserId") IsNot Nothing Then
			Panel1.Visible = False
			Panel2.Visible = True
			Label1.Text = Session("UserName")
		Else
			Panel1.Visible = True
			Panel2.Visible = False
		End If
	End Sub


	Private Sub loginBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loginBtn.Click

		Dim code As String = Trim(Request.Form("Image1"))
		Dim userId As Integer
		Dim myUser = TxtUserName.Text
		' Only the password is trimmed before hashing; the user name goes to Login exactly as
		' typed.
		Dim myPsw = myData.hashpassword(TxtUserPassword.Text.Trim)
		userId = myData.Login("SH_loginUser", myUser, myPsw)

		' Login returns 0 for no match, and Nothing equals 0 for an Integer, so any nonzero id
		' counts as a successful login.
		If userId <> Nothing Then
			Response.Write("<script language = 'javascript'>confirm('谢谢你的光临');</script>")
			Session("UserName") = myUser
			Session("UserId") = userId
			'通过身份验证的用户被赋予一个FormsAuthenticationTicket，一个CookIE包含这个ITEKT将会被通过请求发回到服务器上去创建
			Dim ticket As New FormsAuthenticationTicket(1, TxtUserName.Text, Now, Now.AddMinutes(30), False, Session("UserId"))
			'用这个ticket创建一个cookie
			Dim cookie As New HttpCookie(".ASPXAUTH")
			' The ticket lives 30 minutes, is not persistent, and carries the user id as its
			' UserData string.
			cookie.Value = FormsAuthentication.Encrypt(ticket)
			'设置这个cookie
			FormsAuthentication.RedirectFromLoginPage(TxtUserName.Text, CheckRemember.Checked)
			'将这个cookie添加到输出的cookies集中，给客户
			Response.Cookies.Add(cookie)
			'如果该用户最初请求的页面需要用户身份验证，则利用ReturnURL中的原始请求url重定向到该页面
			Dim returnURL As String = Request.Params("ReturnURL")
			' Only relative paths pass IsLocalUrl, so a ReturnURL that points at another host
			' falls through to the fixed home page.
			If returnURL <> Nothing AndAlso IsLocalUrl(returnURL) Then
				Response.Redirect(returnURL)
			Else
				Response.Redirect("\mireRix\Second_index.aspx")
			End If

		Else
			Response.Write("<script language = 'javascript'>alert('你还没有成为我们的会员,请注册');</script>")
			Session("UserId") = Nothing
		End If
	End Sub

	Private Shared Function IsLocalUrl(ByVal url As String) As Boolean
		If String.IsNullOrEmpty(url) Then
			Return False
		End If
		If url.StartsWith("~/") Then
			Return True
		End If
		Return url.StartsWith("/") AndAlso (url.Length = 1 OrElse (url.Chars(1) <> "/"c AndAlso url.Chars(1) <> "\"c))
	End Function

	Private Sub ManageLinkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageLinkBtn.Click
		'测试没有登陆直接进入后台
		Response.Redirect("Admin\admin_index.aspx")
	End Sub

	Private Sub logoutBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles logoutBtn.Click
		' Click handlers run after Page_Load has already set the panels from the old session, so
		' they are switched here directly.
		Panel1.Visible = True
		Panel2.Visible = False
		FormsAuthentication.SignOut()
		' SignOut removes the forms authentication cookie, and clearing the session removes
		' UserId, so the next Page_Load shows Panel1.
		Session.Clear()
	End Sub

	Private Sub registBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles registBtn.Click
		Response.Redirect("register.aspx")
	End Sub

End Class
