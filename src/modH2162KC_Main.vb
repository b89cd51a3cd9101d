' Holds the program-wide state shared by this report program's forms: initial settings, search
' ranges, display names, header labels, work and master tables, shared helper and form objects,
' function-key and item numbers, and button colours. Because everything is Public in a Module,
' every form reads and writes one shared copy. The print form, for example, reads gintPrintType to
' choose preview, direct print or PDF, gstrPrinterNm and gstrIniプリンター to pick a printer, and
' gintIniTotalPage to choose how the report is run. Object fields are created with New in their
' declarations, so they hold instances rather than Nothing on first use.
Imports GrapeCity.ActiveReports

Imports NnsTextBox
Imports cntFkeyPanel86
Imports cntHaedPanel86
Imports System.Data
Imports Oracle.DataAccess.Client
Imports Oracle.DataAccess.Types
Imports Frm集計明細.mFrm集計明細
Imports Frm集計合計.mFrm集計合計
Imports Frmプリント範囲.mFrmプリント範囲

Module ModH2162KC_Main


    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' The print form logs gFrmプリント範囲.glngIni担当者 rather than this field, so the two values can
    ''' differ.
    ''' </summary>
    Public glngIni担当者 As Long

    Public gintInt複数起動 As Integer

    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' Remembered printer name. The print form overwrites it with any non-blank gstrPrinterNm, and
    ''' treats empty or NON as a request to show the print dialog.
    ''' </summary>
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    ''' <summary>
    ''' The print form's preview path calls Run(True) only when this value is exactly 1.
    ''' </summary>
    Public gintIniTotalPage As Integer
    Public gintIni取消中止 As Integer
    Public gintDenpVoid As Integer    '取消伝票を表示 

    Public gintDkubn30 As Integer


    '票グラフライン定数
    Public gblnItemRegno As Boolean
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gblnDailyTabulation As Boolean
    Public gintTaxFree As Integer  '非課税売上計上区分

    ''項目選択
    Public gintTaxFreeVal2 As Integer  '非課税売上計上区分


    Public gdtbTaxDataTable As DataTable               'データテーブル
    ''' <summary>
    ''' UriData is a Structure and therefore a value type, so assigning gItemData to another
    ''' variable copies its nine Integer fields instead of sharing them.
    ''' </summary>
    Public gItemData As UriData
    '項目名称用
    Public Structure UriData
        '売上日
        Public intSdate As Integer
        '店舗番号
        Public intTENPO As Integer
        '伝票番号
        Public intRegno As Integer
        '消込後区分
        Public intKubn As Integer
        '伝票区分
        Public intDkubn As Integer
        '客数扱い区分
        Public intKyaku As Integer
        '入力区分
        Public intNkubn As Integer
        '削除日
        Public intDeldate As Integer
        '取引区分
        Public intType As Integer

    End Structure

    ''' <summary>
    ''' Eight names with the suffixes 1 to 4, S, 7, 8 and 9; there are no 5 or 6 entries.
    ''' </summary>
    Public gstrUri_Nebik_1_Nm As String
    Public gstrUri_Nebik_2_Nm As String
    Public gstrUri_Nebik_3_Nm As String
    Public gstrUri_Nebik_4_Nm As String
    Public gstrUri_Nebik_S_Nm As String
    Public gstrUri_Nebik_7_Nm As String
    Public gstrUri_Nebik_8_Nm As String
    Public gstrUri_Nebik_9_Nm As String

    ''' <summary>
    ''' Same eight-suffix layout as the Nebik names above. VB identifiers are case-insensitive, so
    ''' the SNebik spelling on the last three is only cosmetic.
    ''' </summary>
    Public gstrUri_Snebik_1_Nm As String
    Public gstrUri_Snebik_2_Nm As String
    Public gstrUri_Snebik_3_Nm As String
    Public gstrUri_Snebik_4_Nm As String
    Public gstrUri_Snebik_S_Nm As String
    Public gstrUri_SNebik_7_Nm As String
    Public gstrUri_SNebik_8_Nm As String
    Public gstrUri_SNebik_9_Nm As String

    '店舗名称用
    Public gstrTen_1_Nm As String
    ''' <summary>
    ''' gstrTen and gstrTenA each run from 1 to 20 as separate fields, not arrays, so looping over
    ''' them needs code that names each one.
    ''' </summary>
    Public gstrTen_2_Nm As String
    Public gstrTen_3_Nm As String
    Public gstrTen_4_Nm As String
    Public gstrTen_5_Nm As String
    Public gstrTen_6_Nm As String
    Public gstrTen_7_Nm As String
    Public gstrTen_8_Nm As String
    Public gstrTen_9_Nm As String
    Public gstrTen_10_Nm As String
    Public gstrTen_11_Nm As String
    Public gstrTen_12_Nm As String
    Public gstrTen_13_Nm As String
    Public gstrTen_14_Nm As String
    Public gstrTen_15_Nm As String
    Public gstrTen_16_Nm As String
    Public gstrTen_17_Nm As String
    Public gstrTen_18_Nm As String
    Public gstrTen_19_Nm As String
    Public gstrTen_20_Nm As String

    Public gstrTenA_1_Nm As String
    Public gstrTenA_2_Nm As String
    Public gstrTenA_3_Nm As String
    Public gstrTenA_4_Nm As String
    Public gstrTenA_5_Nm As String
    Public gstrTenA_6_Nm As String
    Public gstrTenA_7_Nm As String
    Public gstrTenA_8_Nm As String
    Public gstrTenA_9_Nm As String
    Public gstrTenA_10_Nm As String
    Public gstrTenA_11_Nm As String
    Public gstrTenA_12_Nm As String
    Public gstrTenA_13_Nm As String
    Public gstrTenA_14_Nm As String
    Public gstrTenA_15_Nm As String
    Public gstrTenA_16_Nm As String
    Public gstrTenA_17_Nm As String
    Public gstrTenA_18_Nm As String
    Public gstrTenA_19_Nm As String
    Public gstrTenA_20_Nm As String

    ''' <summary>
    ''' A single extra store name outside the numbered 1 to 20 sets.
    ''' </summary>
    Public gstrTen_X_Nm As String

    ''' <summary>
    ''' Nyk and Syk each hold ten names, numbered 1 to 10.
    ''' </summary>
    Public gstrNyk_1_Nm As String
    Public gstrNyk_2_Nm As String
    Public gstrNyk_3_Nm As String
    Public gstrNyk_4_Nm As String
    Public gstrNyk_5_Nm As String
    Public gstrNyk_6_Nm As String
    Public gstrNyk_7_Nm As String
    Public gstrNyk_8_Nm As String
    Public gstrNyk_9_Nm As String
    Public gstrNyk_10_Nm As String

    Public gstrSyk_1_Nm As String
    Public gstrSyk_2_Nm As String
    Public gstrSyk_3_Nm As String
    Public gstrSyk_4_Nm As String
    Public gstrSyk_5_Nm As String
    Public gstrSyk_6_Nm As String
    Public gstrSyk_7_Nm As String
    Public gstrSyk_8_Nm As String
    Public gstrSyk_9_Nm As String
    Public gstrSyk_10_Nm As String

    ''' <summary>
    ''' Thirty separate header-label fields. Code reaches them by name rather than by index, and
    ''' gudt帳票ヘッダー項目Data(4) declares five of these records, indexed 0 to 4.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public gHeaderTitle As String           '２００共通ヘッダータイトル（項目名　抽出）
    ''帳票ヘッダー名称設定用
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目

    Public gintRbnFlag As Integer           'ラジオボックス値設定（項目名　抽出）
    Public gstrPrinterNm As String          '印刷用プリンターの指定（ＮＯＮの時は画面にてプリンターの指定を有効にする）
    Public gHandle As IntPtr                'ウィンドウへのハンドル

    Public gintRbnFlag2 As Integer           'ラジオボックス値設定（項目名　抽出）

    '00/11/16
    Public glngSearchFromTenpo As Long
    ''' <summary>
    ''' Paired From and To bounds for Tenpo, Regno and S_date; glngSearchFromZE_Date has no matching
    ''' To field.
    ''' </summary>
    Public glngSearchToTenpo As Long
    Public glngSearchFromRegno As Long                        'ｶｰﾄﾞｺｰﾄﾞ（開始）
    Public glngSearchToRegno As Long                          'ｶｰﾄﾞｺｰﾄﾞ（終了）
    Public glngSearchFromS_date As Long
    Public glngSearchToS_date As Long
    Public glngSearchFromZE_Date As Long
    Public mblnFromTo As Boolean


    ''' <summary>
    ''' The function-key numbers are not contiguous: 1, 3, 5 to 8, 12, 13 and 17.
    ''' </summary>
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8

    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17

    ''********************************
    ''** 検索順 ***
    ''項目選択
    Public Const C_店舗 As Integer = 1
    ''' <summary>
    ''' The search-order item numbers run from 1 to 15, with クラス and 委託 at 12 and 13.
    ''' </summary>
    Public Const C_年月 As Integer = 2
    Public Const C_日付 As Integer = 3
    Public Const C_大分 As Integer = 4
    Public Const C_分類 As Integer = 5
    Public Const C_部門 As Integer = 6
    Public Const C_仕入先 As Integer = 7
    Public Const C_メーカー As Integer = 8
    Public Const C_商品 As Integer = 9
    Public Const C_得意先 As Integer = 10
    Public Const C_担当者 As Integer = 11
    ''' <summary>
    ''' 担当者変更 sits at 91, outside the 1 to 15 range used by the other item numbers.
    ''' </summary>
    Public Const C_担当者変更 As Integer = 91

    '追加
    Public Const C_クラス As Integer = 12
    '追加
    Public Const C_委託 As Integer = 13


    Public Const C_レポート As Integer = 14
    Public Const C_レジ As Integer = 15

    ''項目選択
    '00/11/16
    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2

    ''項目選択
    '00/11/16
    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2

    '00/11/16
    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4


    '抽出結果の表示設定用
    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1
    ''' <summary>
    ''' These tables start empty, with no columns, and live for the whole process, so rows stay in
    ''' them between uses unless some code clears them.
    ''' </summary>
    Public gdtbWorkU As New DataTable   'ワーク
    Public gdtbWorkN As New DataTable   'ワーク
    Public gdtbWorkP As New DataTable   'ワーク
    Public gdtbWorkT As New DataTable   'ワーク
    Public gdtbWorkA As New DataTable   'ワーク

    Public gdtbWorkSN As New DataTable   'ワーク

    Public gdtbMain As New DataTable 'データテーブル
    ''' <summary>
    ''' A single shared function-key panel instance, created together with the module's other
    ''' fields.
    ''' </summary>
    Public gcntFP As New cntFkeyPanel86.cntFkeyPanel86 'ファンクションパネル
    Public gdtbTenpo As New DataTable  '店舗
    Public gdtbDbnri As New DataTable  '大分類
    Public gdtbBunri As New DataTable  '分類
    Public gdtbBumon As New DataTable  '部門
    Public gdtbSiire As New DataTable  '仕入先
    Public gdtbMaker As New DataTable  'メーカー
    Public gdtbTanto As New DataTable  '担当者
    Public gdtbSyohn As New DataTable  '単品商品
    Public gdtbKmf As New DataTable  '顧客
    Public gdtbClass As New DataTable  'クラス
    Public gdtbSname As New DataTable  '商品名
    ''' <summary>
    ''' VB array bounds are inclusive upper indices, so (20) gives 21 elements numbered 0 to 20;
    ''' likewise 明細明細(12) has 13 elements and ソート明細(5) has 6.
    ''' </summary>
    Public gPara基本明細(20) As Frm集計明細.mFrm集計明細.基本項目
    Public gpara明細明細(12) As Frm集計明細.mFrm集計明細.明細項目
    Public gpara取得明細(50) As Frm集計明細.mFrm集計明細.取得項目
    Public gparaソート明細(5) As Frm集計明細.mFrm集計明細.ソート項目

    '抽出項目保持用の変数（合計）
    Public gPara基本合計(20) As Frm集計合計.mFrm集計合計.基本項目
    ''' <summary>
    ''' The totals side has 31 detail slots, indexed 0 to 30, against 13 in gpara明細明細, so the two
    ''' sets cannot be copied index for index beyond 12.
    ''' </summary>
    Public gpara明細合計(30) As Frm集計合計.mFrm集計合計.明細項目
    Public gpara取得合計(50) As Frm集計合計.mFrm集計合計.取得項目
    Public gparaソート合計(5) As Frm集計合計.mFrm集計合計.ソート項目

    ''プリント範囲で使用する変数
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目             'コマンドボタンデータ
    ''' <summary>
    ''' (2) gives three elements, indexed 0 to 2. The radio-button array reuses the checkbox item
    ''' type.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudt項目Data(20) As Frmプリント範囲.mFrmプリント範囲.項目

    ''' <summary>
    ''' Created without a connection string and not opened; it must be configured and opened before
    ''' any command uses it.
    ''' </summary>
    Public mcnnMate As New OracleConnection

    ''' <summary>
    ''' The print form relies on this object for the system date, the document sequence number,
    ''' logging, the screen-resolution setting and the PDF output file name.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB                             '共通処理
    Public gobjTenpo As New clsTENPO.mclsTENPO                              '店舗マスタ
    Public gobjRegmf As New RegisterMaster.RegisterMasterRecord             'レジマスタ
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjEigyo As New clsEIGYO.mclsEIGYO
    Public gobjPassWord As New cls共通.mFrmPassWord                            'パスワード
    Public gobj日付管理 As New cls共通.mCls日付管理

    ''' <summary>
    ''' Each form is created once here and reused, so any state left on it remains between openings
    ''' within the process.
    ''' </summary>
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrm集計合計 As New Frm集計合計.mFrm集計合計
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gobj画面 As New cls画面.mcls画面

    Public gstrName As String = "NNS_MATE"            '2012/04/25追加

    Public gstrVER As String = "Ver 2.30"           '2012,08,29 Ver表示
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gstrAPL_PATH As String
    Public gintPoint_Tender As Integer

    '2013.11.28
    Public gint期首 As Integer
    Public gint締日 As Integer '2014.08.04

    'ボタン配色用変数
    Public gcolF表示 As Color = System.Drawing.Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = System.Drawing.Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = System.Drawing.Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = System.Drawing.Color.FromArgb(0, 130, 255)

    ''' <summary>
    ''' Each of the four actions has two colours: the gcolF set uses strong mixes such as (255, 130,
    ''' 0), while every channel in the gcolB set is at least 190, giving lighter tints.
    ''' </summary>
    Public gcolB表示 As Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = System.Drawing.Color.FromArgb(190, 255, 255)

    ''' <summary>
    ''' Program code for the whole program; the print form logs its own mstrPGMID instead.
    ''' </summary>
    Public gstrPGMID As String = "H2162KC"

    Public gintSyukei As Integer     '集計区分（1:売上集計（原票）2:売上集計（分析））2014/08/02

    '印刷タイプ
    Public gintPrintType As Integer

    ''' <summary>
    ''' A second mCls日付管理 instance alongside gobj日付管理; the two are separate objects, and changing
    ''' one does not change the other.
    ''' </summary>
    Public g日付管理 As New cls共通.mCls日付管理

End Module
