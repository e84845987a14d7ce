' Part of the SQL Server stand-in: the few rewrites that let the pages' T-SQL run on PostgreSQL.
'  1. EXEC name args / EXEC [name] args  ->  SELECT * FROM name(args)
'  2. [x] -> "x" outside string literals; dbo. is dropped
'  3. CONVERT(VARCHAR(n), expr, 101) -> to_char(expr, 'MM/DD/YYYY')
' (@name parameters are left as they are: Npgsql sends them as parameters.)
Imports System.Text
Imports System.Text.RegularExpressions

Public Module SqlRewriter

    Private ReadOnly ExecPattern As New Regex("^\s*EXEC(UTE)?\s+\[?([\w.]+?)\]?(\s+(?<args>.*?))?\s*;?\s*$",
                                              RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Private ReadOnly ConvertPattern As New Regex("CONVERT\s*\(\s*N?VARCHAR\s*\(\s*\d+\s*\)\s*,", RegexOptions.IgnoreCase)

    Public Function Rewrite(ByVal sql As String) As String
        Dim m As Match = ExecPattern.Match(sql)
        If m.Success Then
            sql = "SELECT * FROM " & m.Groups(2).Value & "(" & m.Groups("args").Value & ")"
        End If
        sql = OutsideLiterals(sql, Function(part) Regex.Replace(Regex.Replace(part, "\[([^\]]*)\]", """$1"""),
                                                                "\bdbo\.", "", RegexOptions.IgnoreCase))
        Return RewriteConvert(sql)
    End Function

    ' The name of a stored procedure called by RPC, as PostgreSQL finds it.
    Public Function ProcName(ByVal name As String) As String
        Return Regex.Replace(name.Replace("[", "").Replace("]", ""), "\bdbo\.", "", RegexOptions.IgnoreCase)
    End Function

    ' Applies f to every stretch of text that lies outside '...' string literals.
    Private Function OutsideLiterals(ByVal sql As String, ByVal f As Func(Of String, String)) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        While i < sql.Length
            Dim q As Integer = sql.IndexOf("'"c, i)
            If q < 0 Then
                sb.Append(f(sql.Substring(i)))
                Exit While
            End If
            sb.Append(f(sql.Substring(i, q - i)))
            Dim e As Integer = q + 1
            Do
                e = sql.IndexOf("'"c, e)
                If e < 0 Then e = sql.Length - 1 : Exit Do
                If e + 1 < sql.Length AndAlso sql(e + 1) = "'"c Then
                    e += 2
                Else
                    Exit Do
                End If
            Loop
            sb.Append(sql, q, e - q + 1)
            i = e + 1
        End While
        Return sb.ToString()
    End Function

    Private Function RewriteConvert(ByVal sql As String) As String
        Dim m As Match = ConvertPattern.Match(sql)
        While m.Success
            ' Find the expression's end: the last top-level comma before the closing parenthesis.
            Dim depth As Integer = 0, lastComma As Integer = -1, i As Integer = m.Index + m.Length
            Dim inString As Boolean = False
            While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c Then inString = Not inString
                If Not inString Then
                    If c = "("c Then depth += 1
                    If c = ")"c Then
                        If depth = 0 Then Exit While
                        depth -= 1
                    End If
                    If c = ","c AndAlso depth = 0 Then lastComma = i
                End If
                i += 1
            End While
            If i >= sql.Length Then Exit While
            If lastComma > 0 AndAlso sql.Substring(lastComma + 1, i - lastComma - 1).Trim() = "101" Then
                Dim expr As String = sql.Substring(m.Index + m.Length, lastComma - m.Index - m.Length).Trim()
                sql = sql.Substring(0, m.Index) & "to_char(" & expr & ", 'MM/DD/YYYY')" & sql.Substring(i + 1)
            End If
            m = ConvertPattern.Match(sql, m.Index + 1)
        End While
        Return sql
    End Function

End Module
