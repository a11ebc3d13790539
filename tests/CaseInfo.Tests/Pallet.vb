Imports System.IO
''' <summary>Rows of one terminal, one section and one case (two cartons, one part) that the tests start from.</summary>
Public Module Pallet

    Public ReadOnly Badge As String = Scan("J012345")
    Public ReadOnly Sect As String = Scan("GC00011SEC01")
    ''' <summary>
    ''' The pallet label is "A", then CaseNo, the PLAN date "20260101" and its Line "L1". CaseNo
    ''' &amp; "20260101" is also the ItemGr of the PACKAP rows.
    ''' </summary>
    Public ReadOnly Label As String = Scan("AMSC0001P01T01L01G10120260101L1")
    ''' <summary>
    ''' The part label is "P", PACKPLAN's ItemCode "900000000101A", its BunkatuJ "00001" and its
    ''' TempSerial "000001".
    ''' </summary>
    Public ReadOnly Part As String = Scan("P900000000101A00001000001")
    Public ReadOnly Shutdown As String = Scan("OCSHUTDOWN")
    Public ReadOnly MenuBack As String = Scan("OCMENUBACK")
    ''' <summary>
    ''' The PLAN row's Msc, Pnt, Trm, Lot and Gr ("MSC0001", "P01", "T01", "L01", "G1") followed by
    ''' its Seq "01"; PACKPLAN splits it as Alratra "MSC0001P01T01" and CaseNo "L01G101".
    ''' </summary>
    Public Const CaseNo As String = "MSC0001P01T01L01G101"

    ''' <summary>
    ''' For example Carton("00002") scans "C" &amp; CaseNo &amp; "00002". Only 00001 and 00002 lie
    ''' in the SPM row's carton range.
    ''' </summary>
    Public Function Carton(ByVal no As String) As String
        Return Scan("C" & CaseNo & no)
    End Function

    ''' <summary>A fresh database with the case's plan at the given flag; empties the command and label folders.</summary>
    Public Sub Reset(Optional ByVal flag As String = "0")
        ' PACKCP, PACKCJ and STOCK are not in this list, so tests that assert on them clear them
        ' first.
        Clear("HTCTRL", "HTTITLE", "PICSUSER", "SECTION", "PLAN", "SPM", "SUBSPM", "PICKSEC2", "PACKPLAN", "PACKAP", "PACKAJ", "VANPJ")
        Exec("INSERT INTO HTTITLE (Country, PrgID, Title) VALUES ('001', '1000', 'CASE INFO')")
        Exec("INSERT INTO PICSUSER (EmplCode, EmplName) VALUES ('012345', 'TARO')")
        Exec("INSERT INTO HTCTRL (HTNumber, Country, PackType, Cstmid, CstmCode) VALUES ('HT01', '001', '01', '1', 'CUST0001')")
        Exec("INSERT INTO SECTION (CenterCode, SectionID, Section, Seq, Hinmei) VALUES ('C0001', '1', 'SEC01', '000000', '192.168.1.10')")
        ' The flag is bound as @p0 so each test starts the case at the stage it needs, for example
        ' "3" for a pallet whose cartons are waiting.
        Exec("INSERT INTO PLAN (PicsType, CstmId, CstmCode, Kukuri, Line, Msc, Pnt, Trm, Lot, Gr, Seq, YYYYMMDD, YYYYMMDDS, PackSeq, KasoLine, CenterCode, Flag) " &
             "VALUES ('01', '1', 'CUST0001', '20260101', 'L1', 'MSC0001', 'P01', 'T01', 'L01', 'G1', '01', '20260101', '20260101A', '000007', 'K1', 'C0001', @p0)", flag)
        ' One column list serves SPM and SUBSPM so both rows have the same shape. The part row
        ' goes into both tables; the carton row (range 00001 to 00002, empty part fields) goes
        ' into SPM only.
        Const spm As String = "(YYYYMMDD, PicsType, CstmId, CstmCode, Msc, Pnt, Trm, Gr, CartonFrom, CartonTo, PartNo, PartID, PartCL, PartZnc, CenterCode, CartonTume, CartonType, Location) " &
                              "VALUES ('20260101', '01', '1', 'CUST0001', 'MSC0001', 'P01', 'T01', 'G1', @p0, @p1, @p2, @p3, @p4, @p5, 'C0001', @p6, 'CT1', 'LOC01')"
        Exec("INSERT INTO SPM " & spm, "00001", "00002", "", "", "", "", "")
        Exec("INSERT INTO SPM " & spm, "00000", "00000", "9000000001", "P1", "01", "A", "00001")
        Exec("INSERT INTO SUBSPM " & spm, "00000", "00000", "9000000001", "P1", "01", "A", "00001")
        Exec("INSERT INTO PACKPLAN (PicsType, Cstmid, CstmCode, CenterCode, Date, Line, Alratra, CaseNo, CartonNo, ItemID, ItemCode, SerialNo, TempSerial, PartID, CItemCode, BunkatuJ) " &
             "VALUES ('01', '1', 'CUST0001', 'C0001', '20260101A', 'L1', 'MSC0001P01T01', 'L01G101', '00000', 'P', '900000000101A', 'S00001', '000001', 'P1', '900000000101A', '00001')")
        Exec("INSERT INTO PICKSEC2 (CenterCode, Line, StartLoca, EndLoca, SectionID, SectionCode) VALUES ('C0001', 'L1', 'LOC01', 'LOC99', '1', 'SEC01')")
        Exec("INSERT INTO VANPJ (CaseNo, Alratra, YYYYMMDD) VALUES ('L01G101', 'MSC0001P01T01', '20260101')")
        ' SETFTP holds the command files Commands reads and FTP the label files; both are removed
        ' with their contents so each test sees only its own output.
        For Each d In {"SETFTP", "FTP"}
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
    End Sub

    ''' <summary>The two cartons of the case waiting on the pallet, as the pallet start leaves them.</summary>
    Public Sub Cartons()
        ' Flag "1" rows keyed by ItemGr (CaseNo & "20260101") and one ItemCode per carton.
        For Each no In {"00001", "00002"}
            Exec("INSERT INTO PACKAP (Flag, PaletteID, ItemGr, ItemID, ItemCode) VALUES ('1', 'A', @p0, 'C', @p1)", CaseNo & "20260101", CaseNo & no)
        Next
    End Sub

    ''' <summary>Every line of the command files the program wrote for the PC.</summary>
    Public Function Commands() As String
        ' With no SETFTP folder nothing was written, and the empty result makes every Contains
        ' assertion fail.
        If Not Directory.Exists("SETFTP") Then Return ""
        ' Files are read in name order and all their lines joined with LF.
        Return String.Join(vbLf, Directory.GetFiles("SETFTP").OrderBy(Function(f) f).SelectMany(Function(f) File.ReadAllLines(f)))
    End Function

    ''' <summary>Lines of program 1000 with this message number in the scan error log.</summary>
    Public Function Logged(ByVal msgNo As String) As Integer
        Const log As String = "/FlashDisk/BT_FILES/drv1/LAT/log/HTERRLOG.TXT"
        ' A line counts if it holds "1000", the message number and a space, so Logged("KDPL1E")
        ' does not count "KDPL1E05" lines. A missing log gives 0; the log is never cleared here,
        ' so tests compare before and after counts.
        Return If(File.Exists(log), File.ReadAllLines(log).Count(Function(l) l.Contains("1000" & msgNo & " ")), 0)
    End Function

End Module
