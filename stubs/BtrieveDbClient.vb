' Stand-in for BTClientLib.BtrieveDbClient, the terminal's SQL client of the record engine.
' It hands the SQL on to MariaDB through MySqlConnector. As the old engine's key look-ups did, a WHERE term
' whose value is all blanks leaves that field open, and SELECT rows come back in the order of the key the WHERE
' names (its fields in the order written), then of the table's key 0.
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace BTClientLib

    Public Class BtrieveDbClient

        Private Shared mstrConn As String
        Private Shared ReadOnly mobjKeys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly mobjBlank As New Regex("\b\w+\s*=\s*' *'(?!')", RegexOptions.Compiled)
        Private Shared ReadOnly mobjWhere As New Regex("\bwhere\b", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        Public Sub New(ByVal server As String, ByVal port As Integer, ByVal database As String)
            mstrConn = New MySqlConnectionStringBuilder With {
                .Server = server.Trim, .Port = CUInt(port), .Database = database.Trim,
                .UserID = "terminal", .CharacterSet = "utf8mb4", .AllowUserVariables = True}.ConnectionString
        End Sub

        ''' <summary>Runs a SELECT (values, if any, as @p0, @p1 ...); one case-insensitive dictionary per row, in key order.</summary>
        Public Shared Function Query(ByVal sql As String, ParamArray values() As Object) As List(Of Dictionary(Of String, String))
            Dim result As New List(Of Dictionary(Of String, String))
            Using con As New MySqlConnection(mstrConn)
                con.Open()
                Using cmd As New MySqlCommand(KeyOrder(con, OpenBlankKeys(sql), sql), con)
                    AddValues(cmd, values)
                    Using rd = cmd.ExecuteReader()
                        While rd.Read()
                            Dim row As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                            For i As Integer = 0 To rd.FieldCount - 1
                                row(rd.GetName(i)) = If(rd.IsDBNull(i), "", Convert.ToString(rd.GetValue(i)))
                            Next
                            result.Add(row)
                        End While
                    End Using
                End Using
            End Using
            Return result
        End Function

        ''' <summary>Runs an INSERT, UPDATE or DELETE (values, if any, as @p0, @p1 ...); returns the rows it matched.</summary>
        Public Shared Function Execute(ByVal sql As String, ParamArray values() As Object) As Integer
            Using con As New MySqlConnection(mstrConn)
                con.Open()
                Using cmd As New MySqlCommand(OpenBlankKeys(sql), con)
                    AddValues(cmd, values)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Private Shared Sub AddValues(ByVal cmd As MySqlCommand, ByVal values() As Object)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
        End Sub

        ' A term "field = '   '" after WHERE becomes "1=1", so that field is not part of the key looked up.
        Private Shared Function OpenBlankKeys(ByVal sql As String) As String
            Dim m = mobjWhere.Match(sql)
            If Not m.Success Then Return sql
            Return sql.Substring(0, m.Index) & mobjBlank.Replace(sql.Substring(m.Index), "1=1")
        End Function

        ' Appends ORDER BY the fields of the WHERE as written (the key looked up), then the primary key of the table.
        Private Shared Function KeyOrder(ByVal con As MySqlConnection, ByVal sql As String, ByVal keyed As String) As String
            Dim m = Regex.Match(sql, "^\s*select\s.*?\sfrom\s+(\w+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success OrElse Regex.IsMatch(sql, "\border\s+by\b", RegexOptions.IgnoreCase) Then Return sql
            Dim table = m.Groups(1).Value
            Dim keys As String = Nothing
            SyncLock mobjKeys
                If Not mobjKeys.TryGetValue(table, keys) Then
                    Dim cols As New List(Of String)
                    Using cmd As New MySqlCommand("SHOW KEYS FROM `" & table & "` WHERE Key_name = 'PRIMARY'", con)
                        Using rd = cmd.ExecuteReader()
                            While rd.Read()
                                cols.Add("`" & rd.GetString("Column_name") & "`")
                            End While
                        End Using
                    End Using
                    keys = String.Join(",", cols)
                    mobjKeys(table) = keys
                End If
            End SyncLock
            Dim w = mobjWhere.Match(keyed)
            If w.Success Then
                Dim lead = From f In Regex.Matches(keyed.Substring(w.Index), "\b(\w+)\s*=\s*'").Cast(Of Match)() Select "`" & f.Groups(1).Value & "`"
                keys = String.Join(",", lead.Concat(If(keys = "", {}, {keys})))
            End If
            Return If(keys = "", sql, sql.TrimEnd(" "c, ";"c, vbCr(0), vbLf(0)) & " ORDER BY " & keys)
        End Function

    End Class

End Namespace
