Imports System.IO
''' <summary>Program 1000 from its start, one test per job.</summary>
Public Class JobTests

    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub NewTerminalStartsWithCountry001()
        Clear("HTCTRL")
        ' The terminal answers only F2 here, so the asserted Country and ExeName can only come
        ' from the start writing HT09's row. Country "001" is the same value as the HTTITLE row
        ' Reset writes for program "1000".
        Assert.Equal(0, Run("CaseInfo.exe", "HT09", "{F2}"))
        Assert.Equal("001", Value("SELECT Country FROM HTCTRL WHERE HTNumber = 'HT09'"))
        Assert.Equal("1000", Value("SELECT ExeName FROM HTCTRL WHERE HTNumber = 'HT09'"))
    End Sub

    <Fact>
    Public Sub BadgeLogsIn()
        ' The assertion reads EmplCode with no WHERE clause, which picks HT01's row only because
        ' HT01 is the one HTCTRL row Reset writes.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Shutdown))
        Assert.Equal("012345", Value("SELECT EmplCode FROM HTCTRL"))
    End Sub

    <Fact>
    Public Sub SectionIsChosen()
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Shutdown))
        ' Commands joins the SETFTP files in name order, so StartsWith checks the first command
        ' line written after the section is chosen.
        Assert.Equal("SEC01", Value("SELECT Section FROM HTCTRL WHERE SectionID = '1'"))
        Assert.StartsWith("END_PC", Commands())
    End Sub

    <Fact>
    Public Sub SectionWithoutAddressTakesThePrinterScan()
        ' An empty Hinmei makes the section step take a printer scan. The scanned digits come back
        ' dotted in SECTION and as the start of the one command file name; Single() fails if zero
        ' or several files were written.
        Exec("UPDATE SECTION SET Hinmei = ''")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Scan("OP192168001020"), Shutdown))
        Assert.Equal("192.168.1.20", Value("SELECT Hinmei FROM SECTION"))
        Assert.StartsWith("192168001020", Path.GetFileName(Directory.GetFiles("SETFTP").Single()))
    End Sub

    <Fact>
    Public Sub NewPalletGetsItsCartonsAndParts()
        ' Reset's data predicts three waiting PACKAP rows: cartons 00001 and 00002 from the SPM
        ' range CartonFrom to CartonTo, plus one part row whose ItemInCode is PACKPLAN's
        ' CItemCode.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Shutdown))
        Assert.Equal("3", Value("SELECT COUNT(*) FROM PACKAP WHERE Flag = '1'"))
        Assert.Equal("900000000101A", Value("SELECT ItemInCode FROM PACKAP WHERE ItemID = 'B'"))
        ' CONCAT gives Flag then CheckQty, so "30003" reads as Flag "3" and CheckQty "0003", one
        ' for each PACKAP row.
        Assert.Equal("30003", Value("SELECT CONCAT(Flag, CheckQty) FROM PLAN"))
        Assert.Equal("000001", Value("SELECT Seq FROM SECTION"))
        ' "L1000007" is the PLAN row's Line "L1" followed by its PackSeq "000007"; the section's
        ' Seq moves from "000000" to "000001".
        Assert.Contains("DISP_PAL      HT01" & CaseNo & "L1000007START_PAL", Commands())
    End Sub

    <Fact>
    Public Sub PalletInfoGoesBackToThePalletScan()
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, MenuBack, Shutdown))
        ' TrimEnd drops trailing blanks and line ends so EndsWith compares against the last
        ' command written.
        Assert.EndsWith("END_PC        HT01" & CaseNo & "L1000007", Commands().TrimEnd())
    End Sub

    <Fact>
    Public Sub CartonsAndPartsCompleteThePallet()
        ' Carton 00001 is scanned twice: the second scan must give ERROR_DOUBLESCAN and add no
        ' row, leaving three Flag 7 rows (two cartons, one part) with the badge's user number.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, MenuBack, Label,
                            Carton("00001"), Carton("00001"), Part, Carton("00002"), Shutdown))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAP"))
        Assert.Equal("3", Value("SELECT COUNT(*) FROM PACKAJ WHERE Flag = '7' AND UserNo = '012345'"))
        Assert.Equal("4", Value("SELECT Flag FROM PLAN"))
        Assert.Equal("5", Value("SELECT MscFlag FROM VANPJ"))
        ' Once the pallet is complete, the section's Seq goes back from "000001" to "000000" and
        ' VANPJ's MscFlag is set to "5".
        Assert.Equal("000000", Value("SELECT Seq FROM SECTION"))
        Assert.Contains("ERROR_DOUBLESCAN", Commands())
        Assert.Contains("COMPLEATE_PAL", Commands())
    End Sub

    <Fact>
    Public Sub PackingListStaysUntilF2()
        ' Reset("3") plus Cartons leaves the plan as the pallet start does, with only the two
        ' carton rows and no part row, so the second carton alone can reach flag 4 after the list
        ' is opened and closed.
        Reset("3")
        Cartons()
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Carton("00001"), "{Return}", "{F2}", "{F2}",
                            Carton("00002"), Shutdown))
        Assert.Equal("4", Value("SELECT Flag FROM PLAN"))
    End Sub

    <Fact>
    Public Sub NotPackedPalletResumes()
        Reset("2")
        Cartons()
        ' A flag "2" pallet is taken back to flag "3" and to the pallet scan, with Seq raised to
        ' "000001".
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", MenuBack, Shutdown))
        Assert.Equal("3", Value("SELECT Flag FROM PLAN"))
        Assert.Equal("000001", Value("SELECT Seq FROM SECTION"))
        Assert.Contains("RESUME_NOTPACK", Commands())
    End Sub

    <Fact>
    Public Sub PrintWritesAListAndCaseLabel()
        Reset("4")
        ' The printer digits and the terminal name make the label file name, "192168001010" with
        ' "HT01". Each line is a two-character code, the case number, date "20260101", line "L1"
        ' and the table the label was built from.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", Scan("OP192168001010"), "{F2}"))
        Assert.Equal({"A0" & CaseNo & "20260101L1PACKAJ", "60" & CaseNo & "20260101L1PACKAJ"},
                     File.ReadAllLines("FTP/192168001010HT01.DAT").Select(Function(l) l.TrimEnd()).ToArray())
        ' Printing moves the plan from flag "4" to "5".
        Assert.Equal("5", Value("SELECT Flag FROM PLAN"))
    End Sub

    <Fact>
    Public Sub ThreeLabelsEndTheCheck()
        Reset("4")
        ' Three labels follow the print: the pallet label, the case label (CaseNo with no date or
        ' line) and a carton. Afterward HTCTRL's SearchKey must be empty.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, "{Return}", Scan("OP192168001010"),
                            Label, Scan("AMSC0001P01T01L01G101"), Carton("00001"), Shutdown))
        Assert.Equal("", Value("SELECT SearchKey FROM HTCTRL"))
        Assert.Contains("END_PC", Commands())
    End Sub

    <Fact>
    Public Sub NotPackedPalletPrintsItsLabel()
        Reset("3")
        Cartons()
        ' OCNOTPACK on the carton screen leads to a single "65" label built from PACKAP, and the
        ' plan goes back from flag "3" to "2".
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Scan("OCNOTPACK"), "{Return}", Scan("OP192168001010"), Shutdown))
        Assert.Equal("65" & CaseNo & "20260101L1PACKAP", File.ReadAllText("FTP/192168001010HT01.DAT").Trim())
        Assert.Equal("2", Value("SELECT Flag FROM PLAN"))
        Assert.Contains("START_NOTPACK", Commands())
    End Sub

    <Fact>
    Public Sub WrongCartonWaitsForReset()
        Reset("3")
        Cartons()
        ' The first scan is a carton of case G102, which differs from CaseNo only in its last
        ' character. The Carton("00001") scanned before OCRESET is not recorded, so only the one
        ' after it makes a PACKAJ row.
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Scan("CMSC0001P01T01L01G10200001"),
                            Carton("00001"), Scan("OCRESET"), Carton("00001"), MenuBack, Shutdown))
        Assert.Equal("1", Value("SELECT COUNT(*) FROM PACKAJ"))
        Assert.Contains("CANNOT_PALETTE", Commands())
        Assert.Contains("RESUME_HANDY", Commands())
    End Sub

    <Fact>
    Public Sub CancelClearsThePallet()
        Reset("3")
        Cartons()
        ' Two extra HTCTRL rows: one whose SearchKey is the Label's text and one for HT02. Only
        ' HT02's "OTHER" key is asserted to survive the cancel.
        Exec("INSERT INTO HTCTRL (HTNumber, SearchKey) VALUES ('', 'MSC0001P01T01L01G10120260101L1'), ('HT02', 'OTHER')")
        Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Carton("00001"), Scan("OCCANCEL"), "{Return}", Shutdown))
        Assert.Equal("0", Value("SELECT (SELECT COUNT(*) FROM PACKAP) + (SELECT COUNT(*) FROM PACKAJ)"))
        ' "00000" is Flag "0" followed by CheckQty "0000", the plan's state before the pallet
        ' started.
        Assert.Equal("00000", Value("SELECT CONCAT(Flag, CheckQty) FROM PLAN"))
        Assert.Contains("CANCEL_PALETTE", Commands())
        Assert.Equal("OTHER", Value("SELECT SearchKey FROM HTCTRL WHERE HTNumber = 'HT02'"))
        ' A delete that fails keeps the pallet's plan: the DB error shows and the cancel screen opens again.
        Reset("3")
        Cartons()
        ' The trigger makes every PACKAJ delete fail with SQLSTATE 45000, which drives the
        ' cancel's error path.
        Exec("CREATE TRIGGER KeepAJ BEFORE DELETE ON PACKAJ FOR EACH ROW SIGNAL SQLSTATE '45000'")
        Try
            Assert.Equal(0, Run("CaseInfo.exe", "HT01", Badge, Sect, Label, Carton("00001"), Scan("OCCANCEL"), "{Return}", "{Return}", "{F2}"))
        Finally
            ' Finally drops the trigger even when Run throws, so later tests can still delete from
            ' PACKAJ.
            Exec("DROP TRIGGER KeepAJ")
        End Try
        Assert.NotEqual("00000", Value("SELECT CONCAT(Flag, CheckQty) FROM PLAN"))
        Assert.DoesNotContain("CANCEL_PALETTE", Commands())
    End Sub

End Class
