Imports System.IO

''' <summary>The stock-take program from its start, one test per job, then the rules they rest on.</summary>
Public Class StockTakeTests

    Private Const Exe As String = "WarehouseScanning.exe"
    ''' <summary>
    ''' Scan adds the "*" and the check character, so these fields hold scans exactly as the program
    ''' receives them.
    ''' </summary>
    Private ReadOnly P25 As String = Scan("P1234567890123000050000AB")  ' item 1234567890123, qty 5, serial 0000AB
    Private ReadOnly Z19 As String = Scan("Z123456789012300003")        ' same item, qty 3, no serial
    Private ReadOnly Rack As String = Scan("T00112345")                 ' Bhk 001, location 12345

    Public Sub New()
        Clear("HTCTRL", "HTTITLE", "PICSUSER")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES (@p0, @p1, @p2)", "001", "1000", "STOCK TAKE")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES (@p0, @p1)", "012345", "TARO")
        ' The output directories are relative to the working directory and removed first, so files
        ' from earlier tests are not counted.
        For Each d In {"DATA", "FTP"}
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
    End Sub

    Private Function Lines(ByVal file As String) As String()
        ' A missing file gives an empty array, so length checks still work when nothing was
        ' written.
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    <Fact>
    Public Sub StartupRegistersTheTerminal()
        ' HT82 exists with Country 000 and HT81 does not. Both must end with Country 001 and
        ' ExeName 1000.
        Exec("INSERT INTO HTCTRL (HTNumber, Country) VALUES (@p0, @p1)", "HT82", "000")
        Assert.Equal(0, Run(Exe, "HT81", "{F2}"))
        Assert.Equal(0, Run(Exe, "HT82", "{F2}"))
        For Each t In {"HT81", "HT82"}
            Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = @p0", t))
            Assert.Equal("1000", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = @p0", t))
        Next
    End Sub

    <Fact>
    Public Sub BadgeSignsTheWorkerIn()
        Assert.Equal(0, Run(Exe, "HT81", Scan("J012345"), "{F2}"))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT81"))
    End Sub

    <Fact>
    Public Sub UploadWritesAllAndMergedRecordsAfterMenuBackIsRefused()
        ' The rack tag opens the location and the second rack tag closes it. OCMENUBACK is refused
        ' and F1 clears its message. The OP scan with twelve digits then writes the upload.
        Assert.Equal(0, Run(Exe, "HT81", Scan("J012345"), Rack, P25, Z19, Rack, Scan("OCMENUBACK"), "{F1}",
                            Scan("OP192168001010"), Scan("OCSHUTDOWN")))
        Dim all = Lines("DATA/STOCK_ALLST.DAT")
        Assert.Equal(2, all.Length)
        ' One all-records line per scan: "T0  ", the Bhk and location, the kind, the item as the
        ' file writes it, 17 spaces, quantity, serial (blank for Z) and worker.
        Assert.StartsWith("T0  00112345P5678912340123" & Space(17) & "000050000AB012345", all(0))
        Assert.StartsWith("T0  00112345Z5678912340123" & Space(17) & "00003      012345", all(1))
        Dim merged = Lines("FTP/192168001010HT81.DAT")
        ' The upload file is named from the OP digits plus the terminal. P25 and Z19 are the same
        ' item at the same location, so they merge into one line with quantity 5 + 3 = 8, then the
        ' worker and today's date.
        Assert.Equal({"T0  00112345P5678912340123" & Space(17) & "00" & "00008" & "012345" & Now.ToString("yyyyMMdd")}, merged)
    End Sub

    <Fact>
    Public Sub UploadThatCannotBeWrittenKeepsTheCounts()
        ' A directory sits where the upload file would go, so writing it fails. Two Returns clear
        ' the messages, and a second OP scan to another name still writes one line.
        Directory.CreateDirectory("FTP/192168001010HT81.DAT")
        Assert.Equal(0, Run(Exe, "HT81", Scan("J012345"), Rack, P25, Rack, Scan("OP192168001010"), "{Return}", "{Return}",
                            Scan("OP192168001011"), Scan("OCSHUTDOWN")))
        Assert.Equal(1, Lines("FTP/192168001011HT81.DAT").Length)
        Directory.Delete("FTP", True)
        Directory.Delete("DATA", True)
        ' A directory in place of STOCK_ALLST.DAT makes the all-records write fail, and then no
        ' upload file is made either.
        Directory.CreateDirectory("DATA/STOCK_ALLST.DAT")
        Assert.Equal(0, Run(Exe, "HT81", Scan("J012345"), Rack, P25, Rack, Scan("OP192168001010"), "{Return}", "{Return}",
                            Scan("OCSHUTDOWN")))
        Assert.False(IO.File.Exists("FTP/192168001010HT81.DAT"))
    End Sub

    <Fact>
    Public Sub LocationCountsItemsRefusesDuplicatesAndClosesOnItsTag()
        ' The second P25, the short "P12345" and the other location's tag are each refused, and F1
        ' clears each message. Only P25 and Z19 are recorded.
        Assert.Equal(0, Run(Exe, "HT81", Scan("J012345"), Rack, P25, P25, "{F1}", Scan("P12345"), "{F1}", Z19,
                            Scan("T00199999"), "{F1}", Rack, Scan("OP999999999999"), Scan("OCSHUTDOWN")))
        Assert.Equal(2, Lines("DATA/STOCK_ALLST.DAT").Length)
        ' Passes when FTP is missing or empty: the OP scan must not leave an upload file.
        Assert.False(Directory.Exists("FTP") AndAlso Directory.GetFiles("FTP").Length > 0)
    End Sub

    <Fact>
    Public Sub BadCheckDigitIsRefusedOnceAndUnknownBadgeSignsNobodyIn()
        Dim log = "/FlashDisk/BT_FILES/drv1/LAT/log/HTERRLOG.TXT"
        ' The badge ends with the current seconds, so the string is less likely to be in the
        ' shared log already. bad swaps the check character for a different one.
        Dim good = Scan("J0123" & Now.ToString("ss")), bad = good.Remove(good.Length - 1) & If(good.EndsWith("0"), "1", "0")
        Dim before = Lines(log).Count(Function(l) l.Contains(bad))
        ' An unknown badge J999999 follows, and F2 ends the program without any sign-in.
        Assert.Equal(0, Run(Exe, "HT81", bad, "{F1}", Scan("J999999"), "{F1}", "{F2}"))
        ' The bad scan must add exactly one log line. The good badge is never read.
        Assert.Equal(before + 1, Lines(log).Count(Function(l) l.Contains(bad)))
        Assert.Equal("", Value("SELECT EmplCode FROM HTCTRL WHERE HTNumber = @p0", "HT81"))
    End Sub

    <Fact>
    Public Sub MergeSumsTheSameItemAtOneLocationOnly()
        gstrctKDHT.strUserNo = "000001"
        gstrctS1000.lngCnt = 3
        ' Two records share location 00112345 and ITEM-A, with quantities 2 and 4. The third is at
        ' 00154321.
        gstrctS1000.strRecord = {"T0  00112345PITEM-A" & Space(24) & "00002", "T0  00112345ZITEM-A" & Space(24) & "00004",
                                 "T0  00154321PITEM-A" & Space(24) & "00001"}
        Directory.CreateDirectory("FTP")
        ' sOutputHT is called directly on the records set in the globals. It writes into FTP,
        ' created just before, and must return True.
        Assert.True(New frm1010().sOutputHT("FTP/M.DAT"))
        Dim d = Now.ToString("yyyyMMdd")
        ' 2 + 4 merges to 00006 under the P record's kind. The other location stays 00001. Each
        ' line ends with "00", the quantity, worker 000001 and the date.
        Assert.Equal({"T0  00112345PITEM-A" & Space(24) & "00" & "00006000001" & d,
                      "T0  00154321PITEM-A" & Space(24) & "00" & "00001000001" & d}, Lines("FTP/M.DAT"))
    End Sub

End Class
