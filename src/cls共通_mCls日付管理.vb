Namespace Global.cls共通

    ''' <summary>
    ''' 日付管理: 基準日 (mintStartDate, yyyyMMdd) を含む週・月度・４半期・年度の範囲 (yyyyMMdd)
    ''' 月度は締日 (0 か 31 以上は月末) で区切り、４半期と年度は期首月から数える。
    ''' </summary>
    Public Class mCls日付管理
        ''' <summary>週の開始曜日 (1 = 日曜 … 7 = 土曜)</summary>
        Public mint週開始 As Integer
        ''' <summary>期首月 (1 - 12)</summary>
        Public mint期首 As Integer
        ''' <summary>締日 (0 か 31 以上は月末締め)</summary>
        Public mint締日 As Integer
        ''' <summary>
        ''' Base date as a yyyyMMdd integer; both range functions start from it.
        ''' </summary>
        Public mintStartDate As Integer
        Public mintEndDate As Integer

        Public mintStart週日付 As Integer
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart４半日付 As Integer
        Public mintEnd４半日付 As Integer
        Public mintStart年日付 As Integer
        Public mintEnd年日付 As Integer

        ''' <summary>
        ''' 週と月度の範囲
        ''' </summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtm基準 As Date = fnc日付(mintStartDate)

            ' Steps back 0 to 6 days to the week start: a Wednesday (Weekday 4) with 週開始 2
            ' (Monday) gives (4 - 2 + 7) Mod 7 = 2, so the week starts on the Monday two days
            ' earlier.
            Dim dtm週開始 As Date = dtm基準.AddDays(-((Weekday(dtm基準) - mint週開始 + 7) Mod 7))
            mintStart週日付 = fnc数値(dtm週開始)
            mintEnd週日付 = fnc数値(dtm週開始.AddDays(6))

            ' A 月度 is labelled by the first day of the month in which it closes.
            Dim dtm月度 As Date = fnc月度(dtm基準)
            mintStart月日付 = fnc数値(fnc月度開始(dtm月度))
            mintEnd月日付 = fnc数値(fnc月度終了(dtm月度))
            Return True
        End Function

        ''' <summary>
        ''' ４半期と年度の範囲
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm月度 As Date = fnc月度(fnc日付(mintStartDate))
            ' A 期首 outside 1-12 falls back to January.
            Dim int期首 As Integer = If(mint期首 >= 1 And mint期首 <= 12, mint期首, 1)

            ' 年度の最初の月度 (期首月)
            Dim dtm年度 As Date = New Date(dtm月度.Year, int期首, 1)
            ' If the fiscal start in the same calendar year comes after the base 月度, the year
            ' began one year earlier: with 期首 4 and a February 月度, the year starts in April of the
            ' previous year.
            If dtm年度 > dtm月度 Then dtm年度 = dtm年度.AddYears(-1)
            mintStart年日付 = fnc数値(fnc月度開始(dtm年度))
            mintEnd年日付 = fnc数値(fnc月度終了(dtm年度.AddMonths(11)))

            ' Counts whole quarters from the fiscal start: with 期首 4 and a November 月度, November
            ' is 7 months in, 7 \ 3 = 2, so the quarter begins 6 months in, in October.
            Dim dtm４半 As Date = dtm年度.AddMonths((((dtm月度.Year - dtm年度.Year) * 12 + dtm月度.Month - dtm年度.Month) \ 3) * 3)
            mintStart４半日付 = fnc数値(fnc月度開始(dtm４半))
            mintEnd４半日付 = fnc数値(fnc月度終了(dtm４半.AddMonths(2)))
            Return True
        End Function

        ''' <summary>
        ''' 日付を含む月度 (その月度を締める月の１日)
        ''' </summary>
        Private Function fnc月度(ByVal dtm日付 As Date) As Date
            Dim dtm月 As New Date(dtm日付.Year, dtm日付.Month, 1)
            ' With 締日 20, the 25th is past that month's close, so it belongs to the next month's
            ' 月度.
            If dtm日付 > fnc月度終了(dtm月) Then
                dtm月 = dtm月.AddMonths(1)
            End If
            Return dtm月
        End Function

        ''' <summary>
        ''' 月度の締日 (月末を超える締日はその月末)
        ''' </summary>
        Private Function fnc月度終了(ByVal dtm月 As Date) As Date
            Dim int月末 As Integer = Date.DaysInMonth(dtm月.Year, dtm月.Month)
            ' A 締日 of 0 or below, or one at or beyond the month's last day, closes at month end;
            ' for example, 締日 30 closes February on its last day.
            If mint締日 <= 0 Or mint締日 >= int月末 Then
                Return New Date(dtm月.Year, dtm月.Month, int月末)
            End If
            Return New Date(dtm月.Year, dtm月.Month, mint締日)
        End Function

        Private Function fnc月度開始(ByVal dtm月 As Date) As Date
            ' Begins the day after the previous month's close: 締日 20 gives the 21st of the
            ' previous month, and a month-end close gives the 1st.
            Return fnc月度終了(dtm月.AddMonths(-1)).AddDays(1)
        End Function

        Private Function fnc日付(ByVal int日付 As Integer) As Date
            ' A value that is not a real yyyyMMdd date, such as month 13 or day 0, makes the Date
            ' constructor throw.
            Return New Date(int日付 \ 10000, int日付 \ 100 Mod 100, int日付 Mod 100)
        End Function

        Private Function fnc数値(ByVal dtm日付 As Date) As Integer
            Return dtm日付.Year * 10000 + dtm日付.Month * 100 + dtm日付.Day
        End Function
    End Class

End Namespace
