' Stand-in for the ADODB COM library (Microsoft ActiveX Data Objects), which cannot be had here:
' only the members the pages call, with ADO's enum numbers, handing the work on to
' System.Data.SqlClient. Recordsets are client-side: all rows are loaded when a command runs.
Namespace ADODB

    Public Enum DataTypeEnum
        adInteger = 3
        adBoolean = 11
        adChar = 129
        adVarChar = 200
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
        adParamOutput = 2
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
        adCmdStoredProc = 4
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Public Property ConnectionString As String = ""
        Public Property CommandTimeout As Integer = 30
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseClient
        Friend SqlConn As SqlConnection
        Friend SqlTrans As SqlTransaction

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If SqlConn IsNot Nothing AndAlso SqlConn.State = ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        ' Turns the OLE DB form (Provider=SQLOLEDB.1;Password=..;User ID=..;Initial Catalog=..;Data Source=..)
        ' into a SqlClient connection string.
        Public Sub Open()
            Dim b As New SqlConnectionStringBuilder()
            For Each part As String In ConnectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim value As String = part.Substring(eq + 1).Trim()
                ' Keys other than these four, Provider among them, are dropped, so the provider
                ' named in the string has no effect here, unlike ADO.
                Select Case part.Substring(0, eq).Trim().ToLowerInvariant()
                    Case "password", "pwd" : b.Password = value
                    Case "user id", "uid" : b.UserID = value
                    Case "initial catalog", "database" : b.InitialCatalog = value
                    Case "data source", "server" : b.DataSource = value
                End Select
            Next
            SqlConn = New SqlConnection(b.ConnectionString)
            SqlConn.Open()
        End Sub

        Public Sub Close()
            If SqlConn IsNot Nothing Then SqlConn.Close()
            SqlConn = Nothing
            SqlTrans = Nothing
        End Sub

        Public Function Execute(ByVal CommandText As String) As Recordset
            Dim cmd As New Command()
            cmd.ActiveConnection = Me
            cmd.CommandText = CommandText
            Return cmd.Execute()
        End Function

        Public Sub BeginTrans()
            SqlTrans = SqlConn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If SqlTrans Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
            SqlTrans.Commit()
            SqlTrans = Nothing
        End Sub

        Public Sub RollbackTrans()
            If SqlTrans Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
            SqlTrans.Rollback()
            SqlTrans = Nothing
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object = DBNull.Value
    End Class

    Public Class Parameters
        Private ReadOnly items As New List(Of Parameter)

        Public Sub Append(ByVal p As Parameter)
            items.Add(p)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Parameter
            Get
                If TypeOf index Is String Then
                    ' An unknown name gives Nothing in this stub, unlike ADO, which raises an
                    ' error.
                    Return items.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                End If
                Return items(CInt(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters()

        Public Function CreateParameter(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Direction As ParameterDirectionEnum,
                                        Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size,
                                       .Value = If(Value Is Nothing, DBNull.Value, Value)}
        End Function

        Private Shared Function SqlType(ByVal t As DataTypeEnum) As SqlDbType
            Select Case t
                Case DataTypeEnum.adInteger : Return SqlDbType.Int
                Case DataTypeEnum.adBoolean : Return SqlDbType.Bit
                Case DataTypeEnum.adChar : Return SqlDbType.Char
                Case DataTypeEnum.adVarWChar : Return SqlDbType.NVarChar
                Case Else : Return SqlDbType.VarChar
            End Select
        End Function

        Public Function Execute() As Recordset
            Dim conn As Connection = ActiveConnection
            Dim sql As New SqlCommand() With {.Connection = conn.SqlConn, .Transaction = conn.SqlTrans,
                                              .CommandTimeout = conn.CommandTimeout}
            Dim text As String = CommandText
            Dim bound As New List(Of SqlParameter)
            If CommandType = CommandTypeEnum.adCmdStoredProc Then
                sql.CommandType = System.Data.CommandType.StoredProcedure
            Else
                ' Each ? placeholder outside string literals takes the next parameter, in order.
                Dim sb As New System.Text.StringBuilder()
                Dim inString As Boolean = False
                Dim n As Integer = 0
                For Each c As Char In text
                    If c = "'"c Then inString = Not inString
                    If c = "?"c AndAlso Not inString Then
                        sb.Append("@p" & n)
                        n += 1
                    Else
                        sb.Append(c)
                    End If
                Next
                text = sb.ToString()
            End If
            sql.CommandText = text
            For i As Integer = 0 To Parameters.Count - 1
                Dim p As Parameter = Parameters(i)
                Dim sp As New SqlParameter(If(CommandType = CommandTypeEnum.adCmdStoredProc, p.Name, "@p" & i), SqlType(p.Type))
                If p.Size > 0 Then sp.Size = p.Size
                sp.Direction = If(p.Direction = ParameterDirectionEnum.adParamOutput, System.Data.ParameterDirection.Output, System.Data.ParameterDirection.Input)
                If p.Direction = ParameterDirectionEnum.adParamInput Then sp.Value = If(p.Value Is Nothing, DBNull.Value, p.Value)
                sql.Parameters.Add(sp)
                bound.Add(sp)
            Next
            Dim table As New DataTable()
            Using reader As SqlDataReader = sql.ExecuteReader()
                table.Load(reader)
            End Using
            For i As Integer = 0 To Parameters.Count - 1
                If Parameters(i).Direction = ParameterDirectionEnum.adParamOutput Then Parameters(i).Value = bound(i).Value
            Next
            Return New Recordset(table)
        End Function
    End Class

    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class Fields
        Private ReadOnly owner As Recordset

        Friend Sub New(ByVal rs As Recordset)
            owner = rs
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Return owner.GetField(index)
            End Get
        End Property
    End Class

    Public Class Recordset
        Private table As DataTable
        Private position As Integer

        Public Sub New()
            table = New DataTable()
        End Sub

        Friend Sub New(ByVal t As DataTable)
            table = t
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Return GetField(index)
            End Get
        End Property

        Friend Function GetField(ByVal index As Object) As Field
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            ' DataTable looks names up without regard to case, as ADO does.
            Dim col As DataColumn = If(TypeOf index Is String, table.Columns(CStr(index)), table.Columns(CInt(index)))
            If col Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            ' The Field holds a copy of the cell, so assigning its Value changes nothing in the
            ' row, unlike ADO, where a field's Value can be written.
            Return New Field With {.Name = col.ColumnName, .Value = table.Rows(position)(col)}
        End Function

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True.")
            position += 1
        End Sub

        Public Sub MoveLast()
            ' On an empty recordset this leaves position 0 with EOF true and no error, unlike ADO,
            ' which raises an error when MoveLast is called with no records.
            position = Math.Max(0, table.Rows.Count - 1)
        End Sub

        ' ADO's array is (field, record), from the current record to the end; at EOF it fails.
        Public Function GetRows() As Object(,)
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True.")
            Dim rows As Integer = table.Rows.Count - position
            Dim result(table.Columns.Count - 1, rows - 1) As Object
            For r As Integer = 0 To rows - 1
                For c As Integer = 0 To table.Columns.Count - 1
                    result(c, r) = table.Rows(position + r)(c)
                Next
            Next
            position = table.Rows.Count
            Return result
        End Function

        Public Sub Close()
            ' A closed recordset here reads as an empty one with EOF true, unlike ADO, where using
            ' a closed Recordset raises an error.
            table = New DataTable()
            position = 0
        End Sub
    End Class
End Namespace
