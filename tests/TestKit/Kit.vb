Imports System.IO
Imports MySqlConnector

''' <summary>Rows in the test database (pics on 127.0.0.1:3306), and runs of a program from its start.</summary>
Public Module Kit

    Public Const ConnectionString As String = "Server=127.0.0.1;Port=3306;Database=pics;User ID=terminal"

    ''' <summary>Points the programs' database client at the test database.</summary>
    Public Sub UseTestDb()
        Dim c As New BTClientLib.BtrieveDbClient("127.0.0.1", 3306, "pics")
    End Sub

    ''' <summary>Runs one statement; @p0, @p1 ... take the values.</summary>
    Public Function Exec(ByVal text As String, ParamArray values() As Object) As Integer
        Using con As New MySqlConnection(ConnectionString)
            con.Open()
            Using cmd As New MySqlCommand(text, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>The first column of the first row, trimmed, or Nothing.</summary>
    Public Function Value(ByVal text As String, ParamArray values() As Object) As String
        Using con As New MySqlConnection(ConnectionString)
            con.Open()
            Using cmd As New MySqlCommand(text, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim v = cmd.ExecuteScalar()
                Return If(v Is Nothing OrElse IsDBNull(v), Nothing, RTrim(CStr(v)))
            End Using
        End Using
    End Function

    ''' <summary>Empties the tables.</summary>
    Public Sub Clear(ParamArray tables() As String)
        For Each t In tables
            Exec("DELETE FROM " & t)
        Next
    End Sub

    ''' <summary>Link mode beside the program: APLINK.INI [Main] CreateAP=ON or OFF.</summary>
    Public Sub LinkMode(ByVal setting As String)
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "APLINK.INI"), "[Main]" & vbCrLf & "CreateAP=" & setting & vbCrLf)
    End Sub

    ''' <summary>A scan as the scanner reads it: lead character, data, mod-43 check character.</summary>
    Public Function Scan(ByVal data As String) As String
        Const chars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"
        Dim sum As Integer = 0
        For Each ch In data
            sum += chars.IndexOf(ch)
        Next
        Return "*" & data & chars(sum Mod 43)
    End Function

    ''' <summary>
    ''' Starts the program (an exe beside the test) with the terminal name and feeds it the scans on standard
    ''' input; an entry "{F1}" instead presses that key (xdotool) a few seconds later. Returns the exit code once
    ''' the program ends by itself, or -1 if it is still running after a minute.
    ''' </summary>
    Public Function Run(ByVal exe As String, ByVal terminal As String, ParamArray scans() As String) As Integer
        Dim psi As New ProcessStartInfo("mono", exe & " " & terminal) With {
            .UseShellExecute = False, .RedirectStandardInput = True,
            .WorkingDirectory = Path.GetDirectoryName(Path.GetFullPath(exe))}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            For Each s In scans
                If s.StartsWith("{") Then
                    p.StandardInput.Flush()
                    Threading.Thread.Sleep(4000)
                    Process.Start("xdotool", "key " & s.Trim("{"c, "}"c)).WaitForExit()
                Else
                    p.StandardInput.WriteLine(s)
                End If
            Next
            p.StandardInput.Close()
            If Not p.WaitForExit(60000) Then
                p.Kill()
                Return -1
            End If
            Return p.ExitCode
        End Using
    End Function

End Module
