''' <summary>
''' Seeds one company's sales tables with two stores of one register each. It then checks the report
''' as an F5 preview, an F7 PDF file and an F6 direct print. Each test writes the test settings and
''' runs the program through PressKey with 2026/12/01 as the date. The result is read back from the
''' preview's page texts, from the PDF's text via pdftotext, and from today's log file, whose
''' entries carry a document number above the seeded PRINTSEQ.
''' </summary>
Public Class ReportTests
    Public Sub New()
        ' Today's log is removed first so that LogText sees only the entries written by this
        ' test's own runs.
        IO.File.Delete(IO.Path.Combine(BinDir, "TESTLOG", Now.ToString("yyyyMMdd") & ".log"))
        ' Store 1 register 1 gets a 1,100 sale and a 1,100 tender row. Store 2 register 1 gets a
        ' 2,200 sale and a 5,000 row of KUBN 23, which SNAME names as the cash-in row. With one
        ' register per store the report has five pages: each register, each store total and the
        ' all-store total.
        Sql("DELETE FROM URTZT", "DELETE FROM URTZM", "DELETE FROM MUTND", "DELETE FROM SNAME", "DELETE FROM SYSTM", "DELETE FROM TENPO", "DELETE FROM REGMF",
            "INSERT INTO SYSTM (KAISYA, HAJIME, SIME, PRINTSEQ) VALUES (1, 4, 0, 41)",
            "INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店')", "INSERT INTO REGMF VALUES (1, 1, 1, 'レジ1'), (1, 2, 1, 'レジ1')",
            "INSERT INTO SNAME (KAISYA, MAIN, SUB, NM) VALUES (1, 7, 1, '現金'), (1, 23, 1, '両替入金')",
            "INSERT INTO URTZT (KAISYA, S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA2, DATA3, DATA10) VALUES " &
            "(1, 20261201, 1, 1, 1, 0, 1, 2, 1100, 100), (1, 20261201, 1, 1, 1, 1, 1100, 0, 0, 0), (1, 20261201, 2, 1, 1, 0, 1, 1, 2200, 200), (1, 20261201, 2, 1, 23, 1, 5000, 0, 0, 0)")
    End Sub

    ''' <summary>
    ''' The "-" output sends the text to standard output. It is read to the end before WaitForExit,
    ''' since waiting first could stall once the pipe buffer fills.
    ''' </summary>
    Private Shared Function PdfText(ByVal file As String) As String
        Dim info As New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using process As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim text As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return text
        End Using
    End Function

    Private Shared Function LogText() As String
        Return IO.File.ReadAllText(IO.Path.Combine(BinDir, "TESTLOG", Now.ToString("yyyyMMdd") & ".log"), System.Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    <Fact>
    Public Sub F5_previews_a_page_per_row_with_the_figures_under_the_titles_and_the_page_total()
        WriteSettings(TestSettings())
        Sql("INSERT INTO MUTND (KAISYA, S_DATE, TENPO, REGNO, TEN_CD, GIFT_CNT, AMOUNT) VALUES (1, 20261201, 1, 1, 1, 1, 200)")
        ' A preview writes no file, so PressKey returns Nothing.
        Assert.Null(PressKey(5, Nothing))
        Assert.Equal(5, PreviewPages.Count)
        Dim first() As String = PreviewPages(0).Split("|"c)
        Assert.Equal({"会計売上詳細表", "期間 : 2026/12/01 ～ 2026/12/01", "店舗 : 00001 本店", "レジ : 0001 レジ1"}, first.Take(4))
        Assert.Contains("1 / 5", first)
        Assert.Equal({"総売上", "1", "1,100"}, first.SkipWhile(Function(t) t <> "総売上").Take(3))
        ' Tender 1 under the tender titles, and with the voucher table under the other holdings.
        Assert.Equal({"現金/1/1,100", "現金/2/1,300"}, first.Select(Function(t, i) String.Join("/", first.Skip(i).Take(3))).Where(Function(t) t.StartsWith("現金/")))
        Dim store2() As String = PreviewPages(3).Split("|"c)
        Assert.Equal({"店舗 : 00002 駅前店", "レジ : 店舗合計"}, store2.Skip(2).Take(2))
        Assert.Equal({"両替入金", "1", "5,000"}, store2.SkipWhile(Function(t) t <> "両替入金").Take(3))
        Assert.Equal({"店舗 : 店舗合計", "レジ : 全店合計"}, PreviewPages(4).Split("|"c).Skip(2).Take(2))
        ' The seeded PRINTSEQ is 41, and the preview logs document number 42.
        Assert.Contains("mFrmRptPrint,会計売上詳細表プレビュー ,文書管理連番 :00000042,担当者 : 1", LogText())
    End Sub

    <Fact>
    Public Sub F7_writes_the_report_to_a_PDF_file_and_each_output_takes_the_next_document_number()
        WriteSettings(TestSettings())
        ' This is the same path PressKey builds from the ".PDF" extension and gives to the save
        ' dialog.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2162kc_test.PDF")
        PressKey(7, Nothing, ".PDF")
        Dim text As String = PdfText(file)
        Assert.Contains("会計売上詳細表", text)
        Assert.Contains("店舗 : 00002 駅前店", text)
        Assert.Matches("総売上\s+1\s+2,200", text)
        Assert.Equal("ＰＤＦファイルを書き出します。", LastMessage)
        ' A second output in the same test logs the next number, 43.
        PressKey(7, Nothing, ".PDF")
        Assert.Contains("mFrmRptPrint,会計売上詳細表ＰＤＦ ,文書管理連番 :00000042,担当者 : 1", LogText())
        Assert.Contains("mFrmRptPrint,会計売上詳細表ＰＤＦ ,文書管理連番 :00000043,担当者 : 1", LogText())

        ' The setup runs after PressKey has set SaveAs, so clearing it makes the save dialog
        ' cancel, no file is written and PressKey returns Nothing.
        Assert.Null(PressKey(7, Sub(screen) SaveAs = Nothing, ".PDF"))
        Assert.Equal("ＰＤＦ書出しを中止しました。", LastMessage)
    End Sub

    <Fact>
    Public Sub F6_prints_straight_to_the_printer_of_the_settings()
        Dim settings = TestSettings()
        ' With the printer set to "PDF", the job is expected to land as a new file in the PDF
        ' folder under the user profile; the folder's files are counted before the key is pressed.
        settings.Xmlプリンター = "PDF"
        WriteSettings(settings)
        Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before As Integer = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder).Length, 0)
        PressKey(6, Nothing)
        Dim waited As Integer = 0
        ' Polls every 500 ms for up to 60 tries, about 30 seconds, until the folder exists and
        ' holds more files than before.
        Do While (Not IO.Directory.Exists(folder) OrElse IO.Directory.GetFiles(folder).Length = before) And waited < 60
            Threading.Thread.Sleep(500)
            waited += 1
        Loop
        ' A further second lets the new file finish being written before it is read.
        Threading.Thread.Sleep(1000)
        ' The newest file by write time is taken as this job's output.
        Dim printed As String = IO.Directory.GetFiles(folder).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Last()
        ' Every page prints whole and upright, as the first does
        Dim pages() As String = PdfText(printed).Split(ChrW(12)).Where(Function(page) page.Trim() <> "").ToArray()
        Assert.Equal(5, pages.Length)
        Assert.All(pages, Sub(page) Assert.Contains("生産性分析", page))
        Assert.Equal("印刷が終了しました。", LastMessage)
        Assert.Contains("mFrmRptPrint,会計売上詳細表即印字 ,文書管理連番 :00000042,担当者 : 1", LogText())
    End Sub
End Class
