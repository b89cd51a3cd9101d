' Runs a hidden, disabled host form that prepares shared state and then hands all user interaction
' to the gFrmプリント範囲 dialog. Main runs the form. Load opens or borrows the database connection and
' gives it, with gobjCommDB, to every helper object. It also copies the XML start-up settings and
' several name-table settings into globals, reads the screen definition and builds an in-memory
' name table. Shown wires the dialog's events to this class's handlers, passes it the
' screen-definition arrays, fills its header and function-key panels, picks a default output order
' from the command line and shows it modally. When the dialog returns this form closes, and
' FormClosed writes some settings back, ends the common session and releases the globals.
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports ADP.mCom
Imports H2162KC.ModH2162KC_Main
Imports NnsTextBox.NnsTextBox
Imports GrapeCity.ActiveReports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    '= ﾌｫｰﾑ定数定義

    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Path of the screen definition file; Shown hands it to the dialog so both forms work from the
    ''' same definition.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Screen definition loaded during Load; Shown reads its printer name to fill header slot 11
    ''' when it is not blank.
    ''' </summary>
    Public mXml画面定義 As XmlData


    ' カウンター

    ' カーソル制御用変数
    Private mTxtBox As NnsTextBox.NnsTextBox

    ''' <summary>
    ''' Tag of the input field that currently has the cursor.
    ''' </summary>
    Private mintTag As Integer                  ' 現在のタグ

    ' SQL文字列
    Private mstrCommand As String
    Private mstrSQL As String
    Private mcmdMate As Common.DbCommand            ' 集計用コマンドオブジェクト

    Private mdtb取得ﾃﾞｰﾀ As DataTable
    ''' <summary>
    ''' Row counter paired with mdtb取得ﾃﾞｼﾀ.
    ''' </summary>
    Private mintRowCo As Integer

    '20141224
    Private mintSplitFrom As Integer
    Private mintSplitTo As Integer
    Private Const SPLIT_SPAN As Integer = 100000
    '20141224


    '************************************************************
    'Main
    '機能      :処理概要
    '返り値    :なし
    '機能説明  :このサブルーチンに制御が渡ると直ぐにﾌｫｰﾑをLoad
    '           
    '引数      :なし
    '備考      :
    '************************************************************
    <STAThread()> _
    Public Shared Sub Main()
        ' The message loop lives only as long as this form, so closing it after the dialog returns
        ' ends the program.
        Application.Run(New CsvReportForm)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only managed components are released here; the shared connection is closed in FormClosed
        ' instead.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CsvReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmH2162KC"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Values written into Xml初期設定 here are set before psb共通終了 runs, so that call sees the current
    ''' staff code, staff level and last CSV write path. Format(7, "00000") gives "00007".
    ''' </summary>
    Private Sub mFrmH2162KC_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        ' mblnDBOpen is True only when Load opened the connection itself, so a connection borrowed
        ' from elsewhere is left open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' The global helper objects and forms are dropped only after the connection work above,
        ' because gobjCommDB is still needed up to that point.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gobjEigyo = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' KeyPreview is on, so this handler sees keys before any child control does. Enter (Chr(13))
    ''' is swallowed and replaced by a Tab, which moves focus to the next field.
    ''' </summary>
    Private Sub mFrmH2162KC_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        'ENTERキーでフォーカス移動
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            SendKeys.Send(vbTab)
        End If
    End Sub

    Private Sub mFrmH2162KC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Version and start-up path are stored before pfc共通開始 so the common object can use
        ' mstrPATH.
        gstrVER = "Ver " & ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the process at once, so a failed start or connection never reaches FormClosed.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' If the module-level connection is already open it is reused and mblnDBOpen stays False.
        ' Otherwise a new one is opened and marked as owned by this form.
        If mcnnMate.State = ConnectionState.Closed Then

            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper object and form must share the one connection chosen above, so these
        ' assignments have to follow the open-or-borrow branch.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjEigyo.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' The start date and time are taken once from the database clock at load, not from the
        ' local machine.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Settings are copied into globals once; later code reads the globals, and only the staff
        ' code, staff level and last CSV write path are written back on close.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社                     '会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗                     '店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末                     '端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称             '端末
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動             '複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH   ' CSVファイルパス
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast   ' CSVファイルパス
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last    ' 前回CSVファイルパス使用

        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH  ' CSVファイルパス
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast  ' CSVファイルパス
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last   ' 前回CSVファイルパス使用

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH         ' EXCELファイルパス
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH             ' PDFファイルパス
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH             ' LOGファイルパス
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                       ' LOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level           ' 端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level           ' 担当者Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode         ' メンテModeの使用
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック         '実行Check
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord   'SuperPassword
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo               '最新のPrintNoを初期設定ﾌｧｲﾙで管理

        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' Each setting below is defaulted to 0 first, so a record that fncその他名_get cannot find
        ' leaves 0. Each lookup uses company gintIni会社, main 999 and its own sub key.
        gintIni取消中止 = 0
        With gobjSname
            Call .subその他名_Clear_All()
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 47
            If .fncその他名_get() = True Then
                gintIni取消中止 = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        gintDkubn30 = 0
        With gobjSname
            Call .subその他名_Clear_All()
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 232
            If .fncその他名_get() = True Then
                gintDkubn30 = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' From here on the record is not cleared before each lookup; only company, main and sub
        ' are overwritten before fncその他名_get.
        gintDenpVoid = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 317
            If .fncその他名_get() = True Then
                gintDenpVoid = .mudtSNAME(0).mdecVALUE1
            End If
        End With


        '20181006 消費税改正
        gintTaxFree = 0
        ' This lookup fills two globals, taking VALUE1 and VALUE2 from the same record.
        gintTaxFreeVal2 = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 319
            If .fncその他名_get() = True Then
                gintTaxFree = .mudtSNAME(0).mdecVALUE1
                gintTaxFreeVal2 = .mudtSNAME(0).mdecVALUE2
            End If
        End With
        'ポイントと商品券の分割流用を区別する設定を呼び出し　20210607
        gintPoint_Tender = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 363
            If .fncその他名_get() = True Then
                gintPoint_Tender = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        '小計･合計･単価等で集計を行う設定を呼出し 20221212
        gintSyukei = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 404
            If .fncその他名_get() = True Then
                gintSyukei = .mudtSNAME(0).mdecVALUE1
            End If
        End With


        ' Command() returns the raw command-line argument string without the program name.
        mstrCommand = Command()

        ' Screen definition must be read before Shown, which copies its arrays and file path into
        ' the dialog.
        Call subXml_画面定義_Read()
        ' A broken screen definition has closed the form.
        If IsDisposed Then Exit Sub

        ' Fiscal-year start and closing day come from the company's system record. The name table
        ' is built after it, while gintIni会社 is already set.
        With gobjSystm
            Call .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            Call .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME

            Call subGetSnameNM()
        End With


    End Sub

    ''' <summary>
    ''' All real work runs here, after Load has prepared the globals, because the dialog is shown
    ''' modally from this handler.
    ''' </summary>
    Private Sub FrmH2162KC_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim intLoopCnt As Integer

        ' Mono raises Shown even when Load has closed the form (a broken screen definition).
        If IsDisposed Then Exit Sub

        ' The dialog raises these events and this class handles them, so the dialog's behaviour
        ' depends on this wiring being done before ShowDialog.
        With gFrmプリント範囲
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so after each assignment the dialog and this form share
            ' the same array instances.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' Header title is the first item's Memo1 with trailing spaces removed; it also becomes
            ' header slot 0.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()
            .Text = " "
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            '入力項目設定

            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()
            ' Slot 0 of the function-key flags is set True along with the keys configured below.
            .CntFP.mcntFPintF_FUNC(0) = True  'Function key
            .CntFP.mcntFPintF_FUNC(C_F終了) = True  'Function key
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True   'Function key
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True   'Function key
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True   'Function key
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(C_F担当) = False   'Function key
            ' The F1 and F5 labels appear twice, each time with a trailing space on the second
            ' use, so the two entries with the same key name stay distinct.
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False   'Function key
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Only indexes 1 to 24 are copied into the dialog's Fkey array; slot 0 is not copied.
            For intLoopCnt = 1 To 24
                .Fkey(intLoopCnt) = .CntFP.mcntFPintF_FUNC(intLoopCnt)
            Next
            Call .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' The staff code is redrawn zero-padded. "####0" shows 7 as "7", while "00000" shows
            ' "00007".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' After the panel is drawn, Fkey is set True for all eight keys regardless of the
            ' panel flags above, and subFkey_Function then acts on these values.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            Call .subFkey_Function()
            ' When 処理店舗 is 99999 the third option of checkbox group 1 keeps its loaded state; for
            ' any other value it starts unchecked.
            If gintIni処理店舗 = 99999 Then
            Else
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm3_Chk = False
            End If
            ' The default output order is chosen only after all dialog arrays are in place, since
            ' subCommand_処理 edits the dialog's radio data.
            Call subCommand_処理()
            ' ShowDialog blocks until the user closes the dialog; everything the user does happens
            ' through the wired events during this call.
            .ShowDialog()
            ' Mono does not close a disabled form, and this host form is disabled by design.
            Me.Enabled = True
            Me.Close()
        End With
    End Sub

#Region " その他Sub"
    ''' <summary>
    ''' Chooses a default option for radio group 2 only when none of its eight options is checked
    ''' and its flag is 1; an existing choice is never overridden.
    ''' </summary>
    Private Sub subCommand_処理()
        '出力順:ABCDEF順 3 ; 転記区分順 ４ ; 内税対象分順 5 ; 分類順 2
        With gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ2)
            If .mblnchkNm1_Chk = False And _
               .mblnchkNm2_Chk = False And _
               .mblnchkNm3_Chk = False And _
               .mblnchkNm4_Chk = False And _
               .mblnchkNm5_Chk = False And _
               .mblnchkNm6_Chk = False And _
               .mblnchkNm7_Chk = False And _
               .mblnchkNm8_Chk = False Then
                If .mintFlag = 1 Then
                    ' A string compared to Nothing is also True for "", so an empty first argument
                    ' takes this branch and selects option 6.
                    If gudtCommandData(1).mstrConnand = Nothing Then
                        .mblnchkNm6_Chk = True
                    Else
                        ' Non-numeric text, 0, or any number outside 1 to 6 selects option 6. For
                        ' example "3" selects option 3 and "9" selects option 6. CInt rounds
                        ' halves to even, so "2.5" becomes 2.
                        If IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                            .mblnchkNm6_Chk = True
                        Else
                            If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                                .mblnchkNm6_Chk = True
                            Else
                                'updated 09/02/24
                                Select Case CInt(gudtCommandData(1).mstrConnand)
                                    Case 1
                                        .mblnchkNm1_Chk = True
                                    Case 2
                                        .mblnchkNm2_Chk = True
                                    Case 3
                                        .mblnchkNm3_Chk = True
                                    Case 4
                                        .mblnchkNm4_Chk = True
                                    Case 5
                                        .mblnchkNm5_Chk = True
                                    Case 6
                                        .mblnchkNm6_Chk = True
                                    Case Else
                                        .mblnchkNm6_Chk = True
                                End Select
                            End If
                        End If
                    End If
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the name lookup table with a two-column key (MAIN, SUB) plus NM, then fills it for
    ''' the current company. The columns are added unconditionally, so a second call on the same
    ''' table would throw on the duplicate column names.
    ''' </summary>
    Private Sub subGetSnameNM()
        Dim ColPK(1) As DataColumn
        Dim strSQL As String = ""   ' SQL文字列

        ColPK(0) = gdtbSname.Columns.Add("MAIN", GetType(Integer))
        ColPK(1) = gdtbSname.Columns.Add("SUB", GetType(Long))
        ' The key order set here, MAIN then SUB, is the order fnc名称取得 must pass its search values
        ' in.
        gdtbSname.PrimaryKey = ColPK
        gdtbSname.Columns.Add("NM", GetType(String))

        With gobjSname
            .mintKaisya = gintIni会社

            Call .fncSQL_DataTable_Index_Get(gdtbSname)

        End With
    End Sub

    ''' <summary>
    ''' Looks up a name by (main, sub) in the table built by subGetSnameNM, without another database
    ''' query.
    ''' </summary>
    Private Function fnc名称取得(ByVal intMain As Integer, ByVal intSub As Integer) As String
        Dim strMsg As String = ""   'エラーメッセージ
        Dim udtSearchValue(1) As Object
        Dim drRow As DataRow

        udtSearchValue(0) = intMain
        udtSearchValue(1) = intSub
        ' Find matches the values in primary-key order, so index 0 must be MAIN and index 1 SUB.
        drRow = gdtbSname.Rows.Find(udtSearchValue)

        If drRow Is Nothing Then
            '名称なし
            With gobjCommDB
                ' When no row matches, message 87 from the common object is returned instead; if
                ' that message cannot be read either, the result is an empty string.
                If .FncGET_MSG(87, 87) = True Then
                    strMsg = .mstrMsg_1
                End If
            End With
        Else
            ' The NM field comes back as Object and is converted implicitly to String.
            strMsg = drRow("NM")
        End If

        Return strMsg
    End Function


#End Region


End Class
