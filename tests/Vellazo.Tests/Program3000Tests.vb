''' <summary>Program 3000 (004): start-up, badge log-in, location look-up and the stock list at the location.</summary>
Public Class Program3000Tests

    Public Sub New()
        Stock.Reset()
    End Sub

    <Fact>
    Public Sub StartLogInLookUpAndBackFromTheList()
        ' The run goes badge, location tag, F1 back from the list, then shutdown. Reset left HT04
        ' at Country 000, and the run must change it to 001 and sign in 012345.
        Assert.Equal(0, Run("Vellazo3000Forms.exe", "HT04", Scan("J012345"), Scan("TA01L0001"), "{F1}", Scan("OCSHUTDOWN")))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", "HT04"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT04"))
    End Sub

    <Fact>
    Public Sub WithoutTitleEnterAfterTheMessageGoesOnToTheBadge()
        Clear("HTTITLE")
        ' F1 and Return get past the missing-title message, and the badge after them is still
        ' taken.
        Assert.Equal(0, Run("Vellazo3000Forms.exe", "HT04", "{F1}", "{Return}", Scan("J012345"), Scan("OCSHUTDOWN")))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT04"))
    End Sub

    <Fact>
    Public Sub BadgeIsLookedUpByItsSixCharacters()
        InProcess()
        Using f As New frm3005
            ' fProcInput returns 0 for every case, so the screen's status field is what tells the
            ' cases apart. Only the last case, DONE, writes EmplCode.
            For Each c In {New With {.s = "J01234", .st = frm3005.M3005_STATUS.NOT7}, New With {.s = "K012345", .st = frm3005.M3005_STATUS.NOTJ},
                           New With {.s = "J999999", .st = frm3005.M3005_STATUS.NOTEXIST}, New With {.s = "J012345", .st = frm3005.M3005_STATUS.DONE}}
                Assert.Equal(0, Input(f, c.s))
                Assert.Equal(CInt(c.st), State(f))
            Next
        End Using
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT04"))
    End Sub

    <Fact>
    Public Sub LocationTagCountsTheStockOfStatus3To5()
        InProcess()
        ' Item 000009 is the only stock at L0003, and its status is 7.
        Item("000009", "P", "1111111111AA1", "7", "L0003")
        Using f As New frm3010
            Assert.Equal(0, Input(f, "TA01L0001"))
            Assert.Equal(CInt(frm3010.M3010_STATUS.DONE), State(f))
            ' At L0001 the serials 000001 to 000003 (statuses 3, 3 and 5) are counted, while
            ' 000004 with status M is not. That gives 3 pieces of 2 distinct item codes.
            Assert.Equal(3L, gstrctS3000.lngCntnumber)
            Assert.Equal(2L, gstrctS3000.lngCntItem)
            Assert.Equal({"000001", "000002", "000003"}, gstrctS3000.strSerial)
            ' These tags are a wrong lead, a short tag, Bhk B01 with no RL2RL or LOCATION row,
            ' L0002 with no stock, and L0003 holding only the status-7 item.
            For Each c In {New With {.s = "XA01L0001", .st = frm3010.M3010_STATUS.NOTCODE}, New With {.s = "TA01L00", .st = frm3010.M3010_STATUS.NOTCODE},
                           New With {.s = "TB01L0001", .st = frm3010.M3010_STATUS.NOTEXIST}, New With {.s = "TA01L0002", .st = frm3010.M3010_STATUS.NOTITEM},
                           New With {.s = "TA01L0003", .st = frm3010.M3010_STATUS.NOTITEM}}
                Assert.Equal(0, Input(f, c.s))
                Assert.Equal(CInt(c.st), State(f))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ListShowsTheFirstFiveAndF1GoesBack()
        InProcess()
        Using f As New frm3010
            ' The location scan fills gstrctS3000, which ItemLabelForm shows.
            Input(f, "TA01L0001")
        End Using
        Using f As New ItemLabelForm
            ' Show runs the form's Load so the labels are filled before they are read.
            f.Show()
            Assert.Equal("AB", f.ClCode.Text)
            ' Only three serials were found, so the fourth line is empty.
            Assert.Equal("000003", f.wfSerial3.Text)
            Assert.Equal("", f.wfSerial4.Text)
            ' The KeyDown handler is called directly with F1, and it must set gintStatus to 2.
            f.GetType().GetMethod("frm3015_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, New KeyEventArgs(Keys.F1)})
            Assert.Equal(2, gintStatus)
        End Using
    End Sub

End Class
