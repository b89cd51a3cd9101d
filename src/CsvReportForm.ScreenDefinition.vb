' Loads the screen-definition XML (Shift_JIS) for the accounting sales detail report form. It
' turns each comma-separated definition string into the shared item, checkbox, radio box and
' report-header arrays, and splits the command line into the command slots. The system directory
' is tried first when the system type is 1, then the application path. A missing file falls back
' to the built-in strings in subXML_NoFile, so the same conversion runs either way. A file that
' cannot be read or converted shows the failure message and closes the form.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports GrapeCity.ActiveReports

Partial Public Class CsvReportForm
    Inherits Form

    ''' <summary>
    ''' Relative path with a leading backslash, appended directly to the system directory or
    ''' application path in subXml_画面定義_Read.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\H2162KC_会計売上詳細表.xml"
    ''' <summary>
    ''' Used for the StreamReader so the Japanese labels in the definition file decode correctly.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Built once per form instance for the XmlData type and reused by subXml_画面定義_Read.
    ''' </summary>
    Dim serializer As New XmlSerializer(GetType(XmlData))
    ' 表示件数（ヘッダー・明細・合計）
    Dim mdecRec_Cnt As Decimal = 0                          ' ヘッダー件数
    Dim mdecRec_Cnt_M As Decimal = 0                        ' 明細件数
    Dim mdecRec_Cnt_T As Decimal = 0                        ' 合計件数
    Dim mudtOutTable_1 As New DataTable                     ' 納品書発行用ワークテーブル
    ' 初期処理必須フラグ
    Dim mintInitFlag As Integer = 0                         ' 初期処理必須フラグ
    Dim mintInitFlag_Sub As Integer = 0

    ' 選択データ
    Dim mintTenpo As Integer = 0                            ' 店舗
    Dim mintRegno As Integer = 0                            ' レジ番号
    Dim mintDenp As Integer = 0                             ' 納品書

    ''' <summary>
    ''' システム定義XMLファイルを取得する
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        ' Assigned only when the file exists, so the Catch branch can always close it.
        Dim sr As StreamReader

        ' Only system type 1 looks in the system directory. Every other type goes straight to the
        ' application path.
        Select Case gobjCommDB.gintSYS_TYPE
            Case 1
                mstrXml画面定義_File = gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File
                ' The application path is the fallback even when it too may not exist; the
                ' existence check below decides whether defaults are used.
                If Not File.Exists(mstrXml画面定義_File) Then
                    ' システムパスになにもない場合
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Case Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        End Select

        ' The same file-exists test chooses between deserializing the file and loading the
        ' built-in defaults. Both branches then end in subXml_to_項目Data.
        If File.Exists(mstrXml画面定義_File) Then
            sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' A file whose root or shape does not match XmlData makes Deserialize throw, which
                ' lands in the Catch below.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                ' The reader is closed before conversion, so a conversion error in
                ' subXml_to_項目Data also reaches the Catch.
                sr.Close()

                ' A field that cannot be converted, or a string with too few commas, throws here
                ' and ends in the form closing.
                subXml_to_項目Data()
            Catch ex As Exception
                ' The message is shown only when message 90/90 can be fetched; the form closes
                ' regardless.
                If gobjCommDB.FncGET_MSG(90, 90) = True Then    ' 処理に失敗しました。異常発生のため、処理を中止します。
                    Call MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
                ' Closing a StreamReader that was already closed in the Try block does not throw,
                ' so this is reached on both read and conversion failures.
                sr.Close()
                ' Mono does not close a disabled form, and this host form is disabled by design.
                Me.Enabled = True
                Me.Close()
                ' Leaves without converting anything, so the global definition arrays keep
                ' whatever they held before.
                Exit Sub
            End Try
        Else
            ' Fills the structure with built-in definitions, then runs the same conversion as a
            ' loaded file.
            subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' XMLファイルが存在しない場合、構造体の初期値を設定
    ''' </summary>
    Private Sub subXML_NoFile()
        ' The first string names the columns only and is never passed to a converter. The other
        ' item strings follow its order, which matches the indexes read in sub各項目定義変換処理 (1 name
        ' through 18 second memo).
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        ' Converted into slot 0. Its Home column (0999) overwrites the 14 set just before in
        ' subXml_to_項目Data.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,会計売上詳細表                                             ,                  ,"

        ' Traced through sub各項目定義変換処理: name "店舗コード*:", Flag 1, Key 3, PosX 270, PosY 124, Index 1,
        ' range 0 to 99999, max bytes 5, copy flag 1.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0270,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0270,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0270,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000007,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0270,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0270,0286,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0000,006,0270,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0270,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        ' Every numeric column must be convertible by CInt or CLng or the conversion throws.
        ' Leading zeros are fine, e.g. "0000999999999" becomes 999999999.
        mXml画面定義.Xmlメーカー =
            "Dummy,メーカー*: ,0000,008,0270,0442,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        ' The upper bound 0999999999999 exceeds Integer, which is why InitFrom and InitTo are read
        ' with CLng.
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0270,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0270,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0270,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 =
            "Dummy,委託   :     　,0000,019,0270,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"

        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0582,0000,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"

        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0001,020,0270,0234,0004,0001,0004,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Checkbox layout: group flag, title, X, Y, width, height, then six groups of (state, X,
        ' Y, caption). A state of 2 marks the box as checked. Here the first three states are 2
        ' and the rest 0.
        mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗,270,510,590,062,2,150,024,レジ個別,2,275,024,店舗個別,2,400,024,店舗合計,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "使用禁止,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlラジオ1 = "　使用禁止,0,プリント明細,220,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio layout has the same shape as the checkboxes. Its first option has state 2, so it
        ' becomes the selected one.
        mXml画面定義.Xmlラジオ2 = "　Dummy   ,1,期間指定    ,030,114,220,300,2,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' Each header string must split into at least 31 elements, because sub帳票ヘッダー項目定義変換処理 reads
        ' indexes 1 to 30 without a bounds check.
        mXml画面定義.Xml帳票ヘッダーA =
            "Dummy,───　純　売　上　───,項目名,回数,金額,総売上,返品,合　　計,税抜合計,消費税,税込額　,───　テンダー　───,項目名,回数,金額,合　　計,───　在高　───,現金在高,準備金,回収金,───　その他在高　───,項目名,枚数,金額,合　　計,合　　計,───　消費税計算　───,項目名,税抜売上,税金額,税込額,,"
        mXml画面定義.Xml帳票ヘッダーB =
            "Dummy,総額課税,非課税,合　　計,───　生産性分析　───,税抜売上,売上点数,客　数,客単価,平均単価,───　ポイント分析　───,ポイント還元,ポイント加算,ポイント調整,過不足金,精算回数,上様,顧客,合計,在高登録額,───　入金　───,項目名,回数,金額,合　　計,───　出金　───,項目名,回数,金額,合　　計,調整金額,,,,"

        mXml画面定義.Xml帳票ヘッダーC =
                    "Dummy,商品名称　,        ,金額　　　,　　　　　,　　　　　,          ,          ,　　　　  ,　　　　　,　　　　　,達成率　　,　　      ,───　免 税  項 目　───,免税取引回数,免税対象金額,免税金額,,,前受金,,,,,,,,,,,,,</Xml帳票ヘッダーC>"

        mXml画面定義.Xml帳票ヘッダーD =
            "Dummy,中止(売上),中止(返品),取消(売上),取消(返品),ポイント,ポイント券,前残,ポイント加算,ポイント調整,ポイント還元,ポイント券利用,繰越残,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name is copied unchanged to gstrPrinterNm in subXml_to_項目Data.
        mXml画面定義.Xmlプリンター = ""
    End Sub

    ''' <summary>
    ''' 構造体のデータを各項目定義にセット
    ''' </summary>
    Private Sub subXml_to_項目Data()
        ' Reused for every definition string. Each Split result is fully consumed by its converter
        ' before the next assignment.
        Dim strSplit() As String

        '項目データを初期化
        '項目データの1回目は初期化
        With gudt項目Data(0)
            ' Preset for slot 0 only. The title row converted just after replaces it with its own
            ' Home value.
            .mintHome = 14
        End With

        ' Index 0 of every split string is a placeholder ("Dummy", "Use", etc.) and is skipped by
        ' all converters.
        strSplit = Split(mXml画面定義.Xmlタイトル, ",")
        ' The title row goes into slot 0, ahead of the item rows that use the C_ constants as
        ' slots.
        Call sub各項目定義変換処理(strSplit, 0)

        strSplit = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strSplit, C_店舗)
        strSplit = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strSplit, C_年月)
        strSplit = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strSplit, C_日付)
        strSplit = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strSplit, C_大分)
        strSplit = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strSplit, C_分類)
        strSplit = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strSplit, C_部門)
        strSplit = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strSplit, C_仕入先)
        strSplit = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strSplit, C_メーカー)
        strSplit = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strSplit, C_商品)
        strSplit = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strSplit, C_得意先)

        strSplit = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strSplit, C_担当者)

        strSplit = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strSplit, C_クラス)

        strSplit = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strSplit, C_委託)

        strSplit = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strSplit, C_レポート)

        strSplit = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strSplit, C_レジ)

        'チェックボックス項目設定
        strSplit = Split(mXml画面定義.Xmlチェック1, ",")
        ' Checkboxes and radio boxes share the same field layout but go to separate arrays with
        ' different selection rules.
        Call subチェックボックス定義変換処理(strSplit, C_チェック1)

        strSplit = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strSplit, C_チェック2)

        'ラジオボックス項目設定
        strSplit = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strSplit, C_ラジオ1)

        strSplit = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strSplit, C_ラジオ2)

        '帳票ヘッダーA 設定
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Each of the four header strings fills one report-header slot.
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー1)

        '帳票ヘッダーB 設定
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー2)

        '帳票ヘッダーC 設定
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー3)

        '帳票ヘッダーD 設定
        strSplit = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strSplit, C_ヘッダー4)

        'プリンター設定
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'コマンドライン設定
        strSplit = Split(mstrCommand, ",")
        ' Runs last, after all screen definitions, using the command-line string held in
        ' mstrCommand.
        Call subＣｏｍｍａｎｄ項目定義変換処理(strSplit)

    End Sub

    ''' <summary>
    ''' Copies up to five comma-separated values into command slots 1 to 5, shifted by one. Element
    ''' 0 goes to slot 1, element 4 to slot 5. Extra elements are ignored, and slots beyond the
    ''' supplied count keep their previous values.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        'コマンドライン
        Dim i As Integer
        Dim intJ As Integer = 0

        ' Starts at intJ, which is 0, so the loop covers the whole array.
        For i = intJ To strData.GetUpperBound(0)

            Select Case i
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next i

    End Sub

    ''' <summary>
    ''' Copies header names 1 to 30 into the given header slot without conversion. Blank fields from
    ''' consecutive commas become empty names, and a string with fewer than 31 elements throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)

            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)

            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With
    End Sub

    ''' <summary>
    ''' Converts one checkbox group definition. Each box has an enable flag from CBool, so "0" is
    ''' False and "1" or "2" is True. Coordinates and the caption follow. Any number of boxes can
    ''' start checked.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

            ' Only a state of exactly 2 pre-checks a box. The flags are only ever set to True here
            ' and never cleared, so a box checked by an earlier load stays checked.
            If CInt(strData(7)) = 2 Then .mblnchkNm1_Chk = True
            If CInt(strData(11)) = 2 Then .mblnchkNm2_Chk = True
            If CInt(strData(15)) = 2 Then .mblnchkNm3_Chk = True
            If CInt(strData(19)) = 2 Then .mblnchkNm4_Chk = True
            If CInt(strData(23)) = 2 Then .mblnchkNm5_Chk = True
            If CInt(strData(27)) = 2 Then .mblnchkNm6_Chk = True
        End With
    End Sub

    ''' <summary>
    ''' Same field layout as the checkbox converter, but at most one option is pre-selected.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

            ' The ElseIf chain picks the first option whose state is 2 and ignores any later 2,
            ' which keeps the group to a single selection. With Xmlラジオ2 only option 1 is set.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

        End With
    End Sub
    ''' <summary>
    ''' Converts one input-item definition into the item slot intI. Text columns are copied as-is
    ''' with their padding, and numeric columns go through CInt or CLng. A field that is blank or
    ''' non-numeric throws a conversion exception, which subXml_画面定義_Read catches.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))

            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))

            ' The input range uses Long because bounds such as 999999999999 do not fit in Integer.
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)

        End With
    End Sub

    ''' <summary>
    ''' ワーク売上日報検索結果をテーブルに展開 => 商品別売上日報(仮取得)データ
    ''' </summary>
    Private Sub subdtbDataSN_To_dtbMain_Syori()
        ' Visits the work table rows in order and hands each one to subRowMainSN_Syori. With zero
        ' rows nothing is called.
        Dim i As Integer

        For i = 0 To ModH2162KC_Main.gdtbWorkSN.Rows.Count - 1
            subRowMainSN_Syori(ModH2162KC_Main.gdtbWorkSN.Rows(i))
        Next i
    End Sub

End Class
