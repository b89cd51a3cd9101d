Imports Oracle.DataAccess.Client

''' <summary>
''' Checks what the program's start loads into the shared globals and what its end writes back. It
''' also checks the message and name-master lookups and how the database parses a full-width space.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' With SNAME and SYSTM empty and no definition file, each test starts from the built-in
    ''' definition and adds only the master rows it needs.
    ''' </summary>
    Public Sub New()
        Sql("DELETE FROM SNAME", "DELETE FROM SYSTM")
        IO.File.Delete(IO.Path.Combine(BinDir, "INI", "H2162KC_会計売上詳細表.xml"))
    End Sub

    <Fact>
    Public Sub Start_reads_settings_switches_definition_system_master_and_names()
        Dim settings = TestSettings()
        settings.Xml週開始曜日 = 2
        WriteSettings(settings)
        ' The expected switches come from VALUE1 and VALUE2 of company 1's MAIN 999 rows: 1 for
        ' SUB 47, 1 and 5 for SUB 319, and 3 for SUB 363. The SYSTM row gives 4, 20 and 1 for year
        ' start, closing day and multiple tax.
        Sql("INSERT INTO SNAME VALUES (1, 999, 47, NULL, 1, NULL), (1, 999, 319, NULL, 1, 5), (1, 999, 363, NULL, 3, NULL), (1, 7, 1, '現金', NULL, NULL), (2, 999, 232, NULL, 1, NULL)",
            "INSERT INTO SYSTM (KAISYA, HAJIME, SIME, MULTITAX) VALUES (1, 4, 20, 1)")
        Dim strName As String = Nothing
        Dim intMultipleTax As Integer
        RunProgram(Sub(screen)
                       ' Find with two values needs gdtbSname keyed on two columns; (7, 1) is the
                       ' cash row inserted above.
                       strName = CStr(gdtbSname.Rows.Find(New Object() {7, 1})("NM"))
                       intMultipleTax = gobjCommDB.MultipleTax
                   End Sub)
        Assert.Equal(TestDb, gstrIniオラクル)
        Assert.Equal(2, gintIni週開始曜日)
        Assert.Equal(1234, gintIniSuperPassWord)
        ' The start date is today as a yyyyMMdd number.
        Assert.Equal(Integer.Parse(Now.ToString("yyyyMMdd")), gintSTART_Date)
        Assert.Equal({1, 0, 1, 5, 3}, {gintIni取消中止, gintDkubn30, gintTaxFree, gintTaxFreeVal2, gintPoint_Tender})
        Assert.Equal({4, 20, 1}, {gint期首, gint締日, intMultipleTax})
        Assert.Equal("現金", strName)
        Assert.Equal("会計売上詳細表", gHeaderTitle)
        Assert.StartsWith("店舗コード", gudt項目Data(C_店舗).mstrName)
        Assert.Equal(9999L, gudt項目Data(C_レジ).mlngInitTo)
        Assert.True(gudtラジオボックス項目Data(2).mblnchkNm1_Chk)
        Assert.Equal("期間指定", gudtラジオボックス項目Data(2).mstrGbxNm.Trim())
    End Sub

    <Fact>
    Public Sub Without_settings_the_switches_stay_zero_and_the_end_writes_the_operator_back()
        WriteSettings(TestSettings())
        RunProgram(Sub(screen)
                       ' Values changed while running are expected to be written to the settings
                       ' file when the program ends with F1.
                       screen.glngIni担当者 = 42
                       gintIni担当Level = 3
                       gstrIniCSV_WRITE_PATHLast = "/tmp/last"
                   End Sub)
        ' SNAME was emptied by the constructor, so no switch is set.
        Assert.Equal({0, 0, 0}, {gintIni取消中止, gintTaxFree, gintPoint_Tender})
        Dim db As New clsCommDB.mclsCommDB With {.mstrPATH = BinDir}
        Assert.True(db.pfc共通開始(Nothing))
        ' The operator 42 is saved zero-padded to five digits.
        Assert.Equal("00042", db.Xml初期設定.Xml担当者)
        Assert.Equal(3, db.Xml初期設定.Xml担当Level)
        Assert.Equal("/tmp/last", db.Xml初期設定.XmlCSV_WRITE_PATHLast)
        Assert.Equal(TestDb, db.Xml初期設定.Xmlオラクル)
    End Sub

    <Fact>
    Public Sub Message_and_name_master_lookups_find_a_row_or_say_false()
        Sql("INSERT INTO SNAME VALUES (1, 999, 404, NULL, 2, 7)")
        Dim db As New clsCommDB.mclsCommDB With {.mstrPATH = BinDir}
        db.Xml初期設定.Xmlオラクル = TestDb
        Assert.True(db.pfcDBOpen())
        ' Message 90 has a row, so the lookup succeeds. Message 91 has none, and its lookup
        ' returns False without throwing.
        Assert.True(db.FncGET_MSG(90, 90))
        Assert.Equal("処理に失敗しました。異常発生のため、処理を中止します。", db.mstrMsg_1)
        Assert.False(db.FncGET_MSG(91, 91))
        ' MultipleTax is expected to be 0 when only the connection has been opened.
        Assert.Equal(0, db.MultipleTax)

        ' The name-master object shares the open connection and looks up the company, MAIN and SUB
        ' set in its first entry.
        Dim sname As New clsSNAME.mclsSNAME With {.mcnnMate = db.mcnnMate}
        sname.mudtSNAME(0).mintKAISYA = 1
        sname.mudtSNAME(0).mintMAIN = 999
        sname.mudtSNAME(0).mlngSUB = 404
        Assert.True(sname.fncその他名_get())
        Assert.Equal({2D, 7D}, {sname.mudtSNAME(0).mdecVALUE1, sname.mudtSNAME(0).mdecVALUE2})
        sname.mudtSNAME(0).mlngSUB = 405
        ' SUB 405 has no row, so the lookup returns False.
        Assert.False(sname.fncその他名_get())
        db.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub A_broken_screen_definition_shows_message_90_and_closes()
        WriteSettings(TestSettings())
        ' The XML stops after an opening tag, so reading the definition fails. The program is
        ' expected to show message 90's text and close before the screen appears.
        IO.File.WriteAllText(IO.Path.Combine(BinDir, "INI", "H2162KC_会計売上詳細表.xml"), "<XmlData><Xml名称>")
        Dim blnShown As Boolean = False
        Try
            RunProgram(Sub(screen) blnShown = True)
        Finally
            IO.File.Delete(IO.Path.Combine(BinDir, "INI", "H2162KC_会計売上詳細表.xml"))
        End Try
        Assert.False(blnShown)
        Assert.Equal({"処理に失敗しました。異常発生のため、処理を中止します。"}, Messages)
    End Sub

    <Fact>
    Public Sub The_database_takes_a_full_width_space_outside_quotes_as_white_space()
        Using cnn As New OracleConnection(TestDb)
            cnn.Open()
            Dim cmd As Common.DbCommand = cnn.CreateCommand()
            ' A full-width space stands before AS outside the quotes, and the one inside the
            ' literal must come back unchanged.
            cmd.CommandText = "SELECT 'a　b'　AS DATA6"
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal("a　b", reader("DATA6"))
            End Using
        End Using
    End Sub
End Class
