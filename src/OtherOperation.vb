' Holds helper routines for the pages. Two width-aware string functions count each character as
' one or two units and cut long text with an ellipsis. A set of data methods each open a
' connection from the connection string supplied by EduRes, run one named stored procedure with
' typed parameters, and close it again. The string functions work as a pair: CutString1 measures
' with strlen and only calls gotTopic when the measured width exceeds the limit. The data methods
' share no state beyond the myDb instance, so they can be called in any order.
Imports DAC
Imports System.Data.SqlClient

Imports System.Data
Imports System.Data.OleDb
Public Class OtherOperation
    ''' <summary>
    ''' Used only for getconstr, which each data method calls afresh to build its own connection.
    ''' </summary>
    Dim myDb As New EduRes()
    '功能：截字符串长度
    '返回：截取之后的字符串，小于，原字符串返回原字符串，否则加省略号
    Public Function CutString1(ByVal str As String, ByVal length As Integer) As String
        ' Example: a width of 5 against a length of 10 returns str unchanged. Only wider strings
        ' go through gotTopic, and there the Integer length is passed as its String limit.
        If strlen(str) > length Then
            str = gotTopic(str, length)
        End If
        Return str
    End Function
    '功能：求字符串长度，一个汉字长度等于2
    '返回：字符串长度，类型integer
    Public Function strlen(ByVal str As String) As Integer
        Dim reallen As Integer = 0
        Dim strLength As Integer = 0
        ' Empty or whitespace-only input skips the loop and yields 0.
        If StrComp(Trim(str), "") <> 0 Then
            reallen = Len(Trim(str))
            For i As Integer = 1 To reallen
                ' A negative Asc result counts as width 2 and any other result as 1, so two such
                ' characters plus "ab" give 6.
                If Asc(Mid(str, i, 1)) < 0 Then
                    strLength = strLength + 2
                Else
                    strLength = strLength + 1
                End If
            Next
        End If
        Return strLength
    End Function

    '返回：截取之后的字符串，不小于，原字符串返回原字符串，否则加省略号
    Public Function gotTopic(ByVal str As String, ByVal limit As String) As String

        Dim a As Integer
        '向主调函数返回处理后的字符串
        Dim TempStr As String

        ' i is declared outside the loop so that its value when Exit For runs can be used as the
        ' cut position in Substring.
        Dim length, i As Integer
        length = Len(str)
        Dim iLen As Integer = 0
        For i = 1 To length

            ' Math.Abs folds negative codes into the positive range, so any code above 255 counts
            ' as width 2 and the rest as 1.
            a = Math.Abs(Asc(Mid(str, i, 1)))
            If a > 255 Then '汉字
                iLen = iLen + 2
            Else
                iLen = iLen + 1
            End If


            ' limit is a String that is compared as a number. A Chinese character that would
            ' pass the limit is dropped: a limit of 3 on two Chinese characters keeps one (width 2)
            ' and then adds "...".
            If iLen >= limit Then
                If iLen > limit Then i = i - 1
                ' Example: "abcdef" with limit 4 reaches width 4 at i = 4, keeps "abcd" and
                ' returns "abcd...".
                TempStr = str.Substring(0, i) & "..."
                Exit For
            End If
            ' This is reassigned on every pass that does not hit the limit, so a string that never
            ' reaches the limit comes back whole with a trailing space. An empty string never
            ' enters the loop and returns Nothing.
            TempStr = str & " "
        Next
        Return TempStr

    End Function
    '为待发布的供求信息加载答案编号
    Public Function publishBuyInfo(ByVal userId As Integer)
    End Function
    '为待发布的商品信息加载答案编号
    Public Function publishGoodsInfo(ByVal userId As Integer)
    End Function
    '为待发布的交易指南信息加载答案编号
    Public Function publishTradeGuideInfo(ByVal userId As Integer)
    End Function
    '添加商品小类，参数：商品大类编号，小类名称
    Public Function AddSmallClass(ByVal bigClassId As Integer, ByVal smallClassName As String) As Boolean

        ' The Using block disposes the connection even if a call throws; the explicit Close before
        ' it only ends the connection sooner.
        Using mycon As New SqlClient.SqlConnection(myDb.getconstr)
            '打开数据库，
            mycon.Open()

            Dim comm As New SqlClient.SqlCommand("SH_AddProductSmallClass", mycon)

            comm.CommandType = CommandType.StoredProcedure
            comm.Parameters.Add("@bigClassId", SqlDbType.Int, 4).Value = bigClassId
            comm.Parameters.Add("@smallClassName", SqlDbType.VarChar, 100).Value = smallClassName

            Dim count As Integer = comm.ExecuteNonQuery
            mycon.Close()
            ' The Integer is used as a Boolean, so any nonzero count is success. That includes -1,
            ' which ExecuteNonQuery returns when the procedure reports no row count.
            If count Then
                Return True '修改操作成功
            Else
                Return False
            End If
        End Using
    End Function
    '修改一个商品小类的名称，要求商品小类编号，小类名称,返回一个布尔值
    Public Function UpdateSmallClass(ByVal smallClassId As Integer, ByVal SmallClassName As String) As Boolean
        Using mycon As New SqlClient.SqlConnection(myDb.getconstr)
            '打开数据库，
            mycon.Open()

            Dim comm As New SqlClient.SqlCommand("SH_UpdateProductSmallClass", mycon)

            comm.CommandType = CommandType.StoredProcedure
            comm.Parameters.Add("@smallClassId", SqlDbType.Int, 4).Value = smallClassId
            comm.Parameters.Add("@smallClassName", SqlDbType.VarChar, 100).Value = SmallClassName

            Dim count As Integer = comm.ExecuteNonQuery
            mycon.Close()
            ' As in AddSmallClass, any nonzero row count, -1 included, counts as success.
            If count Then
                Return True '修改操作成功
            Else
                Return False
            End If
        End Using
    End Function

    '添加一个商品大类类型，要求商品大类名称，返回添加的大类编号
    Public Function AddBigClass(ByVal bigClassName As String) As Integer
        Using mycon As New SqlClient.SqlConnection(myDb.getconstr)
            mycon.Open()
            ' ExecuteScalar returns the first column of the first row the procedure produces. CInt
            ' turns a missing result (Nothing) into 0 and throws on a database NULL.
            Dim comm As New SqlClient.SqlCommand("SH_AddProductBigClass", mycon)
            comm.CommandType = CommandType.StoredProcedure
            comm.Parameters.Add("@bigClassName", SqlDbType.VarChar, 50).Value = bigClassName
            '存储过程返回新大类的编号
            Dim bigClassId As Integer = CInt(comm.ExecuteScalar)
            mycon.Close()
            Return bigClassId
        End Using
    End Function
    ''' <summary>
    ''' Adds one link row through SH_addFriendLink and reports success from the row count, the same
    ''' way AddSmallClass does.
    ''' </summary>
    Public Function AddFriendLink(ByVal friendLinkName As String, ByVal friendWebSite As String, ByVal webDescription As String) As Boolean

        Dim constr As String = myDb.getconstr
        '创建一个数据库链接，
        Using mycon As New SqlClient.SqlConnection(constr)
            '链接数据库，
            mycon.Open()
            '创建一个命令对象，myCommand，调用SH_addFriendLink存储过程，
            Dim myCommand As New SqlClient.SqlCommand("SH_addFriendLink", mycon)
            '把一个命令对象的类型设置成存储过程，
            myCommand.CommandType = CommandType.StoredProcedure
            '创建param对象，对于该命令对象的每一个属性添加到存储过程里面的对应参数
            myCommand.Parameters.Add("@friendLinkName ", SqlDbType.NVarChar, 50).Value = friendLinkName
            myCommand.Parameters.Add("@friendWebSite ", SqlDbType.VarChar, 100).Value = friendWebSite
            myCommand.Parameters.Add("@webDescription  ", SqlDbType.VarChar, 500).Value = webDescription
            Dim count As Integer = myCommand.ExecuteNonQuery
            '关闭数据库连接,
            mycon.Close()
            If count Then
                Return True
            Else
                Return False

            End If

        End Using
    End Function
    '添加交易指南信息，参数：（信息标题，发布人编号，信息内容，）返回一个布尔值
    Public Function addTradeGuideInfo(ByVal title As String, ByVal authorName As String, ByVal quoteSite As String, ByVal infoContent As String, ByVal userId As Integer) As Boolean

        ' Besides the title, user id and content listed above, authorName and quoteSite are also
        ' passed. Content goes as a Text parameter with no size set here.
        Dim constr As String = myDb.getconstr
        '创建一个数据库链接，
        Using mycon As New SqlClient.SqlConnection(constr)
            '链接数据库，
            mycon.Open()
            '创建一个命令对象，myCommand，调用SH_addTradeGuideInfo存储过程，
            Dim myCommand As New SqlClient.SqlCommand("SH_addTradeGuideInfo", mycon)
            '把一个命令对象的类型设置成存储过程，
            myCommand.CommandType = CommandType.StoredProcedure
            '创建param对象，对于该命令对象的每一个属性添加到存储过程里面的对应参数
            With myCommand.Parameters
                .Add("@title ", SqlDbType.NVarChar, 100).Value = title
                .Add("@authorName ", SqlDbType.VarChar, 50).Value = authorName
                .Add("@quoteSite  ", SqlDbType.VarChar, 100).Value = quoteSite
                .Add("@content", SqlDbType.Text).Value = infoContent
                .Add("@userId", SqlDbType.Int, 4).Value = userId
            End With
            Dim count As Integer = myCommand.ExecuteNonQuery
            '关闭数据库连接,
            mycon.Close()
            If count Then
                Return True
            Else
                Return False

            End If
        End Using
    End Function
    '通过小类名称，与大类编号查找小类编号,参数：小类名称，大类编号，返回小类编号
    Public Function SmallClassID(ByVal SmallClassName As String, ByVal BigClassId As Integer) As Integer
        ' Stays 0 when the procedure returns no row.
        Dim classId As Integer
        Using mycon As New SqlClient.SqlConnection(myDb.getconstr)
            mycon.Open()
            Dim comm As New SqlClient.SqlCommand("SH_slecetSmallClassIdbyName", mycon)
            comm.CommandType = CommandType.StoredProcedure
            comm.Parameters.Add("@SmallClassName", SqlDbType.VarChar, 100).Value = SmallClassName
            comm.Parameters.Add("@BigClassId", SqlDbType.Int, 4).Value = BigClassId

            Dim dr As SqlDataReader
            ' CloseConnection makes dr.Close also close mycon, so no separate Close is needed
            ' here.
            dr = comm.ExecuteReader(CommandBehavior.CloseConnection)
            ' Every row overwrites classId, so with several matches the first column of the last
            ' row wins. GetInt32 throws if that column is NULL.
            While dr.Read
                classId = dr.GetInt32(0)
            End While
            dr.Close()
            Return classId
        End Using
    End Function

End Class
