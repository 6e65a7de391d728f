Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationSettings
Imports System.Web
Imports System.Web.Security
''' <summary>
''' Every database method builds its own SqlConnection from getconstr, so the class keeps no state
''' between calls and one instance can serve any number of them; where a Using block wraps the
''' connection, it is closed even when Open, the command or Fill throws.
''' </summary>
Public Class EduRes
	'电教资源数据访问层
#Region "dropDown  数据集"
	''' <summary>
	''' Unlike the DS overloads, the command keeps its default CommandType.Text, so sqlstr runs as a
	''' literal SQL batch rather than as a stored procedure name, and each result set of that batch
	''' becomes one table in the returned DataSet, named Table, Table1 and so on.
	''' </summary>
	Public Overloads Function DatasetdropDown(ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function

#End Region

#Region "DS"

	''' <summary>
	''' Calls the stored procedure named by sqlstr with no parameters; the overloads below differ
	''' only in how many parameters they add and which SQL types they declare for them.
	''' </summary>
	Public Overloads Function DS(ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function
	''' <summary>
	''' The command arrives with its connection already set by the caller; SqlDataAdapter opens that
	''' connection for the fill if it is closed and closes it again afterwards, while a connection
	''' that was already open is left open.
	''' </summary>
	Public Overloads Function DS(ByVal sqlcom As SqlClient.SqlCommand, ByVal tableName As String) As DataSet
		Try

			Dim sda As New SqlDataAdapter(sqlcom)
			Dim tableDS As New DataSet
			' The result table is stored under tableName, so callers can read it as
			' Tables(tableName) rather than by position.
			sda.Fill(tableDS, tableName)
			Return tableDS

		Catch e As Exception
			' The message only goes to the console, and Throw rethrows the same exception with its
			' stack trace intact, so callers still see every failure.
			Console.WriteLine("Exception in Main:" & e.Message)
			Throw

		End Try
	End Function

	'DS 存储过程 1个参数
	Public Overloads Function DS(ByVal parameterValue1 As Integer, ByVal parameterName1 As String, ByVal sqlstr As String) As DataSet
		' The single integer is sent as SqlDbType.Int under parameterName1; the procedure name
		' comes last in the argument list, after all values and names, as in every overload here.
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.Int).Value = parameterValue1

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function
	'2个int参数
	Public Overloads Function DS(ByVal parameterValue1 As Integer, ByVal parameterValue2 As Integer, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.Int).Value = parameterValue1
			' Values pair with names by position, parameterValue1 under parameterName1 and
			' parameterValue2 under parameterName2, so swapping two names swaps the values the
			' procedure receives.
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.Int).Value = parameterValue2

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function
	'3个int
	Public Overloads Function DS(ByVal parameterValue1 As Integer, ByVal parameterValue2 As Integer, ByVal parameterValue3 As Integer, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal parameterName3 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.Int).Value = parameterValue1
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.Int).Value = parameterValue2
			sqlcommand.Parameters.Add(parameterName3, SqlDbType.Int).Value = parameterValue3

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function
	Public Overloads Function DS(ByVal parameterValue1 As Integer, ByVal parameterValue2 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.Int).Value = parameterValue1
			' SqlDbType.Char is fixed-length, so the server receives the text as char(100), padded
			' with trailing spaces, and with Size 100 at most the first 100 characters of a longer
			' string are sent.
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.Char, 100).Value = parameterValue2
			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function

	Public Overloads Function DS(ByVal parameterValue1 As String, ByVal parameterName1 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			' VarChar is variable-length and non-Unicode, so the text is converted to the database
			' code page, and Size 100 caps what is sent at 100 characters.
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.VarChar, 100).Value = parameterValue1

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function

	'DS 存储过程 2个char参数
	Public Overloads Function DS(ByVal parameterValue1 As String, ByVal parameterValue2 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			' NChar is Unicode and fixed-length, so both values reach the procedure as nchar(400),
			' padded with spaces up to 400 characters.
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.NChar, 400).Value = parameterValue1
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.NChar, 400).Value = parameterValue2

			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function

	'DS 存储过程 3个char参数
	Public Overloads Function DS(ByVal parameterValue1 As String, ByVal parameterValue2 As String, ByVal parameterValue3 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal parameterName3 As String, ByVal sqlstr As String) As DataSet
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.NChar, 400).Value = parameterValue1
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.NChar, 400).Value = parameterValue2
			sqlcommand.Parameters.Add(parameterName3, SqlDbType.NChar, 400).Value = parameterValue3
			Dim sqldataadapter As New SqlDataAdapter(sqlcommand)
			Dim returnDS As New DataSet
			sqldataadapter.Fill(returnDS)
			sqlconnection.Close()
			Return returnDS
		End Using
	End Function
#End Region
#Region "SqlDR"
	''' <summary>
	''' The connection is not in a Using block because it must stay open while the caller reads;
	''' CommandBehavior.CloseConnection ties its lifetime to the reader, so the caller must close or
	''' dispose the returned reader to release the connection.
	''' </summary>
	Public Overloads Function SqlDR(ByVal sqlStr As String) As SqlDataReader
		Dim SqlConnection As New SqlConnection(getconstr)
		SqlConnection.Open()
		Dim SqlCommand As New SqlCommand(sqlStr, SqlConnection)
		SqlCommand.CommandType = CommandType.StoredProcedure
		Dim SqlDataReader As SqlDataReader
		SqlDataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
		Return SqlDataReader
	End Function
	'有一个参数
	Public Overloads Function SqlDR(ByVal parameterValue As Integer, ByVal parameterName As String, ByVal sqlStr As String) As SqlDataReader
		Dim SqlConnection As New SqlConnection(getconstr)
		SqlConnection.Open()
		Dim SqlCommand As New SqlCommand(sqlStr, SqlConnection)
		SqlCommand.CommandType = CommandType.StoredProcedure
		SqlCommand.Parameters.Add(parameterName, SqlDbType.Int).Value = parameterValue
		Dim SqlDataReader As SqlDataReader
		SqlDataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

		Return SqlDataReader


	End Function
	Public Overloads Function SqlDR(ByVal parameterValue As String, ByVal parameterName As String, ByVal sqlStr As String) As SqlDataReader
		Dim SqlConnection As New SqlConnection(getconstr)
		SqlConnection.Open()
		Dim SqlCommand As New SqlCommand(sqlStr, SqlConnection)
		SqlCommand.CommandType = CommandType.StoredProcedure
		' The string goes as VarChar(50), so at most 50 characters reach the procedure.
		SqlCommand.Parameters.Add(parameterName, SqlDbType.VarChar, 50).Value = parameterValue
		Dim SqlDataReader As SqlDataReader
		SqlDataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

		Return SqlDataReader


	End Function


	'存储过程 2输入参数
	Public Overloads Function SqlDR(ByVal parameterValue1 As String, ByVal parameterValue2 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlStr As String) As SqlDataReader
		Dim SqlConnection As New SqlConnection(getconstr)
		SqlConnection.Open()
		Dim SqlCommand As New SqlCommand(sqlStr, SqlConnection)
		SqlCommand.CommandType = CommandType.StoredProcedure
		' The two values use different types: the first as fixed-length NChar(400), padded with
		' spaces, the second as NVarChar(400), sent without padding.
		SqlCommand.Parameters.Add(parameterName1, SqlDbType.NChar, 400).Value = parameterValue1
		SqlCommand.Parameters.Add(parameterName2, SqlDbType.NVarChar, 400).Value = parameterValue2
		Dim SqlDataReader As SqlDataReader
		SqlDataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
		Return SqlDataReader


	End Function

#End Region

#Region "Execute"
	'Execute 存储过程
	Public Overloads Function Execute(ByVal sqlstr As String) As Object
		' Runs the stored procedure for its side effects only; the affected-row count from
		' ExecuteNonQuery is discarded.
		Using sqlconnection As New SqlConnection(getconstr)
			sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.ExecuteNonQuery()
			sqlconnection.Close()

		End Using
	End Function

	Public Overloads Function Execute(ByVal parametervalue As Integer, ByVal parameterName As String, ByVal sqlstr As String) As Boolean
		Using Sqlconnection As New SqlConnection(getconstr)
			Sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, Sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			sqlcommand.Parameters.Add(parameterName, SqlDbType.Int).Value = parametervalue
			' ExecuteNonQuery returns the number of rows affected, or -1 when the procedure
			' reports no count.
			Dim count As Integer = sqlcommand.ExecuteNonQuery()
			Sqlconnection.Close()
			' For an Integer, Nothing means 0, so any nonzero count returns True: 3 rows gives
			' True, 0 gives False, and -1 also gives True.
			If count <> Nothing Then
				Return True
			Else
				Return False
			End If

		End Using
	End Function
	Public Overloads Function Execute(ByVal parametervalue As String, ByVal parameterName As String, ByVal sqlstr As String) As Boolean
		Using Sqlconnection As New SqlConnection(getconstr)
			Sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, Sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			' The Boolean follows the same count rule as the Integer overload above, and the text
			' value is sent as VarChar(400).
			sqlcommand.Parameters.Add(parameterName, SqlDbType.VarChar, 400).Value = parametervalue
			Dim count As Integer = sqlcommand.ExecuteNonQuery()
			Sqlconnection.Close()
			If count <> Nothing Then
				Return True
			Else
				Return False
			End If

		End Using
	End Function

	'2个参数
	Public Overloads Function Execute(ByVal parametervalue1 As String, ByVal parametervalue2 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlstr As String) As Object
		Using Sqlconnection As New SqlConnection(getconstr)
			Sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, Sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			' Both values go as VarChar(400); the row count is ignored, and End Using closes the
			' connection.
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.VarChar, 400).Value = parametervalue1
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.VarChar, 400).Value = parametervalue2
			sqlcommand.ExecuteNonQuery()

		End Using
	End Function
	Public Overloads Function Execute(ByVal parametervalue1 As Integer, ByVal parametervalue2 As String, ByVal parameterName1 As String, ByVal parameterName2 As String, ByVal sqlstr As String) As Boolean
		Using Sqlconnection As New SqlConnection(getconstr)
			Sqlconnection.Open()
			Dim sqlcommand As New SqlCommand(sqlstr, Sqlconnection)
			sqlcommand.CommandType = CommandType.StoredProcedure
			'因为ID是int型的
			sqlcommand.Parameters.Add(parameterName1, SqlDbType.Int, 4).Value = parametervalue1
			sqlcommand.Parameters.Add(parameterName2, SqlDbType.VarChar, 400).Value = parametervalue2
			Dim count As Integer = sqlcommand.ExecuteNonQuery()
			Sqlconnection.Close()
			' As above, any row count other than 0, including -1, gives True.
			If count <> Nothing Then

				Return True
			Else
				Return False
			End If

		End Using
	End Function

#End Region

	'密码处理函数

	Public Function hashpassword(ByVal text As String) As String
		' Returns the MD5 digest of text as an upper-case hexadecimal string; userLogin hashes the
		' typed password with this before calling Login, so a stored value only matches if it was
		' produced the same way.
		Return FormsAuthentication.HashPasswordForStoringInConfigFile(text, "md5")
	End Function

	Public Function getconstr() As String
		' Reads the constr key from appSettings on every call, and every database method here
		' opens its connection with this string.
		Return AppSettings("constr")
	End Function

	''' <summary>
	''' Picks the client address for the current web request, so it works only while
	''' HttpContext.Current is set, that is, during request processing.
	''' </summary>
	Public Function GetUserIP() As String
		Dim request As HttpRequest = HttpContext.Current.Request

		'自动判断客户端是否使用封装的代理服务器。
		If request.ServerVariables("HTTP_X_FORWARDED_FOR") = "" Or InStr(request.ServerVariables("HTTP_X_FORWARDED_FOR"), "unknown") > 0 Then
			Return request.ServerVariables("REMOTE_ADDR")
		ElseIf InStr(request.ServerVariables("HTTP_X_FORWARDED_FOR"), ",") > 0 Then
			' With a comma-separated chain the first entry is kept: for "a,b" InStr finds the
			' comma at position 2, and Mid takes 1 character, giving "a".
			Return Mid(request.ServerVariables("HTTP_X_FORWARDED_FOR"), 1, InStr(request.ServerVariables("HTTP_X_FORWARDED_FOR"), ",") - 1)
		ElseIf InStr(request.ServerVariables("HTTP_X_FORWARDED_FOR"), ";") > 0 Then
			' The same extraction handles a semicolon-separated list; a single value with neither
			' separator is returned whole below.
			Return Mid(request.ServerVariables("HTTP_X_FORWARDED_FOR"), 1, InStr(request.ServerVariables("HTTP_X_FORWARDED_FOR"), ";") - 1)
		Else
			Return request.ServerVariables("HTTP_X_FORWARDED_FOR")
		End If
	End Function
	'修改用户信息
	Public Function UpDateUserInfo(ByVal UserName As String, ByVal OldPassWord As String, ByVal NewPassWord As String) As Boolean
		' The procedure reports its outcome through its RETURN value, captured by the ReturnValue
		' parameter; 0 means success, and any other value yields False.
		Using Sqlconnection As New SqlConnection(getconstr)
			Dim Sqlcommand As New SqlCommand("Sp_ChangeUserAccount ", Sqlconnection)
			Sqlcommand.CommandType = CommandType.StoredProcedure
			Dim pra As SqlParameter = Sqlcommand.Parameters.Add("ReturnValue", SqlDbType.Int)
			pra.Direction = ParameterDirection.ReturnValue
			With Sqlcommand.Parameters
				.Add("@UserName", SqlDbType.VarChar, 50).Value = UserName
				.Add("@OldPassWord", SqlDbType.VarChar, 50).Value = OldPassWord
				.Add("@NewPassWord", SqlDbType.VarChar, 50).Value = NewPassWord
			End With
			Sqlconnection.Open()
			Sqlcommand.ExecuteNonQuery()
			' The return value is read after ExecuteNonQuery because return and output parameters
			' are filled only once the command has completed.
			If (Sqlcommand.Parameters("ReturnValue").Value = 0) Then
				Return True
			Else
				Return False
			End If
		End Using
	End Function
	'注册用户执行查询操作
	Public Function Login(ByVal sqlstr As String, ByVal userName As String, ByVal userPsw As String) As Integer
		' Runs the named procedure with the user name and the already hashed password and returns
		' the first column of its first row as the user id, or 0; userLogin treats 0 as a failed
		' login.
		Using Sqlconnection As New SqlConnection(getconstr)
			Sqlconnection.Open()
			Dim SqlCommand1 As New SqlCommand(sqlstr, Sqlconnection)
			SqlCommand1.CommandType = CommandType.StoredProcedure
			' Parameters.Add(name, value) infers the SQL type from the .NET value, here NVarChar
			' for both strings.
			SqlCommand1.Parameters.Add("@userName", userName)
			SqlCommand1.Parameters.Add("@userPsw", userPsw)
			' Convert.ToInt32 turns the Nothing that ExecuteScalar gives for an empty result into
			' 0.
			Dim userId As Integer = Convert.ToInt32(SqlCommand1.ExecuteScalar())
			If SqlCommand1.ExecuteScalar() <> Nothing Then
				Return userId
			Else
				Return 0
			End If
		End Using
	End Function

End Class
