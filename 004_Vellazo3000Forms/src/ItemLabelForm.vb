''' <summary>
''' A form that shows a header of counts, user name and location, followed by one page of up to five
''' item rows. All of its data comes from the shared gstrctS3000 and gstrctKDHT structures. On load
''' it adapts the layout when the screen is 240 pixels wide, fills the header and then the item
''' page, and calls sMain last. The page shown is chosen by gstrctS3000.intCntPG. Both exits, load
''' failure and F1, set gintStatus before closing the form.
''' </summary>
Public Class ItemLabelForm
    'ï\é¶ÇÃÇΩÇﬂÇÃà¯êî
    Dim tmpStr As List(Of Dictionary(Of String, String))
    '*ç⁄æ›êî
    Dim affected_rows As Integer
    ' ¨Ì≥› ÃﬁŸ›Ω
    Public mint1015status As Integer

    '*ï‘ÇËílí
    Enum M1015_STATUS
        ''' <summary>
        ''' No member is given a value, so INIT through DONE take 0 to 6 in declaration order.
        ''' </summary>
        INIT
        CANCEL
        NOTCODE
        NOTPLAN
        NOTFILE
        NotNyuko
        DONE
    End Enum
#Region "Form Event"
    Private Sub frm3015_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------------------------
        '   èâä˙ê›íË(LOAD)ÇÃÇøÇ·Ç¡Çƒèo
        '---------------------------------------------------------------------------------
        If Screen.PrimaryScreen.Bounds.Width = 240 Then
            Call VGAtoQVGA(Me)
        End If
        ' Steps run in a fixed order: header, item page, then sMain. An exception in any of them
        ' skips the remaining steps.
        Try
            'é◊ñº/å¬êîï\é¶
            Call sDisp3015()
            'î‘çÜï\é¶
            Call sDispItemCode()
            '*óÃàÊèÓïÒéÊìæ
            Call sMain()
        Catch ex As Exception
            ' Status 4 is set before Close, so the failure value is in place when the form closes.
            gintStatus = 4
            Call sErrLog(gAppName, "frm3015_Load", ex.ToString)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Keys are matched by their name strings. Return and F2 have empty cases, and unlisted keys do
    ''' nothing.
    ''' </summary>
    Private Sub frm3015_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '---------------------------------------------------------------------------------
        '   èâä˙ê›íË(KeyDown)ÇÃÇøÇ·Ç¡Çƒèo
        '---------------------------------------------------------------------------------
        Select Case e.KeyCode.ToString
            Case "Return"
            Case "F1"
                '-// F1
                gstrctS3000.intCntPG = 0
                ' Status 2 tells an F1 close apart from the load failure (4).
                gintStatus = 2
                Me.Close()
            Case "F2"
                '-// F2
        End Select
    End Sub
#End Region

#Region "Sub Routine"
    ''' <summary>
    ''' The body is empty, so the last call in Load has no effect.
    ''' </summary>
    Public Sub sMain()
        '---------------------------------------------------------------------------------
        '   ÇÃÇøÇ·Ç¡Çƒèo
        '---------------------------------------------------------------------------------

    End Sub

    Private Sub sDisp3015()
        '---------------------------------------------------------------------------------
        '   é◊ñº/å¬êîï\é¶ÇÃÇøÇ·Ç¡Çƒèo
        '---------------------------------------------------------------------------------
        Dim wnumber As String = CStr(gstrctS3000.lngCntnumber)
        Dim wItem As String = CStr(gstrctS3000.lngCntItem)
        wfPut1.Text = wnumber.PadLeft(4)
        wfPut2.Text = wItem.PadLeft(4)
        wfName.Text = gstrctKDHT.strUserName 'é◊ñº
        wfLocation.Text = fstrDivision(2, gstrctS3000.strLocation)
    End Sub

    Private Sub sDispItemCode()
        '-// êßïi
        ItemId.Text = ""
        ItemId2.Text = ""
        ItemId3.Text = ""
        ItemId4.Text = ""
        ItemId5.Text = ""
        wfPart.Text = ""
        wfPart2.Text = ""
        wfPart3.Text = ""
        wfPart4.Text = ""
        wfPart5.Text = ""
        ClCode.Text = ""
        ClCode2.Text = ""
        ClCode3.Text = ""
        ClCode4.Text = ""
        ClCode5.Text = ""
        ZncCode.Text = ""
        ZncCode2.Text = ""
        ZncCode3.Text = ""
        ZncCode4.Text = ""
        ZncCode5.Text = ""
        wfSerial.Text = ""
        wfSerial2.Text = ""
        wfSerial3.Text = ""
        wfSerial4.Text = ""
        wfSerial5.Text = ""

        Dim wCnt As Long
        Dim wUpperl As Long
        wUpperl = gstrctS3000.lngCntnumber
        ' The first index is the page times five. For example, page 2 starts at index 10, and with
        ' lngCntnumber = 12 only rows 1 and 2 (indices 10 and 11) are filled.
        wCnt = gstrctS3000.intCntPG * 5
        If wCnt < wUpperl Then
            ItemId.Text = gstrctS3000.strItemId(wCnt)
            ' Using 1-based Mid, characters 1 to 10 of the item code pass through fDispItemChg
            ' into wfPart, 11 to 12 go to ClCode and 13 goes to ZncCode.
            wfPart.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS3000.strItemCode(wCnt), 1, 10))
            ClCode.Text = Mid(gstrctS3000.strItemCode(wCnt), 11, 2)
            ZncCode.Text = Mid(gstrctS3000.strItemCode(wCnt), 13, 1)
            wfSerial.Text = gstrctS3000.strSerial(wCnt)
        End If
        ' Each following row repeats the same split at offsets 1 to 4. Every guard is checked on
        ' its own against the item count.
        If wCnt + 1 < wUpperl Then
            ItemId2.Text = gstrctS3000.strItemId(wCnt + 1)
            wfPart2.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS3000.strItemCode(wCnt + 1), 1, 10))
            ClCode2.Text = Mid(gstrctS3000.strItemCode(wCnt + 1), 11, 2)
            ZncCode2.Text = Mid(gstrctS3000.strItemCode(wCnt + 1), 13, 1)
            wfSerial2.Text = gstrctS3000.strSerial(wCnt + 1)
        End If
        If wCnt + 2 < wUpperl Then
            ItemId3.Text = gstrctS3000.strItemId(wCnt + 2)
            wfPart3.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS3000.strItemCode(wCnt + 2), 1, 10))
            ClCode3.Text = Mid(gstrctS3000.strItemCode(wCnt + 2), 11, 2)
            ZncCode3.Text = Mid(gstrctS3000.strItemCode(wCnt + 2), 13, 1)
            wfSerial3.Text = gstrctS3000.strSerial(wCnt + 2)
        End If
        If wCnt + 3 < wUpperl Then
            ItemId4.Text = gstrctS3000.strItemId(wCnt + 3)
            wfPart4.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS3000.strItemCode(wCnt + 3), 1, 10))
            ClCode4.Text = Mid(gstrctS3000.strItemCode(wCnt + 3), 11, 2)
            ZncCode4.Text = Mid(gstrctS3000.strItemCode(wCnt + 3), 13, 1)
            wfSerial4.Text = gstrctS3000.strSerial(wCnt + 3)
        End If
        If wCnt + 4 < wUpperl Then
            ItemId5.Text = gstrctS3000.strItemId(wCnt + 4)
            wfPart5.Text = fDispItemChg(DispItemChg.ToLorvitra, Mid(gstrctS3000.strItemCode(wCnt + 4), 1, 10))
            ClCode5.Text = Mid(gstrctS3000.strItemCode(wCnt + 4), 11, 2)
            ZncCode5.Text = Mid(gstrctS3000.strItemCode(wCnt + 4), 13, 1)
            wfSerial5.Text = gstrctS3000.strSerial(wCnt + 4)
        End If
    End Sub
#End Region

#Region "Functions"


#End Region


End Class
