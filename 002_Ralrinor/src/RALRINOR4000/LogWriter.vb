' Appends timestamped messages to log.txt in the folder of this assembly's first module, through
' one shared instance from getInstance. The string and array overloads open the file for
' appending, build the text and pass it to the TextWriter overload. That overload checks the
' shared Disable flag and writes one line, and every exception is swallowed silently.
Imports System.IO

Namespace RALRINOR4000
    Public Class LogWriter


        Private m_exePath As String = String.Empty
        ''' <summary>
        ''' Created on the first getInstance call and reused after that; the private constructor
        ''' makes this the only instance.
        ''' </summary>
        Private Shared logWriter As LogWriter = Nothing
        Public Shared Disable As Boolean = False

        Public Shared Function getInstance() As LogWriter
            If logWriter Is Nothing Then
                logWriter = New LogWriter()
            End If
            Return logWriter
        End Function

        Private Sub New()
            ' Takes the directory of the module's full path, so log.txt sits beside the assembly
            ' file.
            m_exePath = System.IO.Path.GetDirectoryName(Me.GetType().Assembly.GetModules()(0).FullyQualifiedName)
        End Sub

        Public Sub Log(ByVal logMessage As String)
            Try
                ' AppendText creates log.txt if it is absent, even when Disable is set, because
                ' the flag is checked only later.
                Using w As StreamWriter = File.AppendText(Me.m_exePath & "\log.txt")
                    Log(logMessage, w)

                    ' Close the writer
                    w.Flush()
                    w.Close()
                End Using
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Log(ByVal arry() As String)
            Try
                Using w As StreamWriter = File.AppendText(Me.m_exePath & "\log.txt")
                    Dim strMSG As String = "["
                    Dim isFrist As Boolean = True
                    For Each strEach As String In arry
                        ' Each element is quoted and followed by a line break, so {"a","b"}
                        ' gives ["a"<newline>,"b"<newline>].
                        strMSG &= String.Format("{0}""{1}""{2}", If(isFrist, "", ","), strEach, Environment.NewLine)
                        isFrist = False
                    Next
                    strMSG &= "]"
                    Log(strMSG, w)

                    ' Close the writer
                    w.Flush()
                    w.Close()
                End Using
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Log(ByVal logMessage As String, ByVal txtWriter As System.IO.TextWriter)
            ' Checked on each write, so setting Disable stops output at once for every caller.
            If Disable Then
                Exit Sub
            End If
            ' Each line is the local time in 24-hour year-month-day form, a pipe, then the
            ' message.
            Try
                ' Write to the file
                txtWriter.WriteLine("{0}| {1}", System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), logMessage)
            Catch ex As Exception
            End Try


        End Sub

    End Class
End Namespace
