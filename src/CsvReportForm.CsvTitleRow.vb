' Builds the single CSV header row as one comma-separated string and passes it to the shared
' gobjCommDB writer, returning True only when that write reports success. The column set is not
' fixed: global flags decide whether date, multiple-tax, settlement-count, accounts-receivable,
' cancel/abort and tax-free columns are present. Many labels are composed from names returned by
' fnc名称取得, keyed by a group number and an index, and from the report header item entries C_ヘッダー3
' and C_ヘッダー4. CSV columns are positional, so adding, removing or reordering any fragment shifts
' every column after it.
Option Strict Off
Option Explicit On

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

#Region "日次更新(ＣＳＶ出力データーの作成) - fncCSV_Write_Title"
    ''' <summary>
    ''' 日次更新(ＣＳＶ出力データーの作成)
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        ' strCSV accumulates the whole header line. Every appended fragment ends with a comma, so
        ' the finished row always ends with a trailing comma.
        Dim strCSV As String

        ' With daily tabulation on, a leading 日付 column is added and every later column moves
        ' right by one; otherwise the row starts at the store columns.
        If gblnDailyTabulation = True Then
            strCSV = "日付,店舗,店舗名称,ﾚｼﾞ番号,ﾚｼﾞ名称,"
        Else
            strCSV = "店舗,店舗名称,ﾚｼﾞ番号,ﾚｼﾞ名称,"
        End If

        strCSV = strCSV & "純売上＿総売上＿回数,純売上＿総売上＿金額,純売上＿返品＿回数,純売上＿返品＿金額,"
        ' Net-sales labels come from fnc名称取得 group 25 and then group 26, using indexes 1 to 5 and
        ' 7 to 9 in both groups, with 6 skipped. Each name gives a count column and an amount
        ' column, so the 16 names give 32 columns. For example, if fnc名称取得(25, 1) returns X, the
        ' columns are 純売上＿X＿回数 and 純売上＿X＿金額.
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 1) & "＿回数,純売上＿" & fnc名称取得(25, 1) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 2) & "＿回数,純売上＿" & fnc名称取得(25, 2) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 3) & "＿回数,純売上＿" & fnc名称取得(25, 3) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 4) & "＿回数,純売上＿" & fnc名称取得(25, 4) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 5) & "＿回数,純売上＿" & fnc名称取得(25, 5) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 7) & "＿回数,純売上＿" & fnc名称取得(25, 7) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 8) & "＿回数,純売上＿" & fnc名称取得(25, 8) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(25, 9) & "＿回数,純売上＿" & fnc名称取得(25, 9) & "＿金額,"

        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 1) & "＿回数,純売上＿" & fnc名称取得(26, 1) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 2) & "＿回数,純売上＿" & fnc名称取得(26, 2) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 3) & "＿回数,純売上＿" & fnc名称取得(26, 3) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 4) & "＿回数,純売上＿" & fnc名称取得(26, 4) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 5) & "＿回数,純売上＿" & fnc名称取得(26, 5) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 7) & "＿回数,純売上＿" & fnc名称取得(26, 7) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 8) & "＿回数,純売上＿" & fnc名称取得(26, 8) & "＿金額,"
        strCSV = strCSV & "純売上＿" & fnc名称取得(26, 9) & "＿回数,純売上＿" & fnc名称取得(26, 9) & "＿金額,"

        strCSV = strCSV & "純売上＿純売上計＿金額,"
        strCSV = strCSV & "純売上＿消費税＿金額,"

        ' Only when MultipleTax equals 1 are four columns added here: a rate and an amount for
        ' each of two rates. Any other value omits them. The same flag also controls the
        ' rate-specific tax-calculation columns further down.
        If gobjCommDB.MultipleTax = 1 Then
            strCSV = strCSV & "純売上＿税率別消費税1＿税率,"
            strCSV = strCSV & "純売上＿税率別消費税1＿金額,"
            strCSV = strCSV & "純売上＿税率別消費税2＿税率,"
            strCSV = strCSV & "純売上＿税率別消費税2＿金額,"
        End If

        ' Tender columns use group 7, indexes 1 to 20, each giving a count and an amount, for 40
        ' columns in all.
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 1) & "＿回数,テンダー＿" & fnc名称取得(7, 1) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 2) & "＿回数,テンダー＿" & fnc名称取得(7, 2) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 3) & "＿回数,テンダー＿" & fnc名称取得(7, 3) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 4) & "＿回数,テンダー＿" & fnc名称取得(7, 4) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 5) & "＿回数,テンダー＿" & fnc名称取得(7, 5) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 6) & "＿回数,テンダー＿" & fnc名称取得(7, 6) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 7) & "＿回数,テンダー＿" & fnc名称取得(7, 7) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 8) & "＿回数,テンダー＿" & fnc名称取得(7, 8) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 9) & "＿回数,テンダー＿" & fnc名称取得(7, 9) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 10) & "＿回数,テンダー＿" & fnc名称取得(7, 10) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 11) & "＿回数,テンダー＿" & fnc名称取得(7, 11) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 12) & "＿回数,テンダー＿" & fnc名称取得(7, 12) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 13) & "＿回数,テンダー＿" & fnc名称取得(7, 13) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 14) & "＿回数,テンダー＿" & fnc名称取得(7, 14) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 15) & "＿回数,テンダー＿" & fnc名称取得(7, 15) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 16) & "＿回数,テンダー＿" & fnc名称取得(7, 16) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 17) & "＿回数,テンダー＿" & fnc名称取得(7, 17) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 18) & "＿回数,テンダー＿" & fnc名称取得(7, 18) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 19) & "＿回数,テンダー＿" & fnc名称取得(7, 19) & "＿金額,"
        strCSV = strCSV & "テンダー＿" & fnc名称取得(7, 20) & "＿回数,テンダー＿" & fnc名称取得(7, 20) & "＿金額,"

        ' The same twenty group-7 names are reused for the other on-hand block, but with 枚数 rather
        ' than 回数 as the count suffix. The block is followed by a single adjustment-amount column.
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 1) & "＿枚数,その他在高＿" & fnc名称取得(7, 1) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 2) & "＿枚数,その他在高＿" & fnc名称取得(7, 2) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 3) & "＿枚数,その他在高＿" & fnc名称取得(7, 3) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 4) & "＿枚数,その他在高＿" & fnc名称取得(7, 4) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 5) & "＿枚数,その他在高＿" & fnc名称取得(7, 5) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 6) & "＿枚数,その他在高＿" & fnc名称取得(7, 6) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 7) & "＿枚数,その他在高＿" & fnc名称取得(7, 7) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 8) & "＿枚数,その他在高＿" & fnc名称取得(7, 8) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 9) & "＿枚数,その他在高＿" & fnc名称取得(7, 9) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 10) & "＿枚数,その他在高＿" & fnc名称取得(7, 10) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 11) & "＿枚数,その他在高＿" & fnc名称取得(7, 11) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 12) & "＿枚数,その他在高＿" & fnc名称取得(7, 12) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 13) & "＿枚数,その他在高＿" & fnc名称取得(7, 13) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 14) & "＿枚数,その他在高＿" & fnc名称取得(7, 14) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 15) & "＿枚数,その他在高＿" & fnc名称取得(7, 15) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 16) & "＿枚数,その他在高＿" & fnc名称取得(7, 16) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 17) & "＿枚数,その他在高＿" & fnc名称取得(7, 17) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 18) & "＿枚数,その他在高＿" & fnc名称取得(7, 18) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 19) & "＿枚数,その他在高＿" & fnc名称取得(7, 19) & "＿金額,"
        strCSV = strCSV & "その他在高＿" & fnc名称取得(7, 20) & "＿枚数,その他在高＿" & fnc名称取得(7, 20) & "＿金額,"
        strCSV = strCSV & "その他在高＿調整金額 ,"

        ' Values 1 to 6 of gintRbnFlag2 each select one settlement-count label. The checks are
        ' separate Ifs, but the values exclude each other, so at most one column appears. Any
        ' other value adds none, and every later column then sits one place further left.
        If gintRbnFlag2 = 1 Then
            strCSV = strCSV & "現金在高＿日精算回数,"
        End If
        If gintRbnFlag2 = 2 Then
            strCSV = strCSV & "現金在高＿週精算回数,"
        End If
        If gintRbnFlag2 = 3 Then
            strCSV = strCSV & "現金在高＿月精算回数,"
        End If
        If gintRbnFlag2 = 4 Then
            strCSV = strCSV & "現金在高＿４半精算回数,"
        End If
        If gintRbnFlag2 = 5 Then
            strCSV = strCSV & "現金在高＿年精算回数,"
        End If
        If gintRbnFlag2 = 6 Then
            strCSV = strCSV & "現金在高＿期間精算回数,"
        End If
        strCSV = strCSV & "現金在高＿準備金＿金額,"
        strCSV = strCSV & "現金在高＿回収金＿金額,"
        strCSV = strCSV & "現金在高＿現金在高金＿金額,"
        strCSV = strCSV & "現金在高＿レジ入金＿回数,"
        strCSV = strCSV & "現金在高＿レジ入金＿金額,"
        strCSV = strCSV & "現金在高＿レジ出金＿回数,"
        strCSV = strCSV & "現金在高＿レジ出金＿金額,"
        strCSV = strCSV & "現金在高＿売掛入金（現金）＿金額,"
        strCSV = strCSV & "現金在高＿前受金（現金）＿金額,"
        ' When gintDkubn30 is 1, an extra 売掛入金 amount column is inserted between the 前受金 column
        ' and the 在高登録額 column.
        If gintDkubn30 = 1 Then
            strCSV = strCSV & "現金在高＿売掛入金＿金額,"
        End If
        strCSV = strCSV & "現金在高＿在高登録額＿金額,"
        strCSV = strCSV & "現金在高＿過不足金＿金額,"
        ' Deposit labels use group 23 and withdrawal labels use group 24, indexes 1 to 10 in each.
        ' Each name gives a count and an amount, followed by a fixed その他 pair, so each block has
        ' 22 columns.
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 1) & "＿回数,入金＿" & fnc名称取得(23, 1) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 2) & "＿回数,入金＿" & fnc名称取得(23, 2) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 3) & "＿回数,入金＿" & fnc名称取得(23, 3) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 4) & "＿回数,入金＿" & fnc名称取得(23, 4) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 5) & "＿回数,入金＿" & fnc名称取得(23, 5) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 6) & "＿回数,入金＿" & fnc名称取得(23, 6) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 7) & "＿回数,入金＿" & fnc名称取得(23, 7) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 8) & "＿回数,入金＿" & fnc名称取得(23, 8) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 9) & "＿回数,入金＿" & fnc名称取得(23, 9) & "＿金額,"
        strCSV = strCSV & "入金＿" & fnc名称取得(23, 10) & "＿回数,入金＿" & fnc名称取得(23, 10) & "＿金額,"
        strCSV = strCSV & "入金＿その他＿回数,入金＿その他＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 1) & "＿回数,出金＿" & fnc名称取得(24, 1) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 2) & "＿回数,出金＿" & fnc名称取得(24, 2) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 3) & "＿回数,出金＿" & fnc名称取得(24, 3) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 4) & "＿回数,出金＿" & fnc名称取得(24, 4) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 5) & "＿回数,出金＿" & fnc名称取得(24, 5) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 6) & "＿回数,出金＿" & fnc名称取得(24, 6) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 7) & "＿回数,出金＿" & fnc名称取得(24, 7) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 8) & "＿回数,出金＿" & fnc名称取得(24, 8) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 9) & "＿回数,出金＿" & fnc名称取得(24, 9) & "＿金額,"
        strCSV = strCSV & "出金＿" & fnc名称取得(24, 10) & "＿回数,出金＿" & fnc名称取得(24, 10) & "＿金額,"
        strCSV = strCSV & "出金＿その他＿回数,出金＿その他＿金額,"
        strCSV = strCSV & "消費税計算＿総額課税＿税抜売上,消費税計算＿総額課税＿税金額,消費税計算＿総額課税＿税込額,"
        ' These add four columns per rate for two rates: rate, pre-tax sales, tax and
        ' tax-inclusive amount. They share the MultipleTax = 1 condition used for the net-sales
        ' tax columns.
        If gobjCommDB.MultipleTax = 1 Then
            strCSV = strCSV & "消費税計算＿税率別総額課税1＿税率,消費税計算＿税率別総額課税1＿税抜売上,消費税計算＿税率別総額課税1＿税金額,消費税計算＿税率別総額課税1＿税込額,"
            strCSV = strCSV & "消費税計算＿税率別総額課税2＿税率,消費税計算＿税率別総額課税2＿税抜売上,消費税計算＿税率別総額課税2＿税金額,消費税計算＿税率別総額課税2＿税込額,"
        End If
        strCSV = strCSV & "消費税計算＿非課税＿税抜売上,消費税計算＿非課税＿税金額,消費税計算＿非課税＿税込額,"
        strCSV = strCSV & "生産性分析＿税抜売上,生産性分析＿売上点数,生産性分析＿客数,生産性分析＿客単価,生産性分析＿平均単価,"

        '帳票オプション ----------------------------------------------------------------------------------------------- START
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm7 & ","
        ' The report-option columns join two names from header entry C_ヘッダー4 with an ASCII
        ' underscore. Nm5 is paired with Nm7, Nm8, Nm9, Nm10 and Nm12, giving five columns. Nm6 is
        ' paired with Nm7, Nm10, Nm11 and Nm12, giving four columns. The names are used as they
        ' are, with no default, so an empty name leaves a label that starts or ends with the
        ' underscore.
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm8 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm9 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm10 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm12 & ","

        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm6 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm7 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm6 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm10 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm6 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm11 & ","
        strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm6 & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm12 & ","

        ' When gintIni取消中止 is 1, four count-and-amount pairs are added. Each pair uses the
        ' configured name from Nm1 to Nm4 when it is non-empty and otherwise falls back to a fixed
        ' label. For example, with Nm1 empty the columns are 中止(売上)_回数 and 中止(売上)_金額. Unlike most
        ' earlier labels, these use an ASCII underscore.
        If gintIni取消中止 = 1 Then
            If gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm1 = "" Then
                strCSV = strCSV & "中止(売上)_回数,"
                strCSV = strCSV & "中止(売上)_金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm1 & "_回数,"
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm1 & "_金額,"
            End If
            If gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm2 = "" Then
                strCSV = strCSV & "中止(返品)_回数,"
                strCSV = strCSV & "中止(返品)_金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm2 & "_回数,"
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm2 & "_金額,"
            End If
            If gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm3 = "" Then
                strCSV = strCSV & "取消(売上)_回数,"
                strCSV = strCSV & "取消(売上)_金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm3 & "_回数,"
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm3 & "_金額,"
            End If
            If gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm4 = "" Then
                strCSV = strCSV & "取消(返品)_回数,"
                strCSV = strCSV & "取消(返品)_金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm4 & "_回数,"
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー4).mstrHeaderNm4 & "_金額,"
            End If
        End If
        '帳票オプション -----------------------------------------------------------------------------------------------  End

        If gintTaxFree = 1 Then

            ' Tax-free columns appear only when gintTaxFree is 1, and they read entry C_ヘッダー3
            ' rather than C_ヘッダー4. In VB, comparing a string with Nothing treats Nothing as the
            ' empty string. A blank or whitespace-only name therefore falls back to the default
            ' label, while any other name is written untrimmed.
            If Trim(gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm14) = Nothing Then
                strCSV = strCSV & "免税取引回数,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm14 & ","
            End If

            If Trim(gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm15) = Nothing Then
                strCSV = strCSV & "免税対象金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm15 & ","
            End If

            If Trim(gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm16) = Nothing Then
                strCSV = strCSV & "免税金額,"
            Else
                strCSV = strCSV & gudt帳票ヘッダー項目Data(C_ヘッダー3).mstrHeaderNm16 & ","
            End If


        End If


        ' The assembled row is handed to pfcCSV_Write_Item together with the program ID. Only a
        ' True result from that call makes this function return True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCSV) = True Then
            fncCSV_Write_Title = True
        Else
            ' On a failed write, message 20, 20 is looked up, and mstrMsg_1 is shown only if that
            ' lookup succeeds. If the lookup also fails, nothing is displayed, yet the function
            ' still returns False.
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Title = False
        End If

    End Function
#End Region

End Class
