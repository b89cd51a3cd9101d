''' <summary>
''' Checks the CSV that PressKey(8, …) writes from URTZT, URTZM and MUTND data: the title and header
''' lines, one row per register, a 9999 store-total row per store, and a 9999 all-stores row whose
''' store is empty. The columns cover sales, returns, tenders, deposits, discounts, cancels,
''' tax-free sales, tax rates and points. The constructor empties the tables and seeds two stores
''' with two registers each plus SNAME names, so every test starts from that data and adds its own
''' rows. A test may change the screen in the callback before the key press, then reads the lines
''' back, mostly as header-keyed rows from CsvRows. A Nothing result means no CSV came back, and
''' Messages and LastMessage show what the user was told.
''' </summary>
Public Class CsvTests
    Public Sub New()
        WriteSettings(TestSettings())
        ' The SNAME insert crosses five main codes with sub numbers 1 to 20 and names each by its
        ' prefix and number. For example, main 7 sub 1 gets 'テ1', the name that tender columns
        ' such as テンダー＿テ1＿回数 carry; likewise 23 gives 入2 for sub 2, and 25 and 26 give 値1 and 一1.
        ' The deletes leave URTZT, URTZM and MUTND empty for each test.
        Sql("DELETE FROM URTZT", "DELETE FROM URTZM", "DELETE FROM MUTND", "DELETE FROM SNAME", "DELETE FROM SYSTM",
            "DELETE FROM TENPO", "DELETE FROM REGMF",
            "INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店')",
            "INSERT INTO REGMF VALUES (1, 1, 1, 'レジ1'), (1, 1, 2, 'レジ2'), (1, 2, 1, 'レジ1'), (1, 2, 2, 'レジ2')",
            "INSERT INTO SNAME (KAISYA, MAIN, SUB, NM) SELECT 1, M.MAIN, S, M.P || S FROM (VALUES (7, 'テ'), (23, '入'), (24, '出'), (25, '値'), (26, '一')) AS M (MAIN, P), generate_series(1, 20) AS S")
    End Sub

    ''' <summary>A URTZT row of company 1 (columns, values).</summary>
    Private Shared Function Urtzt(ByVal columns As String, ByVal values As String) As String
        ' For example, Urtzt("S_DATE, TENPO", "20261201, 1") gives INSERT INTO URTZT (KAISYA,
        ' S_DATE, TENPO) VALUES (1, 20261201, 1), so columns and values must match in count and
        ' order.
        Return "INSERT INTO URTZT (KAISYA, " & columns & ") VALUES (1, " & values & ")"
    End Function

    Private Shared Function Find(ByVal rows As List(Of Dictionary(Of String, String)), ByVal tenpo As String, ByVal regno As String) As Dictionary(Of String, String)
        ' Single throws unless exactly one row matches, so a duplicate or missing register fails
        ' the test here. Because And evaluates both sides, every row needs both header keys. The
        ' all-stores row has an empty store, as in Find(rows, "", "9999").
        Return rows.Single(Function(r) r("店舗") = tenpo And r("ﾚｼﾞ番号") = regno)
    End Function

    <Fact>
    Public Sub F8_writes_the_title_line_and_a_row_per_register_store_and_all_stores()
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA2, DATA3, DATA10"
        ' The 20261130 row lies outside the day fetched, so register 2 of store 2 shows 330, not
        ' 330 + 990. The store-2 register-1 row is a return (KUBN 2), so it lands in the return
        ' columns as -1 and -550.
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 0, 1, 2, 1100, 100"), Urtzt(cols, "20261201, 1, 2, 1, 0, 1, 1, 2200, 200"),
            Urtzt(cols, "20261201, 2, 1, 2, 0, 0, -1, -550, -50"), Urtzt(cols, "20261201, 2, 2, 1, 0, 1, 1, 330, 30"),
            Urtzt(cols, "20261130, 2, 2, 1, 0, 1, 1, 990, 90"))
        Dim lines() As String = PressKey(8, Nothing)
        Assert.Equal("会計売上詳細表(日次)(H2162KC)", lines(0))
        Assert.StartsWith("店舗,店舗名称,ﾚｼﾞ番号,ﾚｼﾞ名称,純売上＿総売上＿回数,純売上＿総売上＿金額,純売上＿返品＿回数,純売上＿返品＿金額,純売上＿値1＿回数,", lines(1))
        ' Skip(2) drops the title and header lines, and each line is cut to its first eight fields
        ' with a trailing comma added to match the expected text. Store 1 totals 1100 + 2200 =
        ' 3300 over 2 sales, and all stores give 3300 + 330 = 3630 over 3.
        Assert.Equal({"1,本店,1,レジ1,1,1100,0,0,", "1,本店,2,レジ2,1,2200,0,0,", "1,本店,9999,店舗合計,2,3300,0,0,",
                      "2,駅前店,1,レジ1,0,0,-1,-550,", "2,駅前店,2,レジ2,1,330,0,0,", "2,駅前店,9999,店舗合計,1,330,-1,-550,",
                      ",店舗合計,9999,全店合計,3,3630,-1,-550,"},
                     lines.Skip(2).Select(Function(l) String.Join(",", l.Split(","c).Take(8)) & ","))
        Dim rows = CsvRows(lines)
        ' The net total adds sales and returns: store 2 gives 330 − 550 = −220, and all stores
        ' give 3630 − 550 = 3080. The tax column sums DATA10 the same way: 300, −20, 280.
        Assert.Equal({"1100", "2200", "3300", "-550", "330", "-220", "3080"}, rows.Select(Function(r) r("純売上＿純売上計＿金額")))
        Assert.Equal({"100", "200", "300", "-50", "30", "-20", "280"}, rows.Select(Function(r) r("純売上＿消費税＿金額")))
        Assert.Equal("ＣＳＶ書出しが終了しました。", LastMessage)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub Register_8888_counts_only_in_store_and_all_store_rows_and_the_ticks_choose_the_levels()
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3"
        ' Register 8888 gets no row of its own, but its 200 joins register 1's 100 in the store
        ' and all-stores totals (300). Register 2 has no data and no row here.
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 0, 100"), Urtzt(cols, "20261201, 1, 8888, 1, 0, 200"))
        Dim rows = CsvRows(PressKey(8, Nothing))
        Assert.Equal({"1/1/100", "1/9999/300", "/9999/300"}, rows.Select(Function(r) r("店舗") & "/" & r("ﾚｼﾞ番号") & "/" & r("純売上＿総売上＿金額")))

        ' Unchecking both chk1_1 and chk1_3 leaves only the store-total row.
        rows = CsvRows(PressKey(8, Sub(screen)
                                       screen.chk1_1.Checked = False
                                       screen.chk1_3.Checked = False
                                   End Sub))
        Assert.Equal({"1/9999/300"}, rows.Select(Function(r) r("店舗") & "/" & r("ﾚｼﾞ番号") & "/" & r("純売上＿総売上＿金額")))

        ' With the title item's flag on, every register of the register master gets its rows.
        rows = CsvRows(PressKey(8, Sub(screen) gudt項目Data(0).mintFlag = 1))
        Assert.Equal({"1/1/100", "1/2/0", "1/9999/300", "2/1/0", "2/2/0", "2/9999/0", "/9999/300"},
                     rows.Select(Function(r) r("店舗") & "/" & r("ﾚｼﾞ番号") & "/" & r("純売上＿総売上＿金額")))
    End Sub

    <Fact>
    Public Sub Sales_and_returns_split_tax_non_taxable_sales_and_productivity()
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, KYAKU, DATA1, DATA2, DATA3, DATA9, DATA10, DATA11"
        ' The 500 row gets a DELDATE, so it is left out. The split then checks out as 1100 − 300 −
        ' 100 non-taxable = 700 tax-inclusive, made of 630 net and 70 tax.
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 0, 0, 2, 5, 1100, 100, 80, 20"), Urtzt(cols, "20261201, 1, 1, 2, 0, 1, -1, -1, -300, 0, -30, 0"),
            Urtzt(cols, "20261201, 1, 1, 1, 0, 0, 1, 1, 500, 0, 50, 0"),
            "UPDATE URTZT SET DELDATE = 20261202 WHERE DATA3 = 500")
        Dim row = Find(CsvRows(PressKey(8, Nothing)), "1", "1")
        Assert.Equal({"1", "1100", "-1", "-300", "70"}, {row("純売上＿総売上＿回数"), row("純売上＿総売上＿金額"), row("純売上＿返品＿回数"), row("純売上＿返品＿金額"), row("純売上＿消費税＿金額")})
        Assert.Equal({"630", "70", "700"}, {row("消費税計算＿総額課税＿税抜売上"), row("消費税計算＿総額課税＿税金額"), row("消費税計算＿総額課税＿税込額")})
        Assert.Equal({"100", "0", "100"}, {row("消費税計算＿非課税＿税抜売上"), row("消費税計算＿非課税＿税金額"), row("消費税計算＿非課税＿税込額")})
        ' Productivity: net 630 + 100 non-taxable = 730; items 5 + (−1) = 4; customers 0 + 1 = 1;
        ' 730 / 1 = 730 per customer; 730 / 4 = 182.5, written as 182.
        Assert.Equal({"730", "4", "1", "730", "182"}, {row("生産性分析＿税抜売上"), row("生産性分析＿売上点数"), row("生産性分析＿客数"), row("生産性分析＿客単価"), row("生産性分析＿平均単価")})
    End Sub

    <Fact>
    Public Sub Tenders_come_from_the_tender_rows_and_the_voucher_table()
        Sql(Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA3", "20261201, 1, 1, 1, 0, 1, 1500"),
            Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1", "20261201, 1, 1, 1, 1, 800"),
            Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA2, DATA8, DATA10", "20261201, 1, 1, 1, 3, 500, 0, 0, 1"),
            "INSERT INTO MUTND (KAISYA, S_DATE, TENPO, REGNO, TEN_CD, GIFT_CNT, AMOUNT) VALUES (1, 20261201, 1, 1, 1, 1, 200)")
        Dim row = Find(CsvRows(PressKey(8, Nothing)), "1", "1")
        Assert.Equal({"1", "800", "1", "500"}, {row("テンダー＿テ1＿回数"), row("テンダー＿テ1＿金額"), row("テンダー＿テ3＿回数"), row("テンダー＿テ3＿金額")})
        ' The voucher table row (TEN_CD 1, AMOUNT 200) joins the テ1 tender row's 800, giving 1000
        ' over a count of 2.
        Assert.Equal({"2", "1000"}, {row("その他在高＿テ1＿枚数"), row("その他在高＿テ1＿金額")})
        Assert.Equal("200", row("現金在高＿前受金（現金）＿金額"))
    End Sub

    <Fact>
    Public Sub Deposits_and_withdrawals_fill_their_slots_the_day_totals_and_the_cash_on_hand()
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1"
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 1, 800"), Urtzt(cols, "20261201, 1, 1, 23, 2, 1000"), Urtzt(cols, "20261201, 1, 1, 23, 2, 500"),
            Urtzt(cols, "20261201, 1, 1, 24, 0, 300"))
        Dim row = Find(CsvRows(PressKey(8, Nothing)), "1", "1")
        ' The two KUBN 23 rows with DKUBN 2 fill slot 入2 (1000 + 500 over 2), while the KUBN 24
        ' row with DKUBN 0 lands in the withdrawal column その他. The same sums reappear in the
        ' cash-on-hand deposit and withdrawal columns.
        Assert.Equal({"2", "1500", "1", "300"}, {row("入金＿入2＿回数"), row("入金＿入2＿金額"), row("出金＿その他＿回数"), row("出金＿その他＿金額")})
        Assert.Equal({"2", "1500", "1", "300"}, {row("現金在高＿レジ入金＿回数"), row("現金在高＿レジ入金＿金額"), row("現金在高＿レジ出金＿回数"), row("現金在高＿レジ出金＿金額")})
        Assert.Equal("2600", row("現金在高＿現金在高金＿金額"))
    End Sub

    <Fact>
    Public Sub Discounts_from_the_discount_lines_and_the_sales_rows_also_start_a_row()
        Sql(Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3, DATA5, DATA6", "20261201, 1, 1, 1, 0, 1000, 2, -50"),
            Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA5, DATA6", "20261201, 1, 2, 0, 0, 1, -100"),
            "INSERT INTO URTZM (KAISYA, S_DATE, TENPO, REGNO, KUBN, MKUBN, NKUBN, NEBKS, SKEIANBN) VALUES (1, 20261201, 1, 1, 1, 0, 1, -120, 0), (1, 20261201, 1, 1, 1, 0, 1, 30, 0)")
        Dim rows = CsvRows(PressKey(8, Nothing))
        Dim row = Find(rows, "1", "1")
        ' The two URTZM discount lines sum to −120 + 30 = −90 under 値1 with a count of 0. The
        ' sales row's DATA5 2 and DATA6 −50 fill 一2.
        Assert.Equal({"0", "-90", "1", "-50"}, {row("純売上＿値1＿回数"), row("純売上＿値1＿金額"), row("純売上＿一2＿回数"), row("純売上＿一2＿金額")})
        row = Find(rows, "1", "2")
        ' Register 2 has only a KUBN 0 row, yet it still gets a CSV row with 一1 count 1 and amount
        ' 0, and both totals carry the same values.
        Assert.Equal({"1", "0"}, {row("純売上＿一1＿回数"), row("純売上＿一1＿金額")})
        Assert.Equal({"1", "0"}, {Find(rows, "1", "9999")("純売上＿一1＿回数"), Find(rows, "", "9999")("純売上＿一1＿金額")})
    End Sub

    <Fact>
    Public Sub Cancels_and_voids_are_written_with_the_cancel_switch()
        Sql("INSERT INTO SNAME VALUES (1, 999, 47, NULL, 1, NULL)")
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DELDATE, DATA3"
        ' Every row here has a DELDATE yet is still counted, unlike the deleted sale in the tax
        ' test. Return-side amounts come out negated: 92 gives −200, and the two 94 rows give 2
        ' and −(100 + 50) = −150.
        Sql(Urtzt(cols, "20261201, 1, 1, 91, 0, 20261202, 500"), Urtzt(cols, "20261201, 1, 1, 92, 0, 20261202, 200"),
            Urtzt(cols, "20261201, 1, 1, 93, 0, 20261202, 300"), Urtzt(cols, "20261201, 1, 1, 94, 0, 20261202, 100"),
            Urtzt(cols, "20261201, 1, 1, 94, 0, 20261202, 50"))
        Dim row = Find(CsvRows(PressKey(8, Nothing)), "1", "1")
        Assert.Equal({"1", "500", "1", "-200", "1", "300", "2", "-150"},
                     {row("中止(売上)_回数"), row("中止(売上)_金額"), row("中止(返品)_回数"), row("中止(返品)_金額"),
                      row("取消(売上)_回数"), row("取消(売上)_金額"), row("取消(返品)_回数"), row("取消(返品)_金額")})
    End Sub

    <Fact>
    Public Sub Tax_free_sales_are_written_under_their_own_titles_with_the_tax_free_switch()
        Sql("INSERT INTO SNAME VALUES (1, 999, 319, NULL, 1, 0)",
            Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA3, DATA9", "20261201, 1, 1, 1, 82, 1, 50, 500"))
        Dim lines() As String = PressKey(8, Nothing)
        Assert.EndsWith(",免税取引回数,免税対象金額,免税金額,", lines(1))
        Dim row = Find(CsvRows(lines), "1", "1")
        Assert.Equal({"1", "500", "50"}, {row("免税取引回数"), row("免税対象金額"), row("免税金額")})
        ' With the switch off, the tax-free fetch runs no query and succeeds.
        gintTaxFree = 0
        OnUi(Sub() Assert.Equal(True, CallPrivate(New CsvReportForm, "FncTaxFree_Data_Get")))
    End Sub

    <Fact>
    Public Sub Two_tax_rates_fill_their_columns_and_daily_tabulation_writes_a_row_per_date()
        Sql("INSERT INTO SYSTM (KAISYA, HAJIME, SIME, MULTITAX) VALUES (1, 4, 0, 1)")
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA1, DATA3, DATA4, DATA5, DATA6"
        ' With MULTITAX 1, each DKUBN 101 row's DATA1 is its rate. Rate 8 fills slot 1 with 1000
        ' net and 80 tax (1080 inclusive), and rate 10 fills slot 2 with 1100 inclusive and 100
        ' tax (1000 net).
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 101, 8, 1000, 0, 80, 0"), Urtzt(cols, "20261201, 1, 1, 1, 101, 10, 0, 1100, 0, 100"),
            Urtzt(cols, "20261202, 1, 1, 1, 101, 10, 0, 2200, 0, 200"))
        Dim row = Find(CsvRows(PressKey(8, Nothing)), "1", "1")
        Assert.Equal({"8", "80", "10", "100"}, {row("純売上＿税率別消費税1＿税率"), row("純売上＿税率別消費税1＿金額"), row("純売上＿税率別消費税2＿税率"), row("純売上＿税率別消費税2＿金額")})
        Assert.Equal({"1000", "80", "1080", "1000", "100", "1100"},
                     {row("消費税計算＿税率別総額課税1＿税抜売上"), row("消費税計算＿税率別総額課税1＿税金額"), row("消費税計算＿税率別総額課税1＿税込額"),
                      row("消費税計算＿税率別総額課税2＿税抜売上"), row("消費税計算＿税率別総額課税2＿税金額"), row("消費税計算＿税率別総額課税2＿税込額")})

        Dim lines() As String = PressKey(8, Sub(screen)
                                                 screen.chk2_1.Checked = True
                                                 screen.rbn2_6.Checked = True
                                                 screen.txt日付To.Text = "2026/12/02"
                                             End Sub)
        Assert.Equal("会計売上詳細表(期間)(H2162KC)", lines(0))
        Dim rows = CsvRows(lines)
        ' By date, each day fills the rate slots from its own rows. On 20261202 only rate 10
        ' occurs, so it takes slot 1 and slot 2 shows rate 0.
        Assert.Equal({"20261201/1/1/8/10", "20261201/1/9999/8/10", "20261201//9999/8/10", "20261202/1/1/10/0", "20261202/1/9999/10/0", "20261202//9999/10/0"},
                     rows.Select(Function(r) r("日付") & "/" & r("店舗") & "/" & r("ﾚｼﾞ番号") & "/" & r("純売上＿税率別消費税1＿税率") & "/" & r("純売上＿税率別消費税2＿税率")))
        ' rows(3) is the 20261202 register-1 row, whose slot 1 holds that day's 200 tax.
        Assert.Equal("200", rows(3)("純売上＿税率別消費税1＿金額"))
    End Sub

    <Fact>
    Public Sub Point_carry_over_and_balance_come_from_register_8888_before_and_on_the_period()
        Const cols As String = "S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3, DATA11, DATA12"
        Sql(Urtzt(cols, "20261201, 1, 1, 1, 0, 100, 0, 0"), Urtzt(cols, "20261202, 1, 1, 1, 0, 100, 0, 0"),
            Urtzt(cols, "20261130, 1, 8888, 28, 28, 0, 500, 50"), Urtzt(cols, "20261201, 1, 8888, 28, 28, 0, 700, 70"),
            Urtzt(cols, "20261202, 1, 8888, 28, 28, 0, 900, 90"))
        Dim rows = CsvRows(PressKey(8, Nothing))
        ' The register-1 row shows zeros, while the store and all-stores rows take their carry-in
        ' balance from the 8888 row before the day (500/50) and their balance from the one on it
        ' (700/70). The 20261202 row plays no part.
        Assert.Equal({"0/0/0/0", "500/700/50/70", "500/700/50/70"},
                     rows.Select(Function(r) r("ポイント_前残") & "/" & r("ポイント_繰越残") & "/" & r("ポイント券_前残") & "/" & r("ポイント券_繰越残")))

        rows = CsvRows(PressKey(8, Sub(screen)
                                       screen.chk2_1.Checked = True
                                       screen.rbn2_6.Checked = True
                                       screen.txt日付To.Text = "2026/12/02"
                                   End Sub))
        ' By date, each day's carry-in is the balance of the day before: 12/01 gives 500/700 and
        ' 12/02 gives 700/900.
        Assert.Equal({"500/700", "700/900"}, rows.Where(Function(r) r("ﾚｼﾞ番号") = "9999" And r("店舗") = "1").Select(Function(r) r("ポイント_前残") & "/" & r("ポイント_繰越残")))
    End Sub

    <Fact>
    Public Sub A_failing_fetch_writes_nothing_and_logs_its_SQL()
        ' Renaming URTZM makes the fetch's query fail. The Finally block renames it back so later
        ' tests find the table.
        Sql(Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3", "20261201, 1, 1, 1, 0, 100"), "ALTER TABLE URTZM RENAME TO URTZM_GONE")
        Dim log As String = IO.Path.Combine(BinDir, "TESTLOG", Now.ToString("yyyyMMdd") & ".log")
        ' The day's log is deleted first, so the text read below comes only from this run; it is
        ' read as Shift_JIS.
        IO.File.Delete(log)
        Try
            Assert.Null(PressKey(8, Nothing))
        Finally
            Sql("ALTER TABLE URTZM_GONE RENAME TO URTZM")
        End Try
        Dim text As String = IO.File.ReadAllText(log, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Contains("ERR,H2162KC, SELECT", text)
        Assert.Contains("FROM  URTZM A", text)
        ' The failure goes only to the log; no message is shown.
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub No_rows_shows_message_15_and_a_cancelled_dialog_message_22()
        ' With the seeded masters but no URTZT rows, only the no-data message appears and
        ' LastMessage stays empty.
        Assert.Null(PressKey(8, Nothing))
        Assert.Equal({"該当するデータがありません。"}, Messages)
        Assert.Equal("", LastMessage)

        Sql(Urtzt("S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3", "20261201, 1, 1, 1, 0, 100"))
        ' Setting SaveAs to Nothing in the callback cancels the save, which gives Nothing and the
        ' cancelled message.
        Assert.Null(PressKey(8, Sub(screen) SaveAs = Nothing))
        Assert.Equal("ＣＳＶ書出しを中止しました。", LastMessage)
    End Sub
End Class
