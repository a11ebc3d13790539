''' <summary>Link mode (APLINK.INI [Main] CreateAP=ON beside the program): the pack instruction builds the pallet rows, the label prints mark them.</summary>
Public Class LinkTests
    Implements IDisposable

    Public Sub New()
        Pack.Reset()
        LinkMode("ON")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LinkMode("OFF")
        gstrctKDHT.bLinkFlag = False
    End Sub

    ''' <summary>
    ''' The delivery carton of Pack.Delivery on a pallet plan: carton 00001 in SPM, its part in SPM with carton 00000 and in
    ''' SUBSPM with carton 00001 (kind B), its plan line under carton 00000. The pack instruction builds PACKCP and the
    ''' pallet's PACKAP rows (part B, carton C), and the part label print gives the part's row its packed serial and location.
    ''' </summary>
    <Fact>
    Public Sub PackInstructionBuildsThePalletRowsAndThePartLabelPrintMarksThem()
        Delivery()
        Clear("PICKSEC2")
        Exec("UPDATE TRANS SET SubWKItemId = 'B'")
        Exec("UPDATE PLAN SET Kukuri = '20240101', Flag = '0'")
        Exec("UPDATE SPM SET CartonFrom = '00000', CartonTo = '00000'")
        Exec("INSERT INTO SPM (YYYYMMDD, PicsType, CstmId, CstmCode, Msc, Pnt, Trm, Gr, CartonFrom, CartonTo, CenterCode, CartonType) " &
             "VALUES ('20240101', 'P1', 'C', 'CST01', 'MSC0001', 'PNT', 'TRM', '01', '00001', '00001', 'C0001', 'T01')")
        Exec("UPDATE PACKPLAN SET CartonNo = '00000', CItemCode = ItemCode")
        Exec("INSERT INTO PICKSEC2 (CenterCode, Line, StartLoca, SectionID, SectionCode) VALUES ('C0001', 'L1', '', 'A', 'S01')")
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{Return}", Scan("D9000000001AB100010D00001"),
                            Scan("OP192168001010"), Scan("OCSHUTDOWN")))
        Assert.Equal("1", Value("SELECT COUNT(*) FROM PACKCJ"))
        Assert.Equal("B:S00001:A0101,C::", Value("SELECT GROUP_CONCAT(ItemID, ':', SerialNo, ':', StockLctn ORDER BY ItemID) FROM PACKAP WHERE ItemCode = @p0", Carton))
        Assert.Equal("30002", Value("SELECT CONCAT(Flag, CheckQty) FROM PLAN"))
    End Sub

    ''' <summary>The carton label print marks the rows of the printed carton's parts.</summary>
    <Fact>
    Public Sub CartonLabelPrintMarksThePartsRows()
        Parts() : InProcess()
        Exec("UPDATE PACKCP SET ItemID = 'B'")
        Using f As New frm2020
            Press(f, Keys.Return)
        End Using
        Using f As New frm2025
            Expect(f, "P9000000001AB100010S00001", frm2025.M2025_STATUS.DONE)
            Expect(f, "P9000000002AB100010S00002", frm2025.M2025_STATUS.PRINT)
        End Using
        Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode, ItemInID, ItemInCode, TempSerial) VALUES " &
             "('0', 'A', @p0, 'B', @p1, 'P', '9000000001AB1', '000001'), ('0', 'A', @p0, 'B', @p1, 'P', '9000000002AB1', '000002')", Left(Group, 20), Carton)
        gstrctKDHT.bLinkFlag = True
        EmptyLabelDir()
        Using f As New ScanInputForm
            Expect(f, "OP192168001011", ScanInputForm.M2E85_STATUS.DONE)
        End Using
        Assert.Equal("1S00001A0101,1S00002A0102", Value("SELECT GROUP_CONCAT(Flag, SerialNo, StockLctn ORDER BY ItemInCode) FROM PACKAP"))
    End Sub

    ''' <summary>
    ''' No pick section (PICKSEC2) for the plan's line: the pallet rows can't be built, fMakePackCP gives -6 and resets the
    ''' plan, frm2015 opens UserInfoForm, and its F2 ends the program.
    ''' </summary>
    <Fact>
    Public Sub PalletRowsThatCannotBeBuiltShowTheNoticeScreen()
        Plan()
        Clear("PICKSEC2")
        Exec("UPDATE PLAN SET Kukuri = '20240101', Flag = '0'")
        Assert.Equal(0, Run("ELVINEX.exe", "HT01", Scan(Badge), Scan(Sect), "{Return}", "{F2}"))
        Assert.Equal("0000099999999", Value("SELECT CONCAT(Flag, CheckQty, DateStartJ) FROM PLAN"))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM PACKAP"))
    End Sub

End Class
