Public Class Scratch
    <Fact>
    Public Sub ZeroPick()
        Dim msg As String = "" : Reset() : InProcess() : StartCarton()
        Using f As New PartLabelForm
            Dim r = Invoke(f, "fZeroPicked")
            msg = "zero=" & CStr(r) & " stock=" & Stock("S00001")
        End Using
        gstrctCALNOREX.intIndex += 1
        msg &= " srch=" & fSrchPackCP4Ohmono(2) : Assert.Equal("", msg)
    End Sub
End Class
