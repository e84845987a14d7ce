' Part of the SQL Server stand-in: reading RPC parameters and writing TDS tokens.
Imports System.IO
Imports System.Text
Imports Npgsql

''' <summary>
''' Non-Unicode CHAR and VARCHAR bytes are decoded as ISO-8859-1 in Param, whatever the five skipped
''' collation bytes say. SQL Server decodes them in the collation's code page, which for
''' Latin1_General is 1252 and differs from ISO-8859-1 in bytes 0x80 to 0x9F.
''' </summary>
Public Class TdsReader
    Private ReadOnly data As Byte()
    Public Position As Integer

    Public Sub New(ByVal data As Byte(), ByVal position As Integer)
        Me.data = data
        Me.Position = position
    End Sub

    Public Function [Byte]() As Integer
        Position += 1
        Return data(Position - 1)
    End Function

    Public Function U16() As Integer
        Position += 2
        Return BitConverter.ToUInt16(data, Position - 2)
    End Function

    Public Function Chars(ByVal count As Integer) As String
        Position += count * 2
        Return Encoding.Unicode.GetString(data, Position - count * 2, count * 2)
    End Function

    Private Function Take(ByVal count As Integer) As Byte()
        Dim b(count - 1) As Byte
        Array.Copy(data, Position, b, 0, count)
        Position += count
        Return b
    End Function

    ' One RPC parameter: name, status, TYPE_INFO and value.
    Public Function Param() As RpcParam
        Dim p As New RpcParam()
        p.Name = Chars([Byte]())
        p.IsOutput = (([Byte]()) And 1) <> 0
        Dim type As Integer = [Byte]()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F ' INTN, BITN, FLTN, MONEYN, DATETIMN
                [Byte]()
                Dim len As Integer = [Byte]()
                p.Value = If(len = 0, DBNull.Value, FixedValue(type, Take(len)))
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D ' fixed-length types
                Dim len As Integer = Select1(type)
                p.Value = FixedValue(type, Take(len))
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                [Byte]() : [Byte]()
                Dim scale As Integer = [Byte]()
                Dim len As Integer = [Byte]()
                If len = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim sign As Integer = [Byte]()
                    Dim mag(15) As Byte
                    Array.Copy(Take(len - 1), mag, len - 1)
                    Dim d As New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), sign = 0, CByte(scale))
                    p.Value = d
                End If
            Case &H28 ' DATEN
                Dim len As Integer = [Byte]()
                p.Value = If(len = 0, DBNull.Value, CObj(New DateTime(1, 1, 1).AddDays(ThreeBytes(Take(3)))))
            Case &H2A ' DATETIME2N
                Dim scale As Integer = [Byte]()
                Dim len As Integer = [Byte]()
                If len = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim b As Byte() = Take(len)
                    Dim t(7) As Byte
                    Array.Copy(b, t, len - 3)
                    Dim ticks As Long = BitConverter.ToInt64(t, 0) * CLng(Math.Pow(10, 7 - scale))
                    Dim days As Integer = ThreeBytes(New Byte() {b(len - 3), b(len - 2), b(len - 1)})
                    p.Value = New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
                End If
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' character and binary types
                Dim maxLen As Integer = U16()
                Dim unicode As Boolean = (type = &HE7 OrElse type = &HEF)
                Dim binary As Boolean = (type = &HA5 OrElse type = &HAD)
                If Not binary Then Take(5)
                Dim bytes As Byte() = Nothing
                If maxLen = &HFFFF Then
                    Dim total As ULong = BitConverter.ToUInt64(Take(8), 0)
                    If total <> ULong.MaxValue Then
                        Dim ms As New MemoryStream()
                        Do
                            Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
                            If chunk = 0 Then Exit Do
                            ms.Write(Take(chunk), 0, chunk)
                        Loop
                        bytes = ms.ToArray()
                    End If
                Else
                    Dim len As Integer = U16()
                    If len <> &HFFFF Then bytes = Take(len)
                End If
                If bytes Is Nothing Then
                    p.Value = DBNull.Value
                ElseIf binary Then
                    p.Value = bytes
                Else
                    p.Value = If(unicode, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes))
                End If
            Case Else
                ' Any type outside these cases, such as UNIQUEIDENTIFIER (0x24), TIME (0x29) or
                ' DATETIMEOFFSET (0x2B), is rejected here, and SQL Server accepts those types. Rpc
                ' reads parameters before Answer, so this exception reaches Run, which logs it and
                ' closes the connection.
                Throw New NotSupportedException("TDS type 0x" & type.ToString("X2") & " is not supported by this stand-in.")
        End Select
        Return p
    End Function

    Private Shared Function Select1(ByVal type As Integer) As Integer
        Select Case type
            Case &H30, &H32 : Return 1
            Case &H34 : Return 2
            Case &H38, &H3B : Return 4
            Case Else : Return 8
        End Select
    End Function

    Private Shared Function ThreeBytes(ByVal b As Byte()) As Integer
        Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
    End Function

    Private Shared Function FixedValue(ByVal type As Integer, ByVal b As Byte()) As Object
        Select Case type
            Case &H68, &H32 : Return b(0) <> 0
            Case &H6D, &H3B, &H3E
                Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H6F, &H3D
                If b.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10.0 / 3)
            Case &H6E
                Dim v As Long = If(b.Length = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4))
                Return v / 10000D
            Case Else
                Select Case b.Length
                    Case 1 : Return CInt(b(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
        End Select
    End Function
End Class

Public Class TokenWriter
    Private ReadOnly ms As New MemoryStream()

    Public Sub [Byte](ByVal b As Integer)
        ms.WriteByte(CByte(b))
    End Sub

    Public Sub U16(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v)))
    End Sub

    Public Sub Int(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Bytes(ByVal b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub

    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    Private Sub BVarChar(ByVal s As String)
        [Byte](s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        [Byte](&HE3)
        U16(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
        [Byte](type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal rows As Long)
        [Byte](token)
        U16(status)
        U16(0)
        Bytes(BitConverter.GetBytes(rows))
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal state As Integer, ByVal severity As Integer, ByVal text As String)
        ' Every error token carries this fixed server name, an empty procedure name and line
        ' number 1. SQL Server reports its own instance name and the failing procedure and line.
        Dim server As String = "ELEAVE"
        [Byte](&HAA)
        U16(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        Int(number)
        [Byte](state)
        [Byte](severity)
        U16(text.Length)
        Bytes(Encoding.Unicode.GetBytes(text))
        BVarChar(server)
        [Byte](0)
        Int(1)
    End Sub

    ' TYPE_INFO for a .NET type as the stand-in sends it: integers as INTN, bit as BITN, floating
    ' point and decimals as FLTN(8), dates as DATETIMN(8), everything else as NVARCHAR(MAX).
    Private Sub TypeInfo(ByVal t As Type)
        If t Is GetType(Integer) Then
            [Byte](&H26) : [Byte](4)
        ElseIf t Is GetType(Long) Then
            [Byte](&H26) : [Byte](8)
        ElseIf t Is GetType(Short) OrElse t Is GetType(Byte) Then
            [Byte](&H26) : [Byte](2)
        ElseIf t Is GetType(Boolean) Then
            [Byte](&H68) : [Byte](1)
        ElseIf t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) Then
            [Byte](&H6D) : [Byte](8)
        ElseIf t Is GetType(DateTime) OrElse t Is GetType(DateOnly) Then
            [Byte](&H6F) : [Byte](8)
        Else
            [Byte](&HE7) : U16(&HFFFF) : Bytes(New Byte() {&H9, &H4, &HD0, &H0, &H34})
        End If
    End Sub

    Private Sub Value(ByVal t As Type, ByVal v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse v Is DBNull.Value
        If t Is GetType(Integer) OrElse t Is GetType(Long) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) Then
            If isNull Then [Byte](0) : Return
            If t Is GetType(Integer) Then
                [Byte](4) : Int(CInt(v))
            ElseIf t Is GetType(Long) Then
                [Byte](8) : Bytes(BitConverter.GetBytes(CLng(v)))
            Else
                [Byte](2) : Bytes(BitConverter.GetBytes(CShort(v)))
            End If
        ElseIf t Is GetType(Boolean) Then
            If isNull Then [Byte](0) : Return
            [Byte](1) : [Byte](If(CBool(v), 1, 0))
        ElseIf t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) Then
            If isNull Then [Byte](0) : Return
            [Byte](8) : Bytes(BitConverter.GetBytes(CDbl(v)))
        ElseIf t Is GetType(DateTime) OrElse t Is GetType(DateOnly) Then
            If isNull Then [Byte](0) : Return
            Dim d As DateTime = If(TypeOf v Is DateOnly, CType(v, DateOnly).ToDateTime(TimeOnly.MinValue), CDate(v))
            [Byte](8)
            Int(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
            Bytes(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10))))
        Else
            If isNull Then Bytes(BitConverter.GetBytes(ULong.MaxValue)) : Return
            Dim s As String = If(TypeOf v Is TimeSpan, CType(v, TimeSpan).ToString("hh\:mm\:ss"),
                                If(TypeOf v Is TimeOnly, CType(v, TimeOnly).ToString("HH:mm:ss"), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
            Dim b As Byte() = Encoding.Unicode.GetBytes(s)
            Bytes(BitConverter.GetBytes(CULng(b.Length)))
            If b.Length > 0 Then Int(b.Length) : Bytes(b)
            Int(0)
        End If
    End Sub

    Public Sub ColMetadata(ByVal reader As NpgsqlDataReader, ByVal types As Type())
        [Byte](&H81)
        U16(types.Length)
        For i As Integer = 0 To types.Length - 1
            Int(0)
            ' Each column gets user type 0 and flags 1, which marks it nullable, whatever the
            ' PostgreSQL column allows. SQL Server sets these from the column definition.
            U16(1)
            TypeInfo(types(i))
            BVarChar(reader.GetName(i))
        Next
    End Sub

    Public Sub Row(ByVal reader As NpgsqlDataReader, ByVal types As Type())
        [Byte](&HD1)
        For i As Integer = 0 To types.Length - 1
            Value(types(i), reader.GetValue(i))
        Next
    End Sub

    Public Sub ReturnValue(ByVal ordinal As Integer, ByVal name As String, ByVal v As Object)
        Dim t As Type = If(v Is Nothing OrElse v Is DBNull.Value, GetType(String), v.GetType())
        [Byte](&HAC)
        U16(ordinal)
        BVarChar(name)
        [Byte](1)
        Int(0)
        U16(1)
        TypeInfo(t)
        Value(t, v)
    End Sub
End Class
