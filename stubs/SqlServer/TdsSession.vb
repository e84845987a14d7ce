' Part of the SQL Server stand-in: one client connection. It reads TDS messages, runs them on its
' own PostgreSQL connection and writes the answers back as TDS tokens.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

Public Class TdsSession

    Private Const PktBatch As Byte = 1, PktRpc As Byte = 3, PktResult As Byte = 4, PktAttention As Byte = 6
    Private Const PktTransaction As Byte = 14, PktLogin7 As Byte = 16, PktPrelogin As Byte = 18
    Private Const DoneMore As Short = 1, DoneError As Short = 2, DoneCount As Short = 16, DoneAttn As Short = 32
    ' Latin1_General_CI_AS (LCID 0x0409), sent with every character column and as the default.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly pgHost As String
    Private ReadOnly pgPort As Integer
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096
    Private transactionId As Long = 0

    Public Sub New(ByVal client As TcpClient, ByVal pgHost As String, ByVal pgPort As Integer)
        Me.client = client
        Me.stream = client.GetStream()
        Me.pgHost = pgHost
        Me.pgPort = pgPort
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg As Byte() = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Only an open transaction is rolled back on a reset request. SQL Server's reset
                ' also clears the rest of the session state, such as temporary tables and SET
                ' options.
                If (status And 8) <> 0 AndAlso transactionId <> 0 Then
                    ' The client reset a pooled connection: an open transaction ends.
                    Execute("ROLLBACK", Nothing)
                    transactionId = 0
                End If
                Select Case type
                    Case PktPrelogin : Send(PktResult, Prelogin())
                    Case PktLogin7
                        If Not Login(msg) Then Exit Do
                    Case PktBatch : Send(PktResult, Batch(msg))
                    Case PktRpc : Send(PktResult, Rpc(msg))
                    Case PktTransaction : Send(PktResult, Transaction(msg))
                    Case PktAttention
                        Dim w As New TokenWriter()
                        ' The attention is acknowledged but cancels nothing, because each request
                        ' has already run to completion before the next message is read. SQL
                        ' Server stops the running request instead.
                        w.Done(&HFD, DoneAttn, 0)
                        Send(PktResult, w.ToArray())
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If pg IsNot Nothing Then pg.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream()
        Do
            Dim header(7) As Byte
            If Not ReadFully(header, 8) Then Return Nothing
            type = header(0)
            If body.Length = 0 Then status = header(1)
            Dim length As Integer = (CInt(header(2)) << 8) Or header(3)
            Dim data(length - 9) As Byte
            If Not ReadFully(data, length - 8) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadFully(ByVal buffer As Byte(), ByVal count As Integer) As Boolean
        Dim read As Integer = 0
        While read < count
            Dim n As Integer = stream.Read(buffer, read, count - read)
            If n <= 0 Then Return False
            read += n
        End While
        Return True
    End Function

    Private Sub Send(ByVal type As Byte, ByVal payload As Byte())
        Dim max As Integer = packetSize - 8, offset As Integer = 0, id As Byte = 1
        Do
            Dim n As Integer = Math.Min(max, payload.Length - offset)
            Dim last As Boolean = offset + n >= payload.Length
            Dim packet(n + 7) As Byte
            packet(0) = type
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And 255)
            packet(6) = id
            Array.Copy(payload, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            offset += n
            id = CByte((id + 1) And 255)
            If last Then Exit Do
        Loop
    End Sub

    ' ---- pre-login and login ----

    Private Function Prelogin() As Byte()
        ' VERSION, ENCRYPTION (not supported), INSTOPT (instance accepted), MARS off.
        Dim options As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 4}
        Dim ms As New MemoryStream()
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            ms.WriteByte(tokens(i))
            ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And 255))
            ms.WriteByte(0) : ms.WriteByte(CByte(options(i).Length))
            offset += options(i).Length
        Next
        ms.WriteByte(255)
        For Each o As Byte() In options
            ms.Write(o, 0, o.Length)
        Next
        Return ms.ToArray()
    End Function

    Private Shared Function LoginString(ByVal msg As Byte(), ByVal at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(msg, at)
        Dim length As Integer = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, offset, length * 2)
    End Function

    Private Function Login(ByVal msg As Byte()) As Boolean
        Dim requested As Integer = BitConverter.ToInt32(msg, 8)
        Dim user As String = LoginString(msg, 40)
        ' TDS hides the password: every byte has its nibbles swapped and is XORed with 0xA5.
        Dim pwOffset As Integer = BitConverter.ToUInt16(msg, 44), pwLength As Integer = BitConverter.ToUInt16(msg, 46)
        Dim pw(pwLength * 2 - 1) As Byte
        For i As Integer = 0 To pw.Length - 1
            Dim b As Integer = msg(pwOffset + i) Xor &HA5
            pw(i) = CByte(((b And 15) << 4) Or (b >> 4))
        Next
        Dim password As String = Encoding.Unicode.GetString(pw)
        Dim database As String = LoginString(msg, 68)
        ' With no database in the login, the user name is used as the database name. SQL Server
        ' would fall back to the login's default database.
        If database = "" Then database = user
        Dim w As New TokenWriter()
        Try
            pg = New NpgsqlConnection(New NpgsqlConnectionStringBuilder With {
                .Host = pgHost, .Port = pgPort, .Username = user, .Password = password, .Database = database}.ConnectionString)
            pg.Open()
        Catch ex As Exception
            w.ErrorToken(18456, 1, 14, "Login failed for user '" & user & "'. " & ex.Message)
            w.Done(&HFD, DoneError, 0)
            Send(PktResult, w.ToArray())
            Return False
        End Try
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        w.EnvChange(1, database, "master")
        w.Byte(&HE3) : w.U16(3 + Collation.Length) : w.Byte(7) : w.Byte(CByte(Collation.Length)) : w.Bytes(Collation) : w.Byte(0)
        w.EnvChange(4, packetSize.ToString(), "4096")
        ' LOGINACK: SQL interface, TDS 7.4, program name and version.
        Dim name As Byte() = Encoding.Unicode.GetBytes("Microsoft SQL Server")
        w.Byte(&HAD) : w.U16(1 + 4 + 1 + name.Length + 4) : w.Byte(1) : w.Bytes(New Byte() {&H74, 0, 0, 4})
        w.Byte(CByte(name.Length \ 2)) : w.Bytes(name) : w.Bytes(New Byte() {15, 0, 7, 208})
        w.Done(&HFD, 0, 0)
        Send(PktResult, w.ToArray())
        Return True
    End Function

    ' ---- requests ----

    Private Shared Function SkipHeaders(ByVal msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function

    ' Runs one request's work; an error becomes an ERROR token and a done token with the error bit.
    Private Shared Function Answer(ByVal doneToken As Byte, ByVal work As Action(Of TokenWriter)) As Byte()
        Dim w As New TokenWriter()
        Try
            work(w)
        Catch ex As Exception
            ' Every failure goes out as error 50000 with state 1 and severity 16, carrying only
            ' the message text. SQL Server sends each error's own number, state and severity.
            w.ErrorToken(50000, 1, 16, ErrorText(ex))
            w.Done(doneToken, DoneError, 0)
        End Try
        Return w.ToArray()
    End Function

    Private Function Batch(ByVal msg As Byte()) As Byte()
        Dim start As Integer = SkipHeaders(msg)
        Dim sql As String = Encoding.Unicode.GetString(msg, start, msg.Length - start)
        Return Answer(&HFD, Sub(w) w.Done(&HFD, DoneCount, Execute(SqlRewriter.Rewrite(sql), Nothing, w, &HFD)))
    End Function

    Private Function Rpc(ByVal msg As Byte()) As Byte()
        Dim r As New TdsReader(msg, SkipHeaders(msg))
        Dim nameLength As Integer = r.U16()
        Dim procName As String = If(nameLength = &HFFFF, "#" & r.U16(), r.Chars(nameLength))
        r.U16() ' option flags
        Dim params As New List(Of RpcParam)
        While r.Position < msg.Length
            params.Add(r.Param())
        End While
        Return Answer(&HFE, Sub(w)
            If procName = "#10" OrElse procName.ToLowerInvariant() = "sp_executesql" Then
                Dim named As New List(Of RpcParam)(params.Skip(2))
                Execute(SqlRewriter.Rewrite(CStr(params(0).Value)), named, w, &HFF)
            Else
                ' A stored procedure is a PostgreSQL function; its output parameters come back
                ' from the columns of its first row that bear their names.
                Dim inputs As New List(Of RpcParam)
                Dim args As New List(Of String)
                For Each p As RpcParam In params
                    If Not p.IsOutput Then
                        p.Name = "@p" & inputs.Count
                        args.Add(p.Name)
                        inputs.Add(p)
                    End If
                Next
                Dim sql As String = "SELECT * FROM " & SqlRewriter.ProcName(procName) & "(" & String.Join(", ", args) & ")"
                Dim outputs As List(Of RpcParam) = params.FindAll(Function(p) p.IsOutput)
                Dim firstRow As Dictionary(Of String, Object) = Nothing
                Execute(sql, inputs, If(outputs.Count = 0, w, Nothing), &HFF, firstRow)
                For i As Integer = 0 To params.Count - 1
                    If Not params(i).IsOutput Then Continue For
                    Dim key As String = params(i).Name.TrimStart("@"c)
                    Dim value As Object = DBNull.Value
                    If firstRow IsNot Nothing AndAlso firstRow.ContainsKey(key) Then value = firstRow(key)
                    w.ReturnValue(i, params(i).Name, value)
                Next
            End If
            w.Byte(&H79) : w.Int(0)
            w.Done(&HFE, 0, 0)
        End Sub)
    End Function

    Private Function Transaction(ByVal msg As Byte()) As Byte()
        Dim r As New TdsReader(msg, SkipHeaders(msg))
        Dim request As Integer = r.U16()
        Return Answer(&HFD, Sub(w)
            Dim descriptor As Byte()
            ' Only begin (5), commit (7) and rollback (8) run anything. Any other request, such as
            ' save (9), gets only the DONE below. The transaction name, isolation level and other
            ' fields after the request type are never read, unlike in SQL Server.
            Select Case request
                Case 5 ' begin
                    Execute("BEGIN", Nothing)
                    transactionId += 1
                    descriptor = BitConverter.GetBytes(transactionId)
                    w.Byte(&HE3) : w.U16(1 + 9 + 1) : w.Byte(8) : w.Byte(8) : w.Bytes(descriptor) : w.Byte(0)
                Case 7, 8 ' commit, rollback
                    Execute(If(request = 7, "COMMIT", "ROLLBACK"), Nothing)
                    descriptor = BitConverter.GetBytes(transactionId)
                    transactionId = 0
                    w.Byte(&HE3) : w.U16(1 + 1 + 9) : w.Byte(CByte(If(request = 7, 9, 10))) : w.Byte(0) : w.Byte(8) : w.Bytes(descriptor)
            End Select
            w.Done(&HFD, 0, 0)
        End Sub)
    End Function

    Private Shared Function ErrorText(ByVal ex As Exception) As String
        Dim pgEx As PostgresException = TryCast(ex, PostgresException)
        Return If(pgEx IsNot Nothing, pgEx.MessageText, ex.Message)
    End Function

    ' Runs sql on PostgreSQL; each result set goes to w (when given) ending with a done token of
    ' doneToken. Returns the rows affected.
    Private Function Execute(ByVal sql As String, ByVal params As List(Of RpcParam),
                             Optional ByVal w As TokenWriter = Nothing, Optional ByVal doneToken As Byte = &HFD) As Long
        Return Execute(sql, params, w, doneToken, Nothing)
    End Function

    Private Function Execute(ByVal sql As String, ByVal params As List(Of RpcParam), ByVal w As TokenWriter,
                             ByVal doneToken As Byte, ByRef firstRow As Dictionary(Of String, Object)) As Long
        Using cmd As New NpgsqlCommand(sql, pg)
            If params IsNot Nothing Then
                For Each p As RpcParam In params
                    Dim np As New NpgsqlParameter With {.ParameterName = p.Name.TrimStart("@"c)}
                    ' Strings and NULLs go untyped, so PostgreSQL converts them as the context needs,
                    ' as SQL Server converts implicitly.
                    If TypeOf p.Value Is String OrElse p.Value Is DBNull.Value Then
                        np.NpgsqlDbType = NpgsqlDbType.Unknown
                        ' Trailing spaces are trimmed from string parameters here. SQL Server
                        ' keeps them when it stores an NVARCHAR value.
                        np.Value = If(TypeOf p.Value Is String, CStr(p.Value).TrimEnd(" "c), p.Value)
                    Else
                        np.Value = p.Value
                    End If
                    cmd.Parameters.Add(np)
                Next
            End If
            Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                Do
                    If reader.FieldCount > 0 Then
                        Dim rows As Long = 0
                        Dim types(reader.FieldCount - 1) As Type
                        For i As Integer = 0 To reader.FieldCount - 1
                            types(i) = reader.GetFieldType(i)
                        Next
                        If w IsNot Nothing Then w.ColMetadata(reader, types)
                        While reader.Read()
                            If firstRow Is Nothing Then
                                firstRow = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                                For i As Integer = 0 To reader.FieldCount - 1
                                    firstRow(reader.GetName(i)) = reader.GetValue(i)
                                Next
                            End If
                            If w IsNot Nothing Then w.Row(reader, types)
                            rows += 1
                        End While
                        If w IsNot Nothing Then w.Done(doneToken, DoneMore Or DoneCount, rows)
                    End If
                Loop While reader.NextResult()
                Return Math.Max(0, reader.RecordsAffected)
            End Using
        End Using
    End Function

End Class

Public Class RpcParam
    Public Name As String
    Public IsOutput As Boolean
    Public Value As Object
End Class
