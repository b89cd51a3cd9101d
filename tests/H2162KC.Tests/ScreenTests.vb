''' <summary>
''' Drives the print-range screen through RunProgram and checks its defaults, field validation,
''' function-key routing and operator input. It also checks the store-name lookup and the effects of
''' the settings and of a definition file. Each test writes the test settings first. The body runs
''' on the UI thread once the screen is shown, and the program is then closed with F1. The
''' constructor leaves no SNAME rows and a store master holding store 1 of company 1 and store 1 of
''' company 2.
''' </summary>
Public Class ScreenTests
    Public Sub New()
        Sql("DELETE FROM SNAME", "DELETE FROM TENPO", "INSERT INTO TENPO VALUES (1, 1, '本店'), (2, 1, '別会社店')")
    End Sub

    ''' <summary>
    ''' The invariant culture keeps each "/" in the format a slash, so the text matches the screen's
    ''' date whatever the machine's date separator is.
    ''' </summary>
    Private Shared Function Today(ByVal format As String) As String
        Return Now.ToString(format, Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub The_screen_shows_the_definition_items_groups_presets_header_and_keys()
        WriteSettings(TestSettings())
        RunProgram(Sub(screen)
                       Assert.True(screen.txt店舗From.Visible And screen.txt店舗To.Visible And screen.txtレジTo.Visible)
                       ' The store range defaults to 0 to 99999 and the register range to 0 to
                       ' 9999.
                       Assert.Equal({"0", "99999", "0", "9999"}, {screen.txt店舗From.Text, screen.txt店舗To.Text, screen.txtレジFrom.Text, screen.txtレジTo.Text})
                       Assert.Equal(Today("yyyy/MM"), screen.txt年月From.Text)
                       Assert.Equal(Today("yyyy/MM/dd"), screen.txt日付From.Text)
                       ' The end date stays hidden until the period radio button rbn2_6 is chosen.
                       Assert.False(screen.txt日付To.Visible)
                       screen.rbn2_6.Checked = True
                       Assert.True(screen.txt日付To.Visible)
                       Assert.True(screen.rbn2_1.Visible And screen.rbn2_6.Visible)
                       Assert.Equal("期間指定", screen.rbn2_6.Text)
                       Assert.Equal({True, True, True, False}, {screen.chk1_1.Checked, screen.chk1_2.Checked, screen.chk1_3.Checked, screen.chk2_1.Visible})
                       Assert.Equal("店舗合計", screen.chk1_3.Text)
                       Assert.False(screen.rbn1_1.Visible)
                       ' Header slots 0, 1 and 8 hold the report title, the program code and the
                       ' operator padded to five digits.
                       Assert.Equal({"会計売上詳細表", "H2162KC", "00001"}, {screen.CntHP.mcntHP_NAME(0), screen.CntHP.mcntHP_NAME(1), screen.CntHP.mcntHP_NAME(8)})
                       Assert.Equal("ＣＳＶ", screen.CntFP.mcntFPstrB_NAME(8))
                       ' Key 17, which is Shift plus F5, is enabled; F2 is not.
                       Assert.True(screen.CntFP.mcntFPintF_FUNC(17))
                       Assert.False(screen.CntFP.mcntFPintF_FUNC(2))
                       Assert.Equal(1L, screen.glngIni担当者)
                   End Sub)
    End Sub

    <Fact>
    Public Sub A_value_out_of_range_or_no_date_sets_the_error_and_memo_and_a_corrected_one_clears_it()
        WriteSettings(TestSettings())
        RunProgram(Sub(screen)
                       ' Validation runs when focus leaves a box, so each check sets a text and
                       ' then moves focus elsewhere.
                       screen.txt店舗From.Focus()
                       ' 100000 is one above the 99999 upper limit.
                       screen.txt店舗From.Text = "100000"
                       screen.txt店舗To.Focus()
                       Assert.True(screen.mblnERR_On)
                       Assert.Equal("店舗を設定してください。　０－９９９９９", screen.CntFP.mcntFPstrMsg)
                       screen.txt店舗From.Focus()
                       screen.txt店舗From.Text = "12"
                       screen.txt日付From.Focus()
                       Assert.False(screen.mblnERR_On)
                       Assert.Equal("", screen.CntFP.mcntFPstrMsg)
                       ' 2026/02/30 has the right form but is no real date.
                       screen.txt日付From.Text = "2026/02/30"
                       screen.txtレジFrom.Focus()
                       Assert.True(screen.mblnERR_On)
                       Assert.Equal("日付を設定してください。", screen.CntFP.mcntFPstrMsg)
                       screen.txt日付From.Focus()
                       ' Eight digits without separators are accepted and rewritten as yyyy/MM/dd.
                       screen.txt日付From.Text = "20260228"
                       screen.txtレジFrom.Focus()
                       Assert.False(screen.mblnERR_On)
                       Assert.Equal("2026/02/28", screen.txt日付From.Text)
                       screen.txt店舗From.Focus()
                       screen.txt店舗From.Text = "100000"
                       ' Moving focus to a function-key button is expected to raise no error for
                       ' the bad 100000 and to set no cancel flag.
                       screen.CntFP.Controls.OfType(Of Button)().First().Focus()
                       Assert.False(screen.mblnERR_On)
                       Assert.False(screen.mblnChk_Cancel)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Function_keys_reach_the_program_only_when_enabled_and_shift_adds_twelve()
        WriteSettings(TestSettings())
        Dim keys As New List(Of Integer)
        RunProgram(Sub(screen)
                       ' The handler records each key number the program receives.
                       AddHandler screen.Frmプリント範囲_Out, Sub(n) keys.Add(n)
                       screen.CntFP.mcntFPstrMsg = "message"
                       ' F2 is disabled and F3 arrives as 3. Shift+F1 arrives as 1 + 12 = 13,
                       ' while Shift+F4, which would be 16, is expected not to arrive, giving {3,
                       ' 13}.
                       For Each key As Keys In {Windows.Forms.Keys.F2, Windows.Forms.Keys.F3, Windows.Forms.Keys.F1 Or Windows.Forms.Keys.Shift, Windows.Forms.Keys.F4 Or Windows.Forms.Keys.Shift}
                           CallPrivate(screen, "OnKeyDown", New KeyEventArgs(key))
                       Next
                       Assert.Equal({3, 13}, keys)
                       ' A received key also clears the message line.
                       Assert.Equal("", screen.CntFP.mcntFPstrMsg)
                       ' Once key 13 is disabled, calling the key check directly adds nothing.
                       screen.Fkey(13) = False
                       screen.CntFP.cntFkey_Down_Chk(13)
                       Assert.Equal({3, 13}, keys)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Shift_F1_takes_up_to_five_digits_as_the_operator_for_the_header_and_the_settings()
        WriteSettings(TestSettings())
        Dim headers As New List(Of String)
        RunProgram(Sub(screen)
                       ' Only the first answer, three digits, is taken. Cancel (Nothing), empty,
                       ' six digits and a non-digit all leave the operator at 00123.
                       For Each answer As String In {"123", Nothing, "", "123456", "12a"}
                           OperatorInput = answer
                           screen.CntFP.cntFkey_Down_Chk(13)
                           headers.Add(screen.CntHP.Controls(8).Text)
                       Next
                   End Sub)
        Assert.Equal({"00123", "00123", "00123", "00123", "00123"}, headers)
        ' After the program ends, the settings file holds the same padded operator, 00123.
        Dim db As New clsCommDB.mclsCommDB With {.mstrPATH = BinDir}
        Assert.True(db.pfc共通開始(Nothing))
        Assert.Equal("00123", db.Xml初期設定.Xml担当者)
    End Sub

    <Fact>
    Public Sub The_store_name_comes_from_the_store_master_of_the_company()
        WriteSettings(TestSettings())
        RunProgram(Sub(screen)
                       Assert.Equal("本店", screen.fncTenpo_Nm_Get(1))
                       ' Store 2 exists only as a row of company 2, so company 1's lookup yields
                       ' an empty name.
                       Assert.Equal("", screen.fncTenpo_Nm_Get(2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub A_processing_store_fixes_the_store_boxes_and_unticks_all_stores()
        Dim settings = TestSettings()
        ' Processing store 12 is expected to fill both store boxes with 12 and lock them.
        settings.Xml処理店舗 = 12
        WriteSettings(settings)
        RunProgram(Sub(screen)
                       Assert.Equal({"12", "12"}, {screen.txt店舗From.Text, screen.txt店舗To.Text})
                       Assert.False(screen.txt店舗From.Enabled Or screen.txt店舗To.Enabled)
                       Assert.False(screen.chk1_3.Checked)
                   End Sub)
    End Sub

    <Fact>
    Public Sub A_definition_file_beside_the_program_replaces_the_built_in_one()
        WriteSettings(TestSettings())
        Dim definition As CsvReportForm.XmlData = Nothing
        OnUi(Sub()
                 Dim form As New CsvReportForm
                 ' The built-in definition, read from the form after subXML_NoFile, is the
                 ' template changed and written below.
                 CallPrivate(form, "subXML_NoFile")
                 definition = form.mXml画面定義
             End Sub)
        ' This group line is expected to make chk2_1 visible, labelled 日計 inside a group titled
        ' ＣＳＶ出力単位.
        definition.Xmlチェック2 = "Use,1,ＣＳＶ出力単位,222,400,590,062,1,152,024,日計,0,388,024,box2,0,588,024,box3,0,788,024,box4,0,588,024,box5,0,588,024,box6,"
        ' Only the 99999 upper store limit becomes 500, which then shows in the store To box.
        definition.Xml店舗 = definition.Xml店舗.Replace("0000000099999", "0000000000500")
        ' The file name joins the program code and the report title and sits in the INI folder
        ' beside the program.
        Dim file As String = IO.Path.Combine(BinDir, "INI", "H2162KC_会計売上詳細表.xml")
        Using writer As New IO.StreamWriter(file, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(CsvReportForm.XmlData))
            serializer.Serialize(writer, definition)
        End Using
        Try
            RunProgram(Sub(screen)
                           Assert.True(screen.chk2_1.Visible)
                           Assert.Equal({"日計", "ＣＳＶ出力単位"}, {screen.chk2_1.Text, screen.chk2_1.Parent.Text})
                           Assert.Equal("500", screen.txt店舗To.Text)
                       End Sub)
        Finally
            ' Deleting the file in Finally keeps the built-in definition for the other tests.
            IO.File.Delete(file)
        End Try
    End Sub
End Class
