' Stand-in for SQL Server, which can't be had here. It listens on 127.0.0.1:1433, speaks SQL Server's
' wire protocol (TDS 7.4, without encryption) and hands every SQL batch and procedure call to MariaDB,
' logging in there with the client's own user name, password and database.
' Usage: SqlServer [port] [MariaDB connection string without user, password and database]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports MySqlConnector

Module Program
    Sub Main(ByVal args As String())
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        Dim backend As String = If(args.Length > 1, args(1), "Server=127.0.0.1;Port=3306")
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, backend)
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub
End Module

Public Class TdsSession
    ' Message types and tokens of the protocol.
    Const SqlBatch As Byte = 1, Rpc As Byte = 3, Reply As Byte = 4, Attention As Byte = 6, Login7 As Byte = &H10, PreLogin As Byte = &H12
    Const DoneToken As Byte = &HFD, DoneProc As Byte = &HFE, DoneInProc As Byte = &HFF
    Const DoneMore As Integer = 1, DoneError As Integer = 2, DoneCount As Integer = &H10, DoneAttn As Integer = &H20
    Const CmdSelect As Integer = &HC1, CmdInsert As Integer = &HC3
    ' Chinese_PRC_CI_AS: LCID 0x0804, ignore case, kana and width.
    Shared ReadOnly Collation As Byte() = {&H4, &H8, &HD0, &H0, &H0}

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly backend As String
    Private db As MySqlConnection
    Private packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal backend As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.backend = backend
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim payload As Byte() = ReadMessage(type)
                If payload Is Nothing Then Exit Do
                Select Case type
                    ' The reply tells the client that encryption is not supported, so the Login7
                    ' message and its password arrive in clear, whereas SQL Server with encryption
                    ' off still encrypts the login packet.
                    Case PreLogin : Send(PreLoginReply())
                    Case Login7 : Send(Login(payload))
                    Case SqlBatch : Send(Batch(payload))
                    Case Rpc : Send(CallProcedure(payload))
                    Case Attention
                        Dim w As New BinaryWriter(New MemoryStream())
                        WriteDone(w, DoneToken, DoneAttn, 0, 0)
                        Send(w)
                    Case Else
                        Exit Do
                End Select
            Loop
        Catch ex As IOException
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ' Reads one whole message (its packets up to the one marked last); Nothing when the client is gone.
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim body As Byte() = ReadExactly(length - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ' Sends a reply in packets no larger than the agreed packet size.
    Private Sub Send(ByVal w As BinaryWriter)
        Dim data As Byte() = CType(w.BaseStream, MemoryStream).ToArray()
        Dim room As Integer = packetSize - 8
        Dim offset As Integer = 0
        Dim id As Integer = 1
        Do
            Dim size As Integer = Math.Min(room, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim length As Integer = size + 8
            Dim header As Byte() = {Reply, CByte(If(last, 1, 0)), CByte(length \ 256), CByte(length Mod 256), 0, 0, CByte(id Mod 256), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            id += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Function PreLoginReply() As BinaryWriter
        ' Options: version, encryption (not supported), instance, thread id, MARS.
        Dim sizes As Integer() = {6, 1, 1, 4, 1}
        Dim w As New BinaryWriter(New MemoryStream())
        Dim offset As Integer = sizes.Length * 5 + 1
        For i As Integer = 0 To sizes.Length - 1
            w.Write(CByte(i))
            w.Write(CByte(offset \ 256)) : w.Write(CByte(offset Mod 256))
            w.Write(CByte(0)) : w.Write(CByte(sizes(i)))
            offset += sizes(i)
        Next
        w.Write(CByte(&HFF))
        w.Write(New Byte() {11, 0, 0, 0, 0, 0, 2, 0, 0, 0, 0, 0, 0})
        Return w
    End Function

    Private Function Login(ByVal p As Byte()) As BinaryWriter
        Dim w As New BinaryWriter(New MemoryStream())
        Dim requested As Integer = BitConverter.ToInt32(p, 8)
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        Dim user As String = LoginField(p, 40)
        Dim pwd As Byte() = New Byte(BitConverter.ToUInt16(p, 46) * 2 - 1) {}
        Array.Copy(p, BitConverter.ToUInt16(p, 44), pwd, 0, pwd.Length)
        For i As Integer = 0 To pwd.Length - 1
            Dim b As Integer = pwd(i) Xor &HA5
            pwd(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next
        Dim database As String = LoginField(p, 68)
        Dim settings As New MySqlConnectionStringBuilder(backend)
        settings.UserID = user
        settings.Password = Encoding.Unicode.GetString(pwd)
        settings.Database = database
        settings.CharacterSet = "utf8mb4"
        Try
            db = New MySqlConnection(settings.ConnectionString)
            db.Open()
        Catch ex As MySqlException
            ' The user name and password are checked by MariaDB, not against SQL Server logins; a
            ' failure keeps SQL Server's error number 18456 but has MariaDB's own message appended
            ' to the text.
            WriteError(w, 18456, "Login failed for user '" & user & "'. " & ex.Message)
            WriteDone(w, DoneToken, DoneError, 0, 0)
            Return w
        End Try
        WriteEnvChange(w, 1, Encoding.Unicode.GetBytes(database), Encoding.Unicode.GetBytes("master"), True)
        WriteEnvChange(w, 7, Collation, New Byte() {}, False)
        ' LOGINACK: SQL interface, TDS 7.4, program name and version.
        Dim ack As New BinaryWriter(New MemoryStream())
        ack.Write(CByte(1))
        ack.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarChar(ack, "Microsoft SQL Server")
        ack.Write(New Byte() {11, 0, 0, 0})
        Dim ackBytes As Byte() = CType(ack.BaseStream, MemoryStream).ToArray()
        w.Write(CByte(&HAD)) : w.Write(CUShort(ackBytes.Length)) : w.Write(ackBytes)
        WriteEnvChange(w, 4, Encoding.Unicode.GetBytes(packetSize.ToString()), Encoding.Unicode.GetBytes("4096"), True)
        WriteDone(w, DoneToken, 0, 0, 0)
        Return w
    End Function

    Private Shared Function LoginField(ByVal p As Byte(), ByVal at As Integer) As String
        Return Encoding.Unicode.GetString(p, BitConverter.ToUInt16(p, at), BitConverter.ToUInt16(p, at + 2) * 2)
    End Function

    Private Function Batch(ByVal p As Byte()) As BinaryWriter
        Dim start As Integer = BitConverter.ToInt32(p, 0)
        Dim sql As String = Encoding.Unicode.GetString(p, start, p.Length - start)
        Dim w As New BinaryWriter(New MemoryStream())
        Try
            Using cmd As New MySqlCommand(sql, db)
                Dim affected As Integer = WriteResults(w, cmd, DoneToken)
                WriteDone(w, DoneToken, If(affected >= 0, DoneCount, 0), CmdInsert, affected)
            End Using
        Catch ex As MySqlException
            ' Error numbers passed on here are MariaDB's, not SQL Server's, and every error goes
            ' out with class 16 and state 1, so SqlException.Number and Class differ from what SQL
            ' Server reports for the same fault.
            WriteError(w, ex.Number, ex.Message)
            WriteDone(w, DoneToken, DoneError, 0, 0)
        End Try
        Return w
    End Function

    ' An RPC names a procedure; its parameters are matched by name to the routine's own.
    Private Function CallProcedure(ByVal p As Byte()) As BinaryWriter
        Dim r As New BinaryReader(New MemoryStream(p))
        r.BaseStream.Position = BitConverter.ToInt32(p, 0)
        Dim nameLength As Integer = r.ReadUInt16()
        Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2)).Trim()
        r.ReadUInt16()
        Dim w As New BinaryWriter(New MemoryStream())
        Try
            Dim sent As New Dictionary(Of String, Object)
            While r.BaseStream.Position < p.Length
                Dim paramName As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte()
                ' Parameters sent without a name all land under the key "", so none binds to a
                ' routine parameter, unlike SQL Server, which binds unnamed RPC parameters by
                ' position; the status byte read just above is ignored, so output parameters are
                ' never sent back, while SQL Server returns them.
                sent(Normalize(paramName)) = ReadValue(r)
            End While
            Dim isFunction As Boolean = False
            Dim names As New List(Of String)
            Using look As New MySqlCommand("SELECT r.ROUTINE_TYPE, p.PARAMETER_NAME FROM information_schema.ROUTINES r " &
                    "LEFT JOIN information_schema.PARAMETERS p ON p.SPECIFIC_SCHEMA = r.ROUTINE_SCHEMA AND p.SPECIFIC_NAME = r.SPECIFIC_NAME AND p.ORDINAL_POSITION > 0 " &
                    "WHERE r.ROUTINE_SCHEMA = DATABASE() AND r.ROUTINE_NAME = @name ORDER BY p.ORDINAL_POSITION", db)
                look.Parameters.AddWithValue("@name", name)
                Using reader As MySqlDataReader = look.ExecuteReader()
                    While reader.Read()
                        ' A name with no routine in the current database leaves names empty and
                        ' isFunction False, so it becomes an argument-free CALL and MariaDB's
                        ' error comes back rather than SQL Server's error 2812.
                        isFunction = reader.GetString(0) = "FUNCTION"
                        If Not reader.IsDBNull(1) Then names.Add(reader.GetString(1))
                    End While
                End Using
            End Using
            Dim status As Integer = 0
            Using cmd As New MySqlCommand()
                cmd.Connection = db
                Dim placeholders As New List(Of String)
                For i As Integer = 0 To names.Count - 1
                    Dim value As Object = Nothing
                    sent.TryGetValue(Normalize(names(i)), value)
                    ' A routine parameter the client did not send is passed as NULL, where SQL
                    ' Server uses the parameter's declared default or fails when the parameter has
                    ' none.
                    cmd.Parameters.AddWithValue("@p" & i, If(value, DBNull.Value))
                    placeholders.Add("@p" & i)
                Next
                Dim target As String = "`" & name.Replace("`", "``") & "`(" & String.Join(",", placeholders) & ")"
                If isFunction Then
                    cmd.CommandText = "SELECT " & target
                    status = Convert.ToInt32(cmd.ExecuteScalar())
                    WriteDone(w, DoneInProc, DoneMore Or DoneCount, CmdInsert, 1)
                Else
                    cmd.CommandText = "CALL " & target
                    Dim affected As Integer = WriteResults(w, cmd, DoneInProc)
                    If affected >= 0 Then WriteDone(w, DoneInProc, DoneMore Or DoneCount, CmdInsert, affected)
                End If
            End Using
            ' For a procedure the return status sent here is always 0, while SQL Server sends the
            ' value of the procedure's RETURN statement; for a function it is the function's
            ' result.
            w.Write(CByte(&H79)) : w.Write(status)
            WriteDone(w, DoneProc, 0, 0, 0)
        Catch ex As MySqlException
            WriteError(w, ex.Number, ex.Message)
            WriteDone(w, DoneProc, DoneError, 0, 0)
        Catch ex As NotSupportedException
            WriteError(w, 50000, ex.Message)
            WriteDone(w, DoneProc, DoneError, 0, 0)
        End Try
        Return w
    End Function

    Private Shared Function Normalize(ByVal name As String) As String
        Return name.Trim().TrimStart("@"c).Trim().ToLowerInvariant()
    End Function

    ' Reads one parameter's TYPE_INFO and value: int, bit, float, the string types and text.
    Private Shared Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D ' INTN, BITN, FLTN
                r.ReadByte()
                Dim length As Integer = r.ReadByte()
                Select Case length
                    Case 0 : Return Nothing
                    Case 1 : Return If(type = &H68, CObj(r.ReadByte() <> 0), CObj(CInt(r.ReadByte())))
                    Case 2 : Return CInt(r.ReadInt16())
                    Case 4 : Return If(type = &H6D, CObj(CDbl(r.ReadSingle())), CObj(r.ReadInt32()))
                    Case Else : Return If(type = &H6D, CObj(r.ReadDouble()), CObj(r.ReadInt64()))
                End Select
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim maxLength As Integer = r.ReadUInt16()
                Dim text As Encoding = TextEncoding(type, r.ReadBytes(5))
                If maxLength = &HFFFF Then
                    Dim total As ULong = r.ReadUInt64()
                    If total = ULong.MaxValue Then Return Nothing
                    Dim data As New MemoryStream()
                    Do
                        Dim chunk As Integer = r.ReadInt32()
                        If chunk = 0 Then Exit Do
                        data.Write(r.ReadBytes(chunk), 0, chunk)
                    Loop
                    Return text.GetString(data.ToArray())
                End If
                Dim length As Integer = r.ReadUInt16()
                If length = &HFFFF Then Return Nothing
                Return text.GetString(r.ReadBytes(length))
            Case &H23, &H63 ' TEXT, NTEXT
                r.ReadInt32()
                Dim text As Encoding = TextEncoding(type, r.ReadBytes(5))
                Dim length As Integer = r.ReadInt32()
                If length = -1 Then Return Nothing
                Return text.GetString(r.ReadBytes(length))
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not supported by the SQL Server stand-in.")
        End Select
    End Function

    ' Unicode for the N types, else the ANSI code page of the collation's LCID.
    Private Shared Function TextEncoding(ByVal type As Byte, ByVal collation As Byte()) As Encoding
        If type = &HE7 OrElse type = &HEF OrElse type = &H63 Then Return Encoding.Unicode
        Dim lcid As Integer = BitConverter.ToInt32(collation, 0) And &HFFFFF
        Return Encoding.GetEncoding(New Globalization.CultureInfo(lcid).TextInfo.ANSICodePage)
    End Function

    ' Writes every result set of the command; returns the rows it changed, or -1.
    Private Shared Function WriteResults(ByVal w As BinaryWriter, ByVal cmd As MySqlCommand, ByVal done As Byte) As Integer
        Using reader As MySqlDataReader = cmd.ExecuteReader()
            Do
                If reader.FieldCount > 0 Then
                    Dim types(reader.FieldCount - 1) As Type
                    w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
                    For i As Integer = 0 To reader.FieldCount - 1
                        types(i) = reader.GetFieldType(i)
                        w.Write(0) : w.Write(CUShort(1))
                        WriteTypeInfo(w, types(i))
                        WriteBVarChar(w, reader.GetName(i))
                    Next
                    Dim rows As Integer = 0
                    While reader.Read()
                        w.Write(CByte(&HD1))
                        For i As Integer = 0 To reader.FieldCount - 1
                            WriteValue(w, types(i), If(reader.IsDBNull(i), Nothing, reader.GetValue(i)))
                        Next
                        rows += 1
                    End While
                    WriteDone(w, done, DoneMore Or DoneCount, CmdSelect, rows)
                End If
            Loop While reader.NextResult()
            Return reader.RecordsAffected
        End Using
    End Function

    Private Shared Function SizeOf(ByVal t As Type) As Integer
        If t Is GetType(Integer) OrElse t Is GetType(Single) Then Return 4
        If t Is GetType(Short) OrElse t Is GetType(Byte) OrElse t Is GetType(SByte) Then Return 2
        If t Is GetType(Boolean) Then Return 1
        Return 8
    End Function

    Private Shared Function IsInteger(ByVal t As Type) As Boolean
        Return t Is GetType(Integer) OrElse t Is GetType(Long) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) OrElse
            t Is GetType(SByte) OrElse t Is GetType(UShort) OrElse t Is GetType(UInteger) OrElse t Is GetType(ULong)
    End Function

    ' Ints as int of their size, float, bit and datetime as such, all else as nvarchar(max).
    Private Shared Sub WriteTypeInfo(ByVal w As BinaryWriter, ByVal t As Type)
        If IsInteger(t) Then
            w.Write(CByte(&H26)) : w.Write(CByte(SizeOf(t)))
        ElseIf t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) Then
            w.Write(CByte(&H6D)) : w.Write(CByte(SizeOf(t)))
        ElseIf t Is GetType(Boolean) Then
            w.Write(CByte(&H68)) : w.Write(CByte(1))
        ElseIf t Is GetType(DateTime) Then
            w.Write(CByte(&H6F)) : w.Write(CByte(8))
        Else
            w.Write(CByte(&HE7)) : w.Write(CUShort(&HFFFF)) : w.Write(Collation)
        End If
    End Sub

    Private Shared Sub WriteValue(ByVal w As BinaryWriter, ByVal t As Type, ByVal value As Object)
        If IsInteger(t) OrElse t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) OrElse t Is GetType(Boolean) OrElse t Is GetType(DateTime) Then
            If value Is Nothing Then w.Write(CByte(0)) : Return
            w.Write(CByte(SizeOf(t)))
        End If
        If IsInteger(t) Then
            Select Case SizeOf(t)
                Case 2 : w.Write(Convert.ToInt16(value))
                Case 4 : w.Write(Convert.ToInt32(value))
                Case Else : w.Write(Convert.ToInt64(value))
            End Select
        ElseIf t Is GetType(Single) Then
            w.Write(CSng(value))
        ElseIf t Is GetType(Double) OrElse t Is GetType(Decimal) Then
            w.Write(Convert.ToDouble(value))
        ElseIf t Is GetType(Boolean) Then
            w.Write(CByte(If(CBool(value), 1, 0)))
        ElseIf t Is GetType(DateTime) Then
            Dim d As DateTime = CDate(value)
            w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
            w.Write(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
        ElseIf value Is Nothing Then
            w.Write(ULong.MaxValue)
        Else
            Dim data As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
            w.Write(CULng(data.Length))
            If data.Length > 0 Then w.Write(data.Length) : w.Write(data)
            w.Write(0)
        End If
    End Sub

    Private Shared Sub WriteDone(ByVal w As BinaryWriter, ByVal token As Byte, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(command)) : w.Write(count)
    End Sub

    Private Shared Sub WriteError(ByVal w As BinaryWriter, ByVal number As Integer, ByVal message As String)
        Dim e As New BinaryWriter(New MemoryStream())
        e.Write(number) : e.Write(CByte(1)) : e.Write(CByte(16))
        e.Write(CUShort(message.Length)) : e.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(e, "mirerix") : WriteBVarChar(e, "") : e.Write(1)
        Dim data As Byte() = CType(e.BaseStream, MemoryStream).ToArray()
        w.Write(CByte(&HAA)) : w.Write(CUShort(data.Length)) : w.Write(data)
    End Sub

    ' ENVCHANGE: the new and old values, as B_VARCHAR (length in characters) or B_VARBYTE.
    Private Shared Sub WriteEnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte(), ByVal chars As Boolean)
        Dim unit As Integer = If(chars, 2, 1)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + newValue.Length + oldValue.Length))
        w.Write(type)
        w.Write(CByte(newValue.Length \ unit)) : w.Write(newValue)
        w.Write(CByte(oldValue.Length \ unit)) : w.Write(oldValue)
    End Sub

    Private Shared Sub WriteBVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
    End Sub
End Class
