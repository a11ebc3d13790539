''' <summary>
''' Screen 7E50, the not-pack check: 007's CartonLabelForm2 (5E50). When it closes, the next screen
''' it set is turned into this program's number for the same screen (fStatus5000). Closed without
''' a choice (its close box), it has set none and opens again.
''' </summary>
Public Class CheckForm
    Inherits CartonLabelForm2

    Private ReadOnly mintOpenStatus As Integer = gintStatus

    Private Sub CheckForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If gintStatus <> mintOpenStatus Then gintStatus = fStatus5000(gintStatus)
    End Sub

End Class
