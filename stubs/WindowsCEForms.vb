' Stand-in for Microsoft.WindowsCE.Forms (MessageWindow, Message): a window that gets messages in its WndProc.
' The scanner stand-in (Bt.ScanLib) sends the device's notice of a read to every message window on the UI thread.
Namespace Microsoft.WindowsCE.Forms

    Public Structure Message
        Public Msg As Integer
        Public WParam As IntPtr
    End Structure

    Public Class MessageWindow

        Private Shared ReadOnly mobjWindows As New List(Of MessageWindow)

        Public Sub New()
            mobjWindows.Add(Me)
        End Sub

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub

        ''' <summary>Hands the message to each window's WndProc, as SendMessage does.</summary>
        Friend Shared Sub Send(ByVal msg As Integer, ByVal wParam As IntPtr)
            For Each w In mobjWindows.ToArray()
                Dim m As New Message With {.Msg = msg, .WParam = wParam}
                w.WndProc(m)
            Next
        End Sub

    End Class

End Namespace
