''' <summary>
''' Screen 7045, the next stock location: 007's StockSearchForm (5E45). When it closes, the next
''' screen it set is turned into this program's number for the same screen (fStatus5000).
''' </summary>
Public Class ExportWindow
    Inherits StockSearchForm

    Private Sub ExportWindow_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        gintStatus = fStatus5000(gintStatus)
    End Sub

End Class
