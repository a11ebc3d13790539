Public Class Explore
    <Fact>
    Public Sub Flow()
        Pack.Reset() : Parts() : InProcess()
        Using f As New frm2020
            Console.WriteLine("2020 Enter -> " & Press(f, Keys.Return))
        End Using
        Using f As New frm2025
            Console.WriteLine("2025 scan -> " & Input(f, "P9000000001AB100010S00001") & " st " & f.mint2025status)
            Console.WriteLine("2025 scan2 -> " & Input(f, "P9000000002AB100010S00002") & " st " & f.mint2025status)
        End Using
        Using f As New CartonLabelForm2
            Console.WriteLine("2035 Enter -> " & Press(f, Keys.Return) & " pkg " & gstrctPPDisp.intNumOfPkg)
        End Using
        Using f As New PackingForm
            Console.WriteLine("2045 scan -> " & Input(f, "P9000000001AB100010S00001") & " st " & f.mint2045status)
            Console.WriteLine("2045 scan -> " & Input(f, "P9000000001AB100010S00001") & " st " & f.mint2045status)
            Console.WriteLine("2045 scan2 -> " & Input(f, "P9000000002AB100010S00002") & " st " & f.mint2045status)
        End Using
        Using f As New PackLabelScanForm
            Console.WriteLine("2060 scan -> " & Input(f, "OP192168001010") & " st " & f.mint2060status)
        End Using
        Using f As New ScanInputForm
            Console.WriteLine("2E85 scan -> " & Input(f, "OP192168001010") & " st " & f.mint2E85status)
        End Using
        For Each d In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.DAT", IO.SearchOption.AllDirectories)
            Console.WriteLine(d) : Console.WriteLine(IO.File.ReadAllText(d))
        Next
        Using f As New StockSearchForm
            Console.WriteLine("2E45 Enter -> " & Press(f, Keys.Return))
        End Using
        Using f As New CartonLabelForm3
            Console.WriteLine("2E50 F1 -> " & Press(f, Keys.F1))
            Console.WriteLine("2E50 Enter -> " & Press(f, Keys.Return))
        End Using
    End Sub
End Class
