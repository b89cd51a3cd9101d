''' <summary>
''' Checks the date range that PressKey(8, …) sets for each period option rbn2_1 to rbn2_6, read
''' back from glngSearchFromS_date and glngSearchToS_date. The inputs are the date box, the week
''' start day in the settings, and the fiscal start month (HAJIME) and closing day (SIME) of SYSTM.
''' Range writes those inputs, then presses the key once per date and joins the "from-to" pairs. A
''' closing day of 0 means calendar months, and weeks, quarters and years follow from the same
''' inputs. The last test checks that the CSV sums exactly the days of a month range.
''' </summary>
Public Class PeriodTests
    Public Sub New()
        ' Range rewrites SYSTM on each call, so one test's fiscal settings never carry into the
        ' next.
        Sql("DELETE FROM URTZT", "DELETE FROM URTZM", "DELETE FROM MUTND", "DELETE FROM SNAME", "DELETE FROM SYSTM")
    End Sub

    ''' <summary>
    ''' The range subプリント実行処理 takes for period option n (rbn2_n) and the date in the box,
    ''' with the week start of the settings and the fiscal start month and closing day of the
    ''' system master.
    ''' </summary>
    Private Shared Function Range(ByVal n As Integer, ByVal dates As String, ByVal weekStart As Integer, ByVal fiscalStart As Integer, ByVal closingDay As Integer) As String
        Dim settings = TestSettings()
        ' 1 and 2 are Sunday and Monday here: 2026/12/14 is a Monday, and with 2 the week of 12/15
        ' runs 12/14 to 12/20.
        settings.Xml週開始曜日 = weekStart
        WriteSettings(settings)
        Sql("DELETE FROM SYSTM", "INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (1, " & fiscalStart & ", " & closingDay & ")")
        Dim results As New List(Of String)
        ' Each date gets its own key press, and the pair is read right after it, so a later press
        ' overwrites the globals.
        For Each strDate As String In dates.Split(" "c)
            PressKey(8, Sub(screen)
                            ' Index 0 is Nothing so that n maps straight to rbn2_n; n = 0 would
                            ' fail.
                            Dim rbn() As RadioButton = {Nothing, screen.rbn2_1, screen.rbn2_2, screen.rbn2_3, screen.rbn2_4, screen.rbn2_5, screen.rbn2_6}
                            rbn(n).Checked = True
                            screen.txt日付From.Text = strDate
                            ' The end box is fixed at 2027/02/01 and matters only for option 6.
                            screen.txt日付To.Text = "2027/02/01"
                        End Sub)
            results.Add(glngSearchFromS_date & "-" & glngSearchToS_date)
        Next
        Return String.Join(" ", results)
    End Function

    <Fact>
    Public Sub Daily_and_free_period_take_the_boxes()
        Assert.Equal("20261215-20261215", Range(1, "2026/12/15", 1, 4, 20))
        Assert.Equal("20261215-20270201", Range(6, "2026/12/15", 1, 4, 20))
    End Sub

    <Fact>
    Public Sub A_week_starts_on_the_week_start_day_and_crosses_the_year_end()
        Assert.Equal("20261214-20261220 20261214-20261220 20261214-20261220", Range(2, "2026/12/15 2026/12/14 2026/12/20", 2, 4, 0))
        ' With Sunday as the start, 12/31 and 1/2 share the week from 2026/12/27 to 2027/01/02.
        Assert.Equal("20261227-20270102 20261227-20270102", Range(2, "2026/12/31 2027/01/02", 1, 4, 0))
    End Sub

    <Fact>
    Public Sub A_month_runs_from_the_day_after_the_previous_closing_day_or_is_the_calendar_month()
        ' Closing day 20: 12/15 and 12/20 fall in 11/21–12/20, and 12/21 starts the next month,
        ' which ends 1/20.
        Assert.Equal("20261121-20261220 20261121-20261220 20261221-20270120 20261121-20261220", Range(3, "2026/12/15 2026/12/20 2026/12/21 2026/11/21", 1, 4, 20))
        Assert.Equal("20261201-20261231 20261201-20261231 20260201-20260228", Range(3, "2026/12/15 2026/12/31 2026/02/01", 1, 4, 0))
        ' Closing day 30: February has no 30th, so 2/28 lies in 1/31–2/28, and March runs from 3/1
        ' to 3/30.
        Assert.Equal("20260131-20260228 20260301-20260330", Range(3, "2026/02/28 2026/03/01", 1, 4, 30))
    End Sub

    <Fact>
    Public Sub A_quarter_is_three_closing_months_counted_from_the_fiscal_start()
        Assert.Equal("20261001-20261231 20261001-20261231 20270101-20270331", Range(4, "2026/12/15 2026/10/01 2027/01/01", 1, 4, 0))
        ' With closing day 20, quarters end on the 20th: 12/25 falls in 12/21–3/20, and 12/20
        ' falls in 9/21–12/20.
        Assert.Equal("20261221-20270320 20260921-20261220", Range(4, "2026/12/25 2026/12/20", 1, 4, 20))
    End Sub

    <Fact>
    Public Sub A_year_runs_from_the_fiscal_start_month()
        ' Fiscal start 4 gives April-to-March years, so 2026/03/31 still belongs to the year from
        ' 2025/04/01; start 1 gives the calendar year.
        Assert.Equal("20260401-20270331 20260401-20270331 20250401-20260331", Range(5, "2026/12/15 2026/04/01 2026/03/31", 1, 4, 0))
        Assert.Equal("20260101-20261231", Range(5, "2026/12/15", 1, 1, 0))
        Assert.Equal("20260321-20270320", Range(5, "2026/03/25", 1, 4, 20))
    End Sub

    <Fact>
    Public Sub The_CSV_totals_exactly_the_days_of_the_month_range()
        WriteSettings(TestSettings())
        Sql("INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (1, 4, 20)")
        ' The month of 12/15 with closing day 20 is 11/21–12/20, so only 10 + 100 = 110 is summed;
        ' the 11/20 and 12/21 rows lie outside it.
        Sql("INSERT INTO URTZT (KAISYA, S_DATE, TENPO, REGNO, KUBN, DKUBN, DATA3) VALUES (1, 20261120, 1, 1, 1, 0, 1), (1, 20261121, 1, 1, 1, 0, 10), (1, 20261220, 1, 1, 1, 0, 100), (1, 20261221, 1, 1, 1, 0, 1000)")
        Dim lines() As String = PressKey(8, Sub(screen)
                                                 screen.rbn2_3.Checked = True
                                                 screen.txt日付From.Text = "2026/12/15"
                                             End Sub)
        Assert.Equal("会計売上詳細表(月次)(H2162KC)", lines(0))
        Assert.Equal("110", CsvRows(lines)(0)("純売上＿総売上＿金額"))
    End Sub
End Class
