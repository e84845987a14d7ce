' Stand-in for Microsoft SQL Server, which cannot be had here. It listens on 127.0.0.1 and speaks
' as much TDS 7.4 as System.Data.SqlClient uses (pre-login without encryption, login, SQL batches,
' RPC calls, transactions, errors), and runs every batch on PostgreSQL through Npgsql, logging in
' there with the user, password and database that the client gave. The only SQL rewrites are the
' ones in SqlRewriter.vb.
'
' Usage: SqlServer <port> [postgres host] [postgres port]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 14330)
        Dim pgHost As String = If(args.Length > 1, args(1), "127.0.0.1")
        Dim pgPort As Integer = If(args.Length > 2, Integer.Parse(args(2)), 5432)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & ", PostgreSQL at " & pgHost & ":" & pgPort)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim session As New TdsSession(client, pgHost, pgPort)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

End Module
