' Gathers the sales figures for the print range chosen on gFrmプリント範囲 into gdtbMain, then sorts
' them for printing. subプリント実行処理 copies the form's checkboxes into global flags, resets the work
' tables and search bounds, loads the register master and all display names, and works out the
' date range. It then runs the fetch functions in a fixed order, each gated by the Boolean
' returned from the one before, and advances the form's progress bar as it goes.
' FncUriage_Data_Get builds one three-part UNION ALL query over URTZT, loads it into gdtbWorkU
' and, when several tax rates are in use, writes up to two rate slots onto every gdtbMain row.
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Controls

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    ' 機能      :プリント実行処理　
    ' 返り値    :なし
    ' 機能説明  :
    ' 備考      :
    '-------------------------------------------------------------------------------
    Private Sub subプリント実行処理()

        ' Acts as a gate for the whole run: once any fetch step returns False, every later step,
        ' the sort and the zero-record message are skipped.
        Dim blnPrn As Boolean
        Dim strSort As String               'ソート用変数
        Dim dtbDataTable As DataTable       'データテーブル
        Dim dtvDataView As DataView         'データビュー
        Dim drwDataRow As DataRowView       'データロウ

        blnPrn = True

        With gFrmプリント範囲

            ' Index 0 is set to 6 here and back to 0 at the end, while index 1 counts steps 1 to 6
            ' as the fetches proceed; each change is followed by cntsubFP_Disp(6), and each
            ' message change by cntsubFP_Disp(5).
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                ' The message text is replaced only when message 37 is found; otherwise whatever
                ' mcntFPstrMsg already held is shown.
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                gFrmプリント範囲.Refresh()
            End With

            ' These globals must be set before the fetches run; gblnDailyTabulation, for example,
            ' decides whether FncUriage_Data_Get puts S_DATE into its SELECT and GROUP BY.
            gblnItemRegno = gFrmプリント範囲.chk1_1.Checked
            gblnItemTenpo = gFrmプリント範囲.chk1_2.Checked
            gblnAllTenpo = gFrmプリント範囲.chk1_3.Checked
            gblnDailyTabulation = gFrmプリント範囲.chk2_1.Checked

            'メインデータテーブルフィールドセット
            subMainDataTable_Set()

            '並び順
            '日計ありの場合
            strSort = ""
            ' These column names must match gdtbMain's columns, because they become the DataView
            ' sort below; a daily run puts SDATE first so rows come out per day, then per store,
            ' then per register.
            If gblnDailyTabulation = True Then
                strSort = "SDATE , TENPO , REGNO "
            Else
                strSort = "TENPO , REGNO "
            End If

            'データテーブルのクリア
            gdtbMain.Clear()
            ' gdtbTaxDataTable is rebuilt as a new table rather than cleared, so any reference to
            ' the previous tax table no longer tracks the current one.
            gdtbWorkU.Clear()
            gdtbWorkN.Clear()
            gdtbWorkP.Clear()
            gdtbWorkT.Clear()
            gdtbTaxDataTable = CreateTaxDataTable()
            gdtbWorkSN.Clear()

            ' Only the date pair is set again later in this method; the store and register pairs
            ' stay 0 here, and the date pair also stays 0 if gintRbnFlag2 is outside 1 to 6.
            glngSearchFromTenpo = 0
            glngSearchToTenpo = 0
            glngSearchFromRegno = 0
            glngSearchToRegno = 0
            glngSearchFromS_date = 0
            glngSearchToS_date = 0

            '日付クラス
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            ' Both the start and the end date come from txt日付From: a "yyyy/MM/dd" text loses its
            ' slashes and becomes an eight-digit yyyyMMdd integer, and CInt throws if the text is
            ' not numeric once the slashes are gone.
            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付From.Text, "/", ""))
            '日付範囲取得(実行時 1.年日付 2.月日付 3.週末日付 4.4半期日付)
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            ' This count stays 0 unless every step succeeds, because the row count is stored only
            ' at the end of a successful run.
            mdecRec_Cnt = 0
            '販社マスタ
            If gudt項目Data(0).mintFlag = 1 Then
                gobjRegmf.mintKaisya = gintIni会社
                '売上データの取得
                If gintIni処理店舗 = 99999 Then
                    gobjRegmf.FncREGMF_DataTable_Get_1(gdtbMain, gblnItemRegno, gblnItemTenpo, gblnAllTenpo,
                                          CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), CInt(.txtレジFrom.Text), CInt(.txtレジTo.Text))
                Else
                    gobjRegmf.FncREGMF_DataTable_Get_1(gdtbMain, gblnItemRegno, gblnItemTenpo, gblnAllTenpo,
                              CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), CInt(.txtレジFrom.Text), CInt(.txtレジTo.Text))
                End If
            End If

            '名称マスタデータ取得
            '売上区分名称    
            gstrUri_Nebik_1_Nm = fnc名称取得(25, 1)     '現金 
            gstrUri_Nebik_2_Nm = fnc名称取得(25, 2)     'クレジット 
            gstrUri_Nebik_3_Nm = fnc名称取得(25, 3)     '商品券 
            gstrUri_Nebik_4_Nm = fnc名称取得(25, 4)     'その他 
            gstrUri_Nebik_S_Nm = fnc名称取得(25, 5)     '売上(仮呼称) 
            gstrUri_Nebik_7_Nm = fnc名称取得(25, 7)     '値引① 
            gstrUri_Nebik_8_Nm = fnc名称取得(25, 8)     '値引② 
            gstrUri_Nebik_9_Nm = fnc名称取得(25, 9)     '値引③ 

            '入金出金区分名称    
            gstrUri_Snebik_1_Nm = fnc名称取得(26, 1)     '現金 
            gstrUri_Snebik_2_Nm = fnc名称取得(26, 2)     'クレジット 
            gstrUri_Snebik_3_Nm = fnc名称取得(26, 3)     '商品券 
            gstrUri_Snebik_4_Nm = fnc名称取得(26, 4)     'その他 
            gstrUri_Snebik_S_Nm = fnc名称取得(26, 5)     '入金または出金 
            gstrUri_SNebik_7_Nm = fnc名称取得(26, 7)     '値引① 
            gstrUri_SNebik_8_Nm = fnc名称取得(26, 8)     '値引② 
            gstrUri_SNebik_9_Nm = fnc名称取得(26, 9)     '値引③ 
            '店舗別マスタから設定
            gstrTen_1_Nm = fnc名称取得(7, 1)     '現金 
            gstrTen_2_Nm = fnc名称取得(7, 2)     'クレジット 
            gstrTen_3_Nm = fnc名称取得(7, 3)     '商品券 
            gstrTen_4_Nm = fnc名称取得(7, 4)     'その他 
            gstrTen_5_Nm = fnc名称取得(7, 5)     'シミュレーション 
            gstrTen_6_Nm = fnc名称取得(7, 6)     '商品券代 
            gstrTen_7_Nm = fnc名称取得(7, 7)     'ポイント 
            gstrTen_8_Nm = fnc名称取得(7, 8)     '値引く  
            gstrTen_9_Nm = fnc名称取得(7, 9)     'レシートポイント 
            gstrTen_10_Nm = fnc名称取得(7, 10)     'その他③ 
            gstrTen_11_Nm = fnc名称取得(7, 11)     'その他④ 
            gstrTen_12_Nm = fnc名称取得(7, 12)     'その他⑤ 
            gstrTen_13_Nm = fnc名称取得(7, 13)     'その他⑥ 
            gstrTen_14_Nm = fnc名称取得(7, 14)     'その他⑦ 
            gstrTen_15_Nm = fnc名称取得(7, 15)     'その他⑧ 
            gstrTen_16_Nm = fnc名称取得(7, 16)     'その他⑨ 
            gstrTen_17_Nm = fnc名称取得(7, 17)     'その他⑩ 
            gstrTen_18_Nm = fnc名称取得(7, 18)     'その他⑪ 
            gstrTen_19_Nm = fnc名称取得(7, 19)     '使用ポイント 
            gstrTen_20_Nm = fnc名称取得(7, 20)     'オンライン残高 

            '店舗別マスタから設定
            gstrTenA_1_Nm = fnc名称取得(7, 1)     '現金 
            gstrTenA_2_Nm = fnc名称取得(7, 2)     'クレジット 
            gstrTenA_3_Nm = fnc名称取得(7, 3)     'カード売上 
            gstrTenA_4_Nm = fnc名称取得(7, 4)     'その他 
            gstrTenA_5_Nm = fnc名称取得(7, 5)     '商品券 
            gstrTenA_6_Nm = fnc名称取得(7, 6)     'ML 
            gstrTenA_7_Nm = fnc名称取得(7, 7)     'ポイント 
            gstrTenA_8_Nm = fnc名称取得(7, 8)     '値引く  
            gstrTenA_9_Nm = fnc名称取得(7, 9)     'レシートポイント 
            gstrTenA_10_Nm = fnc名称取得(7, 10)     'その他③ 
            gstrTenA_11_Nm = fnc名称取得(7, 11)     'その他④ 
            gstrTenA_12_Nm = fnc名称取得(7, 12)     'その他⑤ 
            gstrTenA_13_Nm = fnc名称取得(7, 13)     'その他⑥ 
            gstrTenA_14_Nm = fnc名称取得(7, 14)     'その他⑦ 
            gstrTenA_15_Nm = fnc名称取得(7, 15)     'その他⑧ 
            gstrTenA_16_Nm = fnc名称取得(7, 16)     'その他⑨ 
            gstrTenA_17_Nm = fnc名称取得(7, 17)     'その他⑩ 
            gstrTenA_18_Nm = fnc名称取得(7, 18)     'その他⑪ 
            gstrTenA_19_Nm = fnc名称取得(7, 19)     '使用ポイント 
            gstrTenA_20_Nm = fnc名称取得(7, 20)     'オンライン残高 

            '非課税名称取得
            If gintTaxFreeVal2 > 0 Then
                ' A code of 0 or below means no tax-free name, so the name is left empty instead
                ' of being looked up.
                gstrTen_X_Nm = fnc名称取得(7, gintTaxFreeVal2)
            Else
                gstrTen_X_Nm = String.Empty
            End If

            '入金区分名称
            gstrNyk_1_Nm = fnc名称取得(23, 1)     '現金 
            gstrNyk_2_Nm = fnc名称取得(23, 2)     'クレジット 
            gstrNyk_3_Nm = fnc名称取得(23, 3)     '商品券 
            gstrNyk_4_Nm = fnc名称取得(23, 4)     'その他 
            gstrNyk_5_Nm = fnc名称取得(23, 5)     'ポイント/ML 
            gstrNyk_6_Nm = fnc名称取得(23, 6)     '値引く  
            gstrNyk_7_Nm = fnc名称取得(23, 7)     '値引②   
            gstrNyk_8_Nm = fnc名称取得(23, 8)     '値引③   
            gstrNyk_9_Nm = fnc名称取得(23, 9)     '値引④ 
            gstrNyk_10_Nm = fnc名称取得(23, 10)     'その他
            '出金区分名称
            gstrSyk_1_Nm = fnc名称取得(24, 1)     '現金 
            gstrSyk_2_Nm = fnc名称取得(24, 2)     'クレジット 
            gstrSyk_3_Nm = fnc名称取得(24, 3)     '商品券 
            gstrSyk_4_Nm = fnc名称取得(24, 4)     'その他 
            gstrSyk_5_Nm = fnc名称取得(24, 5)     'ポイント/ML 
            gstrSyk_6_Nm = fnc名称取得(24, 6)     '値引く  
            gstrSyk_7_Nm = fnc名称取得(24, 7)     '値引②   
            gstrSyk_8_Nm = fnc名称取得(24, 8)     '値引③   
            gstrSyk_9_Nm = fnc名称取得(24, 9)     '値引④ 
            gstrSyk_10_Nm = fnc名称取得(24, 10)     'その他
            '日付指定の選択
            Select Case gintRbnFlag2
                Case 1      '日付指定
                    ' A single-day search: both bounds come from the same From text, with the
                    ' slashes stripped.
                    glngSearchFromS_date = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    glngSearchToS_date = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                Case 2      '週末指定
                    glngSearchFromS_date = gobj日付管理.mintStart週日付
                    glngSearchToS_date = gobj日付管理.mintEnd週日付
                Case 3      '月度指定
                    glngSearchFromS_date = gobj日付管理.mintStart月日付
                    glngSearchToS_date = gobj日付管理.mintEnd月日付
                Case 4      '四半期指定
                    glngSearchFromS_date = gobj日付管理.mintStart４半日付
                    glngSearchToS_date = gobj日付管理.mintEnd４半日付
                Case 5      '年度指定
                    glngSearchFromS_date = gobj日付管理.mintStart年日付
                    glngSearchToS_date = gobj日付管理.mintEnd年日付
                    ' The eight-digit year start is formatted as "0000/00/00" so that CDate can
                    ' parse it, moved back one day and turned back into yyyyMMdd; a year that
                    ' starts on the first of a month therefore gives the last day of the month
                    ' before.
                    glngSearchFromZE_Date = CInt(Format(CDate(Format(gobj日付管理.mintStart年日付, "0000/00/00")).AddDays(-1), "yyyyMMdd"))
                Case 6      '範囲指定
                    ' Only this case reads txt日付To; every other case ignores it.
                    glngSearchFromS_date = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                    glngSearchToS_date = CLng(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
            End Select

            ' The data fetches run in this fixed order, and each block checks blnPrn so that the
            ' first failure stops the rest.
            If blnPrn = True Then
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)

                '売上データ取得
                blnPrn = FncUriage_Data_Get()           'データ取得
                If blnPrn = True Then
                    ' The additional-quantity fetch runs only after the main sales fetch has
                    ' succeeded.
                    blnPrn = FncUriage_Data_Get_UA()    ' 追加数量データ取得
                End If
            End If

            If blnPrn = True Then
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                '非課税データ取得
                If gintTaxFree = 1 Then
                    ' When gintTaxFree is not 1 this step is skipped and blnPrn keeps its True
                    ' value.
                    blnPrn = FncTaxFree_Data_Get()
                End If
            End If

            '値引データ取得
            If blnPrn = True Then
                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(6)

                blnPrn = FncNebik_Data_Get()
            End If

            If blnPrn = True Then
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)

                blnPrn = FncSNebik_Data_Get()
            End If

            'ポイント残高データ取得
            If blnPrn = True Then
                ' This step does not advance the progress bar, so the bar still shows step 5 while
                ' the point data is being read.
                blnPrn = FncPoint_Data_Get()
            End If

            'メインデータをソート
            '2004.02.17 Start
            If blnPrn = True Then
                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)

                ' Sorting the DefaultView does not reorder the table itself, so the rows are
                ' copied in view order into an empty clone that has the same columns.
                dtvDataView = gdtbMain.DefaultView

                '疑似的に空のデータテーブルを作成
                dtbDataTable = gdtbMain.Clone()
                dtvDataView.Sort = strSort
                For Each drwDataRow In dtvDataView
                    ' ImportRow adds a copy of each row to the clone, so the clone's physical
                    ' order follows the sort.
                    dtbDataTable.ImportRow(drwDataRow.Row)
                Next
                gdtbMain.Clear()

                ' gdtbMain now points to the sorted clone; any variable still holding the old
                ' table sees it empty after the Clear above.
                gdtbMain = dtbDataTable

            End If
            '2004.02.17 End

            .CntFP.mcntFPstrMsg = ""
            ' The message and progress bar are reset whether or not the run succeeded.
            .CntFP.cntsubFP_Disp(5)
            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.cntsubFP_Disp(6)

            If blnPrn = True Then
                ' A successful run with no rows shows message 15, moves focus back to an input
                ' field and resets the step counter; callers can detect this case through
                ' mdecRec_Cnt = 0.
                mdecRec_Cnt = gdtbMain.Rows.Count   ' 01/15
                If mdecRec_Cnt = 0 Then
                    With gobjCommDB
                        If .FncGET_MSG(15, 15) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    ' Focus goes to the store field when it is enabled, and otherwise to the date
                    ' field.
                    If .txt店舗From.Enabled = True Then
                        .txt店舗From.Focus()
                    Else
                        .txt日付From.Focus()
                    End If
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)
                End If
            End If

        End With

    End Sub

    '-------------------------------------------------------------------------------
    ' 機能      :売上データ取得
    ' 返り値    :True or false
    ' 機能説明  :
    ' 備考      :
    '-------------------------------------------------------------------------------
    Private Function FncUriage_Data_Get() As Boolean

        ' Becomes False if the query load or the multi-rate tax fetch fails, and is returned
        ' unchanged otherwise.
        Dim blnPrn As Boolean
        Dim strSqlCmd As String

        blnPrn = True

        ' 01/15 消費税転嫁対応　すべてのKUBNがキーとなるように変更
        strSqlCmd = ""
        ' Three SELECTs are joined with UNION ALL: ordinary rows with KYAKU = 0, rows with KYAKU >
        ' 0 folded into one flag value, and rows with KUBN 23 or 24; all three must keep the same
        ' column count and order.
        strSqlCmd = strSqlCmd & " SELECT  "
        If gblnDailyTabulation = True Then
            ' When this daily column is added to the first SELECT, the same column is added at the
            ' same position in the other two; otherwise the UNION would fail.
            strSqlCmd = strSqlCmd & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSqlCmd = strSqlCmd & "       Coalesce(A.TENPO   ,0) AS GTENPO "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.REGNO   ,0) AS GREGNO "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.KUBN    ,0) AS GKUBN "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.DKUBN   ,0) AS GDKUBN "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.DELDATE ,0) AS GDELDATE "
        ' 01/15
        strSqlCmd = strSqlCmd & "      ,0              AS KYAKU "
        strSqlCmd = strSqlCmd & "      ,COUNT(*)       AS COUNT "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA1,0)) AS DATA1 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA2,0)) AS DATA2 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA3,0)) AS DATA3 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA4,0)) AS DATA4 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA5,0)) AS DATA5 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA6,0)) AS DATA6 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA7,0)) AS DATA7 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA8,0)) AS DATA8 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA9,0)) AS DATA9 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA10,0)) AS DATA10 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA11,0)) AS DATA11 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA12,0)) AS DATA12 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA13,0)) AS DATA13 "

        strSqlCmd = strSqlCmd & " FROM  URTZT A "
        ' The AND conditions are appended straight after FncSql_Where_Set, so its text must end in
        ' a complete WHERE condition; KUBN 23 and 24 are left out here because the third part
        ' reads them.
        strSqlCmd = strSqlCmd & FncSql_Where_Set() & " AND A.KYAKU = 0 AND A.KUBN NOT IN ( 23, 24 )"
        strSqlCmd = strSqlCmd & " AND A.KUBN > 0 "
        'グループ句ｾｯﾄ
        If gblnDailyTabulation = True Then
            strSqlCmd = strSqlCmd & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.KUBN ,  A.DKUBN , A.DELDATE "
        Else
            strSqlCmd = strSqlCmd & " GROUP BY A.TENPO , A.REGNO , A.KUBN ,  A.DKUBN , A.DELDATE "
        End If

        ' Same grouping as the first part, but for rows with KYAKU above zero, which are reported
        ' with KYAKU = 1.
        strSqlCmd = strSqlCmd & " UNION ALL "
        strSqlCmd = strSqlCmd & " SELECT  "
        If gblnDailyTabulation = True Then
            strSqlCmd = strSqlCmd & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSqlCmd = strSqlCmd & "       Coalesce(A.TENPO   ,0) AS GTENPO "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.REGNO   ,0) AS GREGNO "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.KUBN    ,0) AS GKUBN "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.DKUBN   ,0) AS GDKUBN "
        strSqlCmd = strSqlCmd & "      ,Coalesce(A.DELDATE ,0) AS GDELDATE "
        ' 01/15
        strSqlCmd = strSqlCmd & "      ,1              AS KYAKU "
        strSqlCmd = strSqlCmd & "      ,COUNT(*)       AS COUNT "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA1,0)) AS DATA1 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA2,0)) AS DATA2 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA3,0)) AS DATA3 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA4,0)) AS DATA4 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA5,0)) AS DATA5 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA6,0)) AS DATA6 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA7,0)) AS DATA7 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA8,0)) AS DATA8 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA9,0)) AS DATA9 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA10,0)) AS DATA10 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA11,0)) AS DATA11 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA12,0)) AS DATA12 "
        strSqlCmd = strSqlCmd & "      ,SUM(Coalesce(A.DATA13,0)) AS DATA13 "

        strSqlCmd = strSqlCmd & " FROM  URTZT A "
        strSqlCmd = strSqlCmd & FncSql_Where_Set() & " AND A.KYAKU > 0 AND A.KUBN NOT IN ( 23, 24 ) "
        strSqlCmd = strSqlCmd & " AND A.KUBN > 0 "
        'グループ句ｾｯﾄ
        If gblnDailyTabulation = True Then
            strSqlCmd = strSqlCmd & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.KUBN , A.DKUBN , A.DELDATE "
        Else
            strSqlCmd = strSqlCmd & " GROUP BY A.TENPO , A.REGNO , A.KUBN , A.DKUBN , A.DELDATE "
        End If

        strSqlCmd = strSqlCmd & " UNION ALL " & vbCrLf
        strSqlCmd = strSqlCmd & " SELECT  "
        If gblnDailyTabulation = True Then
            strSqlCmd = strSqlCmd & "       COALESCE(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSqlCmd = strSqlCmd & "       COALESCE(A.TENPO   ,0) AS GTENPO "
        strSqlCmd = strSqlCmd & "      ,COALESCE(A.REGNO   ,0) AS GREGNO "
        strSqlCmd = strSqlCmd & "      ,COALESCE(A.KUBN    ,0) AS GKUBN "
        ' When gintSyukei is not 0, the GDKUBN key comes from DATA11 instead of DKUBN, and the
        ' GROUP BY below switches to match; the two must change together.
        If gintSyukei = 0 Then
            strSqlCmd = strSqlCmd & "      ,COALESCE(A.DKUBN  ,0) AS GDKUBN "
        Else
            strSqlCmd = strSqlCmd & "      ,COALESCE(A.DATA11  ,0) AS GDKUBN "
        End If
        strSqlCmd = strSqlCmd & "      ,COALESCE(A.DELDATE ,0) AS GDELDATE "
        ' 01/15
        strSqlCmd = strSqlCmd & "      ,0              AS KYAKU "
        strSqlCmd = strSqlCmd & "      ,COUNT(*)       AS COUNT "
        ' UNION ALL matches columns by position, so the names from the first SELECT apply: in this
        ' part, positions 2, 5, 6, 8, 9 and 10 all carry SUM(DATA6), whatever alias is written
        ' here.
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA1,0)) AS DATA1 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA2 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA3,0)) AS DATA3 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA4,0)) AS DATA4 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA6 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA6 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA7,0)) AS DATA7 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA8 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA9 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA6,0)) AS DATA10 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA11,0)) AS DATA11 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA12,0)) AS DATA12 "
        strSqlCmd = strSqlCmd & "      ,SUM(COALESCE(A.DATA13,0)) AS DATA13 "

        strSqlCmd = strSqlCmd & " FROM  URTZT A " & vbCrLf
        ' This part has no KUBN > 0 test, because the IN list already limits KUBN to 23 and 24.
        strSqlCmd = strSqlCmd & FncSql_Where_Set() & " AND A.KYAKU = 0 AND A.KUBN IN ( 23, 24 )" & vbCrLf
        'グループ句ｾｯﾄ
        If gintSyukei = 0 Then
            If gblnDailyTabulation = True Then
                strSqlCmd = strSqlCmd & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.KUBN ,  A.DKUBN , A.DELDATE " & vbCrLf
            Else
                strSqlCmd = strSqlCmd & " GROUP BY A.TENPO , A.REGNO , A.KUBN ,  A.DKUBN , A.DELDATE " & vbCrLf
            End If
        Else
            If gblnDailyTabulation = True Then
                strSqlCmd = strSqlCmd & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.KUBN ,  A.DATA11 , A.DELDATE " & vbCrLf
            Else
                strSqlCmd = strSqlCmd & " GROUP BY A.TENPO , A.REGNO , A.KUBN ,  A.DATA11 , A.DELDATE " & vbCrLf
            End If
        End If


        '売上データの集計
        If FncDATA_Get(strSqlCmd, gdtbWorkU) = True Then
            ' Runs only when the query has loaded into gdtbWorkU; the tax loop below then works on
            ' the rows of gdtbMain.
            Call subdtbDataU_To_dtbMain_Syori()

            ' 複数税率対応
            If gobjCommDB.MultipleTax = 1 Then
                ' Only when MultipleTax is 1 are the per-rate columns filled; otherwise TAXRATE1/2
                ' and the VAT columns are left as they are.
                blnPrn = FncMultiTax_Data_Get()

                If blnPrn = True Then
                    For Each rowMain As DataRow In gdtbMain.Rows
                        Dim tenpo As Integer = CInt(rowMain("TENPO"))
                        Dim regno As Integer = CInt(rowMain("REGNO"))

                        Dim dataRowsTaxInfo As DataRow()

                        If gblnDailyTabulation = True Then
                            Dim salesDate As Integer = CInt(rowMain("SDATE"))
                            ' The tax rows are matched on the same key as the main row, which
                            ' includes the date only for a daily run, and are ordered by TAXRATE
                            ' ascending, so the lowest rate fills slot 1.
                            dataRowsTaxInfo = gdtbTaxDataTable.Select(String.Format("SDATE={0} AND TENPO={1} AND REGNO={2}", salesDate, tenpo, regno), "TAXRATE")
                        Else
                            dataRowsTaxInfo = gdtbTaxDataTable.Select(String.Format("TENPO={0} AND REGNO={1}", tenpo, regno), "TAXRATE")
                        End If

                        ' An empty match gives UBound = -1, so the loop does not run and both
                        ' slots stay unset; a third or later rate for the same key is skipped.
                        For i As Integer = 0 To UBound(dataRowsTaxInfo)
                            Dim dataRowTaxInfo As DataRow = dataRowsTaxInfo(i)
                            If i = 0 Then
                                rowMain("TAXRATE1") = dataRowTaxInfo("TAXRATE")
                                ' Example: with STaxedAmount 1000, UTaxedAmount 550, UTax 50 and
                                ' STax 100, URI1 = 1000 + 550 - 50 = 1500, TAX1 = 100 + 50 = 150
                                ' and URIS1 = 1000 + 550 + 100 = 1650.
                                rowMain("VAT_T_TAXABLE_URI1") = CDec(dataRowTaxInfo("STaxedAmount")) + CDec(dataRowTaxInfo("UTaxedAmount")) - CDec(dataRowTaxInfo("UTax"))
                                rowMain("VAT_T_TAXABLE_TAX1") = CDec(dataRowTaxInfo("STax")) + CDec(dataRowTaxInfo("UTax"))
                                rowMain("VAT_T_TAXABLE_URIS1") = CDec(dataRowTaxInfo("STaxedAmount")) + CDec(dataRowTaxInfo("UTaxedAmount")) + CDec(dataRowTaxInfo("STax"))
                            ElseIf i = 1 Then
                                rowMain("TAXRATE2") = dataRowTaxInfo("TAXRATE")
                                rowMain("VAT_T_TAXABLE_URI2") = CDec(dataRowTaxInfo("STaxedAmount")) + CDec(dataRowTaxInfo("UTaxedAmount")) - CDec(dataRowTaxInfo("UTax"))
                                rowMain("VAT_T_TAXABLE_TAX2") = CDec(dataRowTaxInfo("STax")) + CDec(dataRowTaxInfo("UTax"))
                                rowMain("VAT_T_TAXABLE_URIS2") = CDec(dataRowTaxInfo("STaxedAmount")) + CDec(dataRowTaxInfo("UTaxedAmount")) + CDec(dataRowTaxInfo("STax"))
                            End If
                        Next
                    Next

                End If
            End If
        Else
            ' A failed load skips both the transfer to gdtbMain and the tax step, and the caller
            ' stops the remaining fetches.
            blnPrn = False
        End If

        FncUriage_Data_Get = blnPrn

    End Function
End Class
