Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the tender, tender-over and tender-voucher count and amount columns to gdtbMain, then
    ''' the adjustment amount and one reset flag per voucher slot. Columns.Add throws if the table
    ''' already has a column with the same name, so this runs once per table instance. Names are
    ''' compared without regard to case, so a name differing only in case also counts as taken. Run
    ''' it before any row is added. A column added to a table that already holds rows gives those
    ''' rows DBNull, and setting DefaultValue afterwards does not change them.
    ''' </summary>
    Public Sub InitTenderColumns()

        'ﾃﾝﾀﾞｰ/1会
        gdtbMain.Columns.Add("TEN_1_KAI",GetType(Decimal))
        ' DefaultValue applies only to rows created after it is set, such as through NewRow. The
        ' Integer literal 0 is converted to the column's Decimal type, so new rows hold 0D rather
        ' than DBNull. That lets sums and formatting run on slots that never receive data.
        gdtbMain.Columns("TEN_1_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/1金
        gdtbMain.Columns.Add("TEN_1_KIN",GetType(Decimal))
        ' Every Columns("...") lookup must repeat the exact name passed to Add just above. A
        ' lookup of a name the table does not have returns Nothing, and setting DefaultValue on it
        ' then throws.
        gdtbMain.Columns("TEN_1_KIN").DefaultValue = 0
        'ﾃﾝｵｰﾊﾞｰ/1会
        gdtbMain.Columns.Add("TENO_1_KAI",GetType(Decimal))
        ' Only slot 1 has a tender-over pair; slots 2 to 20 have tender columns only.
        gdtbMain.Columns("TENO_1_KAI").DefaultValue = 0
        'ﾃﾝｵｰﾊﾞｰ/1金
        gdtbMain.Columns.Add("TENO_1_KIN",GetType(Decimal))
        gdtbMain.Columns("TENO_1_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/2会
        gdtbMain.Columns.Add("TEN_2_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_2_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/2金
        gdtbMain.Columns.Add("TEN_2_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_2_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/3会
        gdtbMain.Columns.Add("TEN_3_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_3_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/3金
        gdtbMain.Columns.Add("TEN_3_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_3_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/4会
        gdtbMain.Columns.Add("TEN_4_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_4_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/4金
        gdtbMain.Columns.Add("TEN_4_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_4_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/5会
        gdtbMain.Columns.Add("TEN_5_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_5_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/5金
        gdtbMain.Columns.Add("TEN_5_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_5_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/6会
        gdtbMain.Columns.Add("TEN_6_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_6_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/6金
        gdtbMain.Columns.Add("TEN_6_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_6_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/7会
        gdtbMain.Columns.Add("TEN_7_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_7_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/7金
        gdtbMain.Columns.Add("TEN_7_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_7_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/8会
        gdtbMain.Columns.Add("TEN_8_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_8_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/8金
        gdtbMain.Columns.Add("TEN_8_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_8_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/9会
        gdtbMain.Columns.Add("TEN_9_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_9_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/9金
        gdtbMain.Columns.Add("TEN_9_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_9_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/10会
        gdtbMain.Columns.Add("TEN_10_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_10_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/10金
        gdtbMain.Columns.Add("TEN_10_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_10_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/11会
        gdtbMain.Columns.Add("TEN_11_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_11_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/11金
        gdtbMain.Columns.Add("TEN_11_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_11_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/12会
        gdtbMain.Columns.Add("TEN_12_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_12_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/12金
        gdtbMain.Columns.Add("TEN_12_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_12_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/13会
        gdtbMain.Columns.Add("TEN_13_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_13_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/13金
        gdtbMain.Columns.Add("TEN_13_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_13_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/14会
        gdtbMain.Columns.Add("TEN_14_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_14_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/14金
        gdtbMain.Columns.Add("TEN_14_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_14_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/15会
        gdtbMain.Columns.Add("TEN_15_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_15_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/15金
        gdtbMain.Columns.Add("TEN_15_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_15_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/16会
        gdtbMain.Columns.Add("TEN_16_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_16_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/16金
        gdtbMain.Columns.Add("TEN_16_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_16_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/17会
        gdtbMain.Columns.Add("TEN_17_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_17_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/17金
        gdtbMain.Columns.Add("TEN_17_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_17_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/18会
        gdtbMain.Columns.Add("TEN_18_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_18_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/18金
        gdtbMain.Columns.Add("TEN_18_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_18_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/19会
        gdtbMain.Columns.Add("TEN_19_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_19_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/19金
        gdtbMain.Columns.Add("TEN_19_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_19_KIN").DefaultValue = 0

        'ﾃﾝﾀﾞｰ/20会
        gdtbMain.Columns.Add("TEN_20_KAI",GetType(Decimal))
        gdtbMain.Columns("TEN_20_KAI").DefaultValue = 0
        'ﾃﾝﾀﾞｰ/20金
        gdtbMain.Columns.Add("TEN_20_KIN",GetType(Decimal))
        gdtbMain.Columns("TEN_20_KIN").DefaultValue = 0

        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/1会
        gdtbMain.Columns.Add("TENA_1_KAI",GetType(Decimal))
        ' The voucher block mirrors the tender block: slots 1 to 20, each with a count and an
        ' amount column, which makes 40 Decimal columns. Slot numbers here line up with the reset
        ' flag numbers further down.
        gdtbMain.Columns("TENA_1_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/1金
        gdtbMain.Columns.Add("TENA_1_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_1_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/2会
        gdtbMain.Columns.Add("TENA_2_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_2_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/2金
        gdtbMain.Columns.Add("TENA_2_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_2_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/3会
        gdtbMain.Columns.Add("TENA_3_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_3_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/3金
        gdtbMain.Columns.Add("TENA_3_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_3_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/4会
        gdtbMain.Columns.Add("TENA_4_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_4_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/4金
        gdtbMain.Columns.Add("TENA_4_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_4_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/5会
        gdtbMain.Columns.Add("TENA_5_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_5_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/5金
        gdtbMain.Columns.Add("TENA_5_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_5_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/6会
        gdtbMain.Columns.Add("TENA_6_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_6_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/6金
        gdtbMain.Columns.Add("TENA_6_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_6_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/7会
        gdtbMain.Columns.Add("TENA_7_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_7_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/7金
        gdtbMain.Columns.Add("TENA_7_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_7_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/8会
        gdtbMain.Columns.Add("TENA_8_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_8_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/8金
        gdtbMain.Columns.Add("TENA_8_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_8_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/9会
        gdtbMain.Columns.Add("TENA_9_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_9_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/9金
        gdtbMain.Columns.Add("TENA_9_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_9_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/10会
        gdtbMain.Columns.Add("TENA_10_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_10_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/10金
        gdtbMain.Columns.Add("TENA_10_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_10_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/11会
        gdtbMain.Columns.Add("TENA_11_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_11_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/11金
        gdtbMain.Columns.Add("TENA_11_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_11_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/12会
        gdtbMain.Columns.Add("TENA_12_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_12_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/12金
        gdtbMain.Columns.Add("TENA_12_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_12_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/13会
        gdtbMain.Columns.Add("TENA_13_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_13_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/13金
        gdtbMain.Columns.Add("TENA_13_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_13_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/14会
        gdtbMain.Columns.Add("TENA_14_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_14_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/14金
        gdtbMain.Columns.Add("TENA_14_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_14_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/15会
        gdtbMain.Columns.Add("TENA_15_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_15_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/15金
        gdtbMain.Columns.Add("TENA_15_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_15_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/16会
        gdtbMain.Columns.Add("TENA_16_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_16_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/16金
        gdtbMain.Columns.Add("TENA_16_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_16_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/17会
        gdtbMain.Columns.Add("TENA_17_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_17_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/17金
        gdtbMain.Columns.Add("TENA_17_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_17_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/18会
        gdtbMain.Columns.Add("TENA_18_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_18_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/18金
        gdtbMain.Columns.Add("TENA_18_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_18_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/19会
        gdtbMain.Columns.Add("TENA_19_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_19_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/19金
        gdtbMain.Columns.Add("TENA_19_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_19_KIN").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/20会
        gdtbMain.Columns.Add("TENA_20_KAI",GetType(Decimal))
        gdtbMain.Columns("TENA_20_KAI").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/20金
        gdtbMain.Columns.Add("TENA_20_KIN",GetType(Decimal))
        gdtbMain.Columns("TENA_20_KIN").DefaultValue = 0

        'ﾃﾝｱｶｿ・増算額
        gdtbMain.Columns.Add("TENA_CYOSEI_KIN",GetType(Decimal))
        ' This is a single adjustment amount for the whole voucher block, not one per slot.
        gdtbMain.Columns("TENA_CYOSEI_KIN").DefaultValue = 0

        '売掛初期化フラグ
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/1
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_1",GetType(Integer))
        ' The reset flags are Integer, unlike the Decimal count and amount columns, and there is
        ' one per voucher slot, 1 to 20. A new row starts with every flag at 0.
        gdtbMain.Columns("TENA_CYOKA_FLG_1").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/2
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_2",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_2").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/3
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_3",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_3").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/4
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_4",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_4").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/5
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_5",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_5").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/6
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_6",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_6").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/7
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_7",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_7").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/8
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_8",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_8").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/9
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_9",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_9").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/10
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_10",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_10").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/11
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_11",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_11").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/12
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_12",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_12").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/13
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_13",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_13").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/14
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_14",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_14").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/15
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_15",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_15").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/16
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_16",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_16").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/17
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_17",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_17").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/18
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_18",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_18").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/19
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_19",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_19").DefaultValue = 0
        'ﾃﾝｱｶｿ・ﾃﾝﾎｼｮｳ/20
        gdtbMain.Columns.Add("TENA_CYOKA_FLG_20",GetType(Integer))
        gdtbMain.Columns("TENA_CYOKA_FLG_20").DefaultValue = 0

    End Sub


    ''' <summary>
    ''' Adds the cash-on-hand columns: a quantity, the cash amounts and the balance difference. The
    ''' same rules apply as for the tender columns. Each name can be added only once per table.
    ''' Defaults reach only rows created afterwards, so run this before rows are added.
    ''' </summary>
    Public Sub InitCashOnHandColumns()

        '在高数量
        gdtbMain.Columns.Add("ZAI_S_KAI",GetType(Integer))
        ' This quantity column is Integer, while the count columns in the tender and receipt
        ' blocks are Decimal. Code that copies or sums counts across blocks must convert between
        ' the two types.
        gdtbMain.Columns("ZAI_S_KAI").DefaultValue = 0


        '在高金額 - 現金計
        gdtbMain.Columns.Add("ZAI_G_KIN",GetType(decimal))
        ' The amount columns take Decimal, so the Integer default 0 is stored as 0D.
        gdtbMain.Columns("ZAI_G_KIN").DefaultValue = 0

        '在高金額 - 準備金戻
        gdtbMain.Columns.Add("ZAI_J_KIN",GetType(decimal))
        gdtbMain.Columns("ZAI_J_KIN").DefaultValue = 0

        '在高金額 - 翌日戻
        gdtbMain.Columns.Add("ZAI_K_KIN",GetType(decimal))
        gdtbMain.Columns("ZAI_K_KIN").DefaultValue = 0

        '在高金額 - 翌日戻再打計
        gdtbMain.Columns.Add("ZAI_KF_KIN",GetType(decimal))
        gdtbMain.Columns("ZAI_KF_KIN").DefaultValue = 0

        '在高金額 - 新両替30用準備金
        gdtbMain.Columns.Add("ZAI_30_KIN",GetType(decimal))
        gdtbMain.Columns("ZAI_30_KIN").DefaultValue = 0

        '在高金額 - 新両替291用準備金
        gdtbMain.Columns.Add("ZAI_291_KIN",GetType(decimal))
        gdtbMain.Columns("ZAI_291_KIN").DefaultValue = 0

        '売掛/前受差額
        gdtbMain.Columns.Add("MAEUKE_KIN", GetType(decimal))
        gdtbMain.Columns("MAEUKE_KIN").DefaultValue = 0

    End Sub


    ''' <summary>
    ''' Adds the deposit count and amount pairs for slots 1 to 11, which makes 22 Decimal columns.
    ''' It must run once per table and before rows are added. Adding a slot means both an Add and a
    ''' matching DefaultValue line, under the same name.
    ''' </summary>
    Public Sub InitDepositColumns()
        '入金/1会
        gdtbMain.Columns.Add("NYK_1_KAI",GetType(Decimal))
        ' A new row gets 0 for both the count and the amount of every deposit slot, so an unused
        ' slot reads as zero rather than DBNull.
        gdtbMain.Columns("NYK_1_KAI").DefaultValue = 0
        '入金/1金
        gdtbMain.Columns.Add("NYK_1_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_1_KIN").DefaultValue = 0


        '入金/2会
        gdtbMain.Columns.Add("NYK_2_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_2_KAI").DefaultValue = 0
        '入金/2金
        gdtbMain.Columns.Add("NYK_2_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_2_KIN").DefaultValue = 0


        '入金/3会
        gdtbMain.Columns.Add("NYK_3_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_3_KAI").DefaultValue = 0
        '入金/3金
        gdtbMain.Columns.Add("NYK_3_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_3_KIN").DefaultValue = 0


        '入金/4会
        gdtbMain.Columns.Add("NYK_4_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_4_KAI").DefaultValue = 0
        '入金/4金
        gdtbMain.Columns.Add("NYK_4_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_4_KIN").DefaultValue = 0


        '入金/5会
        gdtbMain.Columns.Add("NYK_5_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_5_KAI").DefaultValue = 0
        '入金/5金
        gdtbMain.Columns.Add("NYK_5_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_5_KIN").DefaultValue = 0

        '入金/6会
        gdtbMain.Columns.Add("NYK_6_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_6_KAI").DefaultValue = 0
        '入金/6金
        gdtbMain.Columns.Add("NYK_6_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_6_KIN").DefaultValue = 0

        '入金/7会
        gdtbMain.Columns.Add("NYK_7_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_7_KAI").DefaultValue = 0
        '入金/7金
        gdtbMain.Columns.Add("NYK_7_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_7_KIN").DefaultValue = 0


        '入金/8会
        gdtbMain.Columns.Add("NYK_8_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_8_KAI").DefaultValue = 0

        '入金/8金
        gdtbMain.Columns.Add("NYK_8_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_8_KIN").DefaultValue = 0

        '入金/9会
        gdtbMain.Columns.Add("NYK_9_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_9_KAI").DefaultValue = 0

        '入金/9金
        gdtbMain.Columns.Add("NYK_9_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_9_KIN").DefaultValue = 0

        '入金/10会
        gdtbMain.Columns.Add("NYK_10_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_10_KAI").DefaultValue = 0

        '入金/10金
        gdtbMain.Columns.Add("NYK_10_KIN",GetType(Decimal))
        gdtbMain.Columns("NYK_10_KIN").DefaultValue = 0

        '入金/11会
        gdtbMain.Columns.Add("NYK_11_KAI",GetType(Decimal))
        gdtbMain.Columns("NYK_11_KAI").DefaultValue = 0

        '入金/11金
        gdtbMain.Columns.Add("NYK_11_KIN",GetType(Decimal))
        ' This is the last deposit slot; the block ends at 11, unlike the 20 slots of the tender
        ' and voucher blocks.
        gdtbMain.Columns("NYK_11_KIN").DefaultValue = 0


    End Sub




End Class
