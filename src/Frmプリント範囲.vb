Imports System.Globalization
Imports Oracle.DataAccess.Client
Imports H2162KC.ModH2162KC_Main

Namespace Global.Frmプリント範囲

    ''' <summary>
    ''' プリント範囲画面: 画面定義 (gudt項目Data, チェック・ラジオの定義) どおりに入力ボックスと選択を並べ、
    ''' ファンクションキーを Frmプリント範囲_Out(n) として呼び出し元へ渡す。
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits Form

        ''' <summary>
        ''' Listeners get every interaction through these events. The text events carry the item
        ''' number 1 to 15 from the box's Tag, the check and radio events carry the entry number 1
        ''' to 6, and Frmプリント範囲_Out carries the function key number 1 to 24. A From box and its To
        ''' box share one item number.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public Structure Command項目
            Public mstrConnand As String
        End Structure

        ''' <summary>
        ''' One group box layout, used for both the check box groups and the radio button groups.
        ''' sub選択配置 reads mintFlag (1 shows the box), the box bounds, and entries 1 to 6 with their
        ''' visibility, position, caption and initial check state.
        ''' </summary>
        Public Structure チェックボックス項目
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            Public mblnchkNm1Flag As Boolean
            Public mintchkNm1_X As Integer
            Public mintchkNm1_Y As Integer
            Public mstrchkNm1 As String
            Public mblnchkNm1_Chk As Boolean
            Public mblnchkNm2Flag As Boolean
            Public mintchkNm2_X As Integer
            Public mintchkNm2_Y As Integer
            Public mstrchkNm2 As String
            Public mblnchkNm2_Chk As Boolean
            Public mblnchkNm3Flag As Boolean
            Public mintchkNm3_X As Integer
            Public mintchkNm3_Y As Integer
            Public mstrchkNm3 As String
            Public mblnchkNm3_Chk As Boolean
            Public mblnchkNm4Flag As Boolean
            Public mintchkNm4_X As Integer
            Public mintchkNm4_Y As Integer
            Public mstrchkNm4 As String
            Public mblnchkNm4_Chk As Boolean
            Public mblnchkNm5Flag As Boolean
            Public mintchkNm5_X As Integer
            Public mintchkNm5_Y As Integer
            Public mstrchkNm5 As String
            Public mblnchkNm5_Chk As Boolean
            Public mblnchkNm6Flag As Boolean
            Public mintchkNm6_X As Integer
            Public mintchkNm6_Y As Integer
            Public mstrchkNm6 As String
            Public mblnchkNm6_Chk As Boolean
            Public mblnchkNm7_Chk As Boolean
            Public mblnchkNm8_Chk As Boolean
        End Structure

        ''' <summary>
        ''' One input item of the screen definition. mintFlag 1 shows it and mintPosX/mintPosY place
        ''' the caption. mintToTxtFlag 1 adds a To box, and mlngInitFrom and mlngInitTo are both the
        ''' initial texts and the inclusive bounds that fnc入力Check allows. mintNnsMaxByte sets the
        ''' box width, and mstrMemo1 is the message shown when the check fails.
        ''' </summary>
        Public Structure 項目
            Public mstrName As String
            Public mintFlag As Integer
            Public mintKey As Integer
            Public mintPosX As Integer
            Public mintPosY As Integer
            Public mintIndex As Integer
            Public mintTabStop As Integer
            Public mintHome As Integer
            Public mintOrder As Integer
            Public mintNoteFlag As Integer
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer
            Public mlngInitFrom As Long
            Public mlngInitTo As Long
            Public mintNnsMaxByte As Integer
            Public mintCopyFlag As Integer
            Public mstrMemo1 As String
            Public mstrMemo2 As String
        End Structure

        Public gudtCommandData() As Command項目
        ''' <summary>
        ''' Both group arrays are read at indexes 1 and 2, and gudt項目Data at 1 to 15, so the caller
        ''' must fill them with at least that many elements before the form loads.
        ''' </summary>
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudt項目Data() As 項目

        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86
        Public CntHP As New cntHaedPanel86.cntHeadPanel86
        ''' <summary>
        ''' Enable flags per function key number 1 to 24, with index 0 not read. A key press reaches
        ''' listeners only when its flag is True, and subFkey_Function must be called after changing
        ''' them so the key panel shows the same state.
        ''' </summary>
        Public Fkey(24) As Boolean
        ''' <summary>True: 次にフォーカスを失うボックスの入力チェックをしない (ファンクションキーへ移った時)</summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>True: 入力ボックスに範囲外か日付でない値がある</summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' Load seeds this from the initial settings through Val, so non-numeric text gives 0;
        ''' sub担当者入力 replaces it.
        ''' </summary>
        Public glngIni担当者 As Long
        Public mstr画面定義_File As String
        ''' <summary>
        ''' Must be open before fncTenpo_Nm_Get is called. gobjCommDB must be set before Load, which
        ''' reads the system date and settings from it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' The constructor puts these named boxes into mtxtFrom/mtxtTo at their item slots, so they
        ''' get the same Tag, handlers and layout as the generic boxes. txt年月From has no To
        ''' counterpart, so that item's To slot keeps a generic box.
        ''' </summary>
        Public txt店舗From As New NnsTextBox.NnsTextBox
        Public txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox
        Public txt日付To As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox
        Public txtレジTo As New NnsTextBox.NnsTextBox
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6 As CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6 As CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6 As RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6 As RadioButton

        ' 項目 1-15 のラベルと From/To ボックス
        Private ReadOnly mlbl項目(15) As Label
        ''' <summary>
        ''' Arrays are sized 16 and used from index 1, so the array index equals the item number.
        ''' </summary>
        Private ReadOnly mtxtFrom(15) As NnsTextBox.NnsTextBox
        Private ReadOnly mtxtTo(15) As NnsTextBox.NnsTextBox
        Private ReadOnly mlblKara(15) As Label
        Private ReadOnly mgbxChk(2) As GroupBox
        Private ReadOnly mgbxRbn(2) As GroupBox
        ''' <summary>
        ''' Each inner array gets 7 slots with index 0 left empty, so entry numbers 1 to 6 index
        ''' directly.
        ''' </summary>
        Private ReadOnly mchk(2)() As CheckBox
        Private ReadOnly mrbn(2)() As RadioButton
        ''' <summary>エラーを出したボックス (直った時にエラーを消す)</summary>
        Private mtxtErr As TextBox

        Public Sub New()
            Text = " "
            ClientSize = New Size(880, 700)
            ControlBox = False
            ' Needed so mFrmプリント範囲_KeyDown sees function keys even while a text box has focus.
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
            CntHP.Dock = DockStyle.Top
            CntFP.Location = New Point(2, 598)
            Controls.Add(CntHP)
            Controls.Add(CntFP)

            For intItem As Integer = 1 To 15
                mlbl項目(intItem) = New Label With {.AutoSize = True, .Visible = False}
                mlblKara(intItem) = New Label With {.Text = "～", .AutoSize = True, .Visible = False}
                mtxtFrom(intItem) = New NnsTextBox.NnsTextBox
                mtxtTo(intItem) = New NnsTextBox.NnsTextBox
            Next
            ' The named boxes must replace the generic slots before the loop below, because that
            ' loop sets Tag, hides, hooks handlers and adds to Controls only for whatever the
            ' arrays hold at that point.
            mtxtFrom(C_店舗) = txt店舗From : mtxtTo(C_店舗) = txt店舗To
            mtxtFrom(C_年月) = txt年月From
            mtxtFrom(C_日付) = txt日付From : mtxtTo(C_日付) = txt日付To
            mtxtFrom(C_レジ) = txtレジFrom : mtxtTo(C_レジ) = txtレジTo
            For intItem As Integer = 1 To 15
                For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intItem), mtxtTo(intItem)}
                    txt.Tag = intItem
                    txt.Visible = False
                    ' The input check runs on LostFocus, while Enter only reports that focus
                    ' arrived.
                    AddHandler txt.Enter, AddressOf txt_Enter
                    AddHandler txt.LostFocus, AddressOf txt_LostFocus
                    AddHandler txt.TextChanged, AddressOf txt_TextChanged
                    AddHandler txt.KeyPress, AddressOf txt_KeyPress
                    Controls.Add(txt)
                Next
                Controls.Add(mlbl項目(intItem))
                Controls.Add(mlblKara(intItem))
            Next

            For intGroup As Integer = 1 To 2
                mgbxChk(intGroup) = New GroupBox With {.Visible = False}
                mgbxRbn(intGroup) = New GroupBox With {.Visible = False}
                mchk(intGroup) = New CheckBox(6) {}
                mrbn(intGroup) = New RadioButton(6) {}
                For intEntry As Integer = 1 To 6
                    ' Tag holds the entry number used by the change events. Each button is a child
                    ' of its group box, which is how the change handlers tell group 1 from group
                    ' 2.
                    mchk(intGroup)(intEntry) = New CheckBox With {.Tag = intEntry, .AutoSize = True}
                    mrbn(intGroup)(intEntry) = New RadioButton With {.Tag = intEntry, .AutoSize = True}
                    mgbxChk(intGroup).Controls.Add(mchk(intGroup)(intEntry))
                    mgbxRbn(intGroup).Controls.Add(mrbn(intGroup)(intEntry))
                    AddHandler mchk(intGroup)(intEntry).CheckedChanged, AddressOf chk_CheckedChanged
                    AddHandler mrbn(intGroup)(intEntry).CheckedChanged, AddressOf rbn_CheckedChanged
                Next
                Controls.Add(mgbxChk(intGroup))
                Controls.Add(mgbxRbn(intGroup))
            Next
            chk1_1 = mchk(1)(1) : chk1_2 = mchk(1)(2) : chk1_3 = mchk(1)(3) : chk1_4 = mchk(1)(4) : chk1_5 = mchk(1)(5) : chk1_6 = mchk(1)(6)
            chk2_1 = mchk(2)(1) : chk2_2 = mchk(2)(2) : chk2_3 = mchk(2)(3) : chk2_4 = mchk(2)(4) : chk2_5 = mchk(2)(5) : chk2_6 = mchk(2)(6)
            rbn1_1 = mrbn(1)(1) : rbn1_2 = mrbn(1)(2) : rbn1_3 = mrbn(1)(3) : rbn1_4 = mrbn(1)(4) : rbn1_5 = mrbn(1)(5) : rbn1_6 = mrbn(1)(6)
            rbn2_1 = mrbn(2)(1) : rbn2_2 = mrbn(2)(2) : rbn2_3 = mrbn(2)(3) : rbn2_4 = mrbn(2)(4) : rbn2_5 = mrbn(2)(5) : rbn2_6 = mrbn(2)(6)
        End Sub

        ''' <summary>
        ''' 画面定義どおりに並べ、初期値を入れる
        ''' </summary>
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' The system date is formatted as eight digits, padded with leading zeros. The 年月 and
            ' 日付 defaults slice it into four, two and two digits joined by slashes.
            Dim strSysdate As String = Format(gobjCommDB.mintSYSDATE, "00000000")
            Dim int処理店舗 As Integer = gobjCommDB.Xml初期設定.Xml処理店舗
            glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者))

            For intItem As Integer = 1 To 15
                Dim udt As 項目 = gudt項目Data(intItem)
                ' Only mintFlag 1 shows the item; any other value still builds it but keeps it
                ' hidden.
                Dim blnShow As Boolean = (udt.mintFlag = 1)
                mlbl項目(intItem).Text = Trim(udt.mstrName)
                mlbl項目(intItem).Location = New Point(udt.mintPosX, udt.mintPosY + 3)
                mlbl項目(intItem).Visible = blnShow

                ' Width is intLength*9+12 px. mintNnsMaxByte 5 gives 57 px, the fixed 7 for 年月
                ' gives 75 and the fixed 10 for 日付 gives 102, while Max keeps a zero or negative
                ' definition at 21 px.
                Dim intLength As Integer = Math.Max(udt.mintNnsMaxByte, 1)
                Select Case intItem
                    Case C_年月
                        intLength = 7
                        ' Setting Text here already raises Frmプリント範囲_Txtchg through the handlers
                        ' hooked in the constructor, before Frmプリント範囲_Disp_New_Go.
                        mtxtFrom(intItem).Text = strSysdate.Substring(0, 4) & "/" & strSysdate.Substring(4, 2)
                        mtxtTo(intItem).Text = mtxtFrom(intItem).Text
                    Case C_日付
                        intLength = 10
                        mtxtFrom(intItem).Text = strSysdate.Substring(0, 4) & "/" & strSysdate.Substring(4, 2) & "/" & strSysdate.Substring(6, 2)
                        mtxtTo(intItem).Text = mtxtFrom(intItem).Text
                    Case Else
                        ' Other items start with the defined bounds as text, e.g. bounds 1 and 999
                        ' show "1" and "999".
                        mtxtFrom(intItem).Text = CStr(udt.mlngInitFrom)
                        mtxtTo(intItem).Text = CStr(udt.mlngInitTo)
                End Select
                For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intItem), mtxtTo(intItem)}
                    txt.Width = intLength * 9 + 12
                Next
                ' One row: caption at mintPosX, From box 130 px to the right, "～" 4 px after the
                ' From box, To box 24 px after it. With mintPosX 20 and width 57, From spans 150
                ' to 207, "～" sits at 211 and To starts at 231. Caption and "～" are lowered 3 px.
                mtxtFrom(intItem).Location = New Point(udt.mintPosX + 130, udt.mintPosY)
                mtxtFrom(intItem).Visible = blnShow
                mlblKara(intItem).Location = New Point(mtxtFrom(intItem).Right + 4, udt.mintPosY + 3)
                mtxtTo(intItem).Location = New Point(mtxtFrom(intItem).Right + 24, udt.mintPosY)
                ' To box and "～" appear only for shown items with mintToTxtFlag 1; sub日付To表示 later
                ' overrides this for 日付.
                mtxtTo(intItem).Visible = blnShow And udt.mintToTxtFlag = 1
                mlblKara(intItem).Visible = blnShow And udt.mintToTxtFlag = 1
            Next

            ' 処理店舗が決まっている時は、その店舗だけ
            If int処理店舗 <> 99999 Then
                txt店舗From.Text = CStr(int処理店舗)
                txt店舗To.Text = CStr(int処理店舗)
                ' Disabled boxes cannot take focus, so the fixed store range is not edited or
                ' checked by txt_LostFocus.
                txt店舗From.Enabled = False
                txt店舗To.Enabled = False
            End If

            ' Setting Checked during layout raises the change events, so listeners already see Chk
            ' and Rbn changes during Load.
            For intGroup As Integer = 1 To 2
                sub選択配置(mgbxChk(intGroup), mchk(intGroup), gudtチェックボックス項目Data(intGroup))
                sub選択配置(mgbxRbn(intGroup), mrbn(intGroup), gudtラジオボックス項目Data(intGroup))
            Next
            ' Must run after the radio layout because it reads rbn2_6.Checked.
            sub日付To表示()

            ' Raised last, after all layout and defaults, so listeners can read and adjust any
            ' box.
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>
        ''' Both the check box and radio button arrays pass as ButtonBase(). The local arrays get a
        ''' dummy index 0 so entry n reads field n.
        ''' </summary>
        Private Sub sub選択配置(ByVal gbx As GroupBox, ByVal btn() As ButtonBase, ByVal udt As チェックボックス項目)
            With udt
                Dim blnFlag() As Boolean = {False, .mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
                Dim intX() As Integer = {0, .mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
                Dim intY() As Integer = {0, .mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
                Dim strNm() As String = {"", .mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}
                Dim blnChk() As Boolean = {False, .mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}

                gbx.Text = Trim(.mstrGbxNm)
                gbx.Bounds = New Rectangle(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
                ' A hidden group hides all its buttons; a shown group still hides entries whose
                ' flag is False.
                gbx.Visible = (.mintFlag = 1)
                For intEntry As Integer = 1 To 6
                    btn(intEntry).Text = Trim(strNm(intEntry))
                    btn(intEntry).Location = New Point(intX(intEntry), intY(intEntry))
                    btn(intEntry).Visible = blnFlag(intEntry)
                    If TypeOf btn(intEntry) Is CheckBox Then
                        CType(btn(intEntry), CheckBox).Checked = blnChk(intEntry)
                    Else
                        ' Radio buttons in one group box exclude each other, so if the definition
                        ' marks several as checked, the highest-numbered one stays checked.
                        CType(btn(intEntry), RadioButton).Checked = blnChk(intEntry)
                    End If
                Next
            End With
        End Sub

        ''' <summary>
        ''' 日付のToボックスは、定義にある時と期間指定 (rbn2_6) の時に使う
        ''' </summary>
        Private Sub sub日付To表示()
            ' With the item shown and mintToTxtFlag 0, the To box appears only while rbn2_6 is
            ' selected. With the item hidden, it never appears.
            Dim blnShow As Boolean = gudt項目Data(C_日付).mintFlag = 1 And (rbn2_6.Checked Or gudt項目Data(C_日付).mintToTxtFlag = 1)
            txt日付To.Visible = blnShow
            mlblKara(C_日付).Visible = blnShow
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            ' F1 to F12 map to 1 to 12 because their Keys values are consecutive, and Shift adds
            ' 12, so Shift+F3 gives 15. Handled keeps the key from reaching the focused control.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            ' Keys whose flag is False are dropped here. For the employee key the dialog runs
            ' first, so listeners of Frmプリント範囲_Out already see the new glngIni担当者.
            If Fkey(e) Then
                If e = C_F担当 Then
                    sub担当者入力()
                End If
                RaiseEvent Frmプリント範囲_Out(e)
            End If
        End Sub

        ''' <summary>
        ''' 担当者 (シフト F1): 画面定義の担当者の桁数までの数字を入れた時だけ担当者を替え、ヘッダーに出す
        ''' (取消、Esc、空は元のまま)
        ''' </summary>
        Private Sub sub担当者入力()
            ' The default text is the current code padded to 5 digits. InputBox returns "" on
            ' cancel, which fails the pattern below and keeps the old code.
            Dim str担当者 As String = InputBox("担当者コードを入力してください。", Trim(gudt項目Data(C_担当者).mstrNoteContents), Format(glngIni担当者, "00000"))
            ' Only digits are accepted, 1 up to mintNnsMaxByte of them. With 5, "42" passes and
            ' becomes 42, shown as "00042" in header slot 8, while "123456" and "4a" are rejected.
            If System.Text.RegularExpressions.Regex.IsMatch(str担当者, "^[0-9]{1," & gudt項目Data(C_担当者).mintNnsMaxByte & "}$") Then
                glngIni担当者 = CLng(str担当者)
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            End If
        End Sub

        ''' <summary>
        ''' Fkey() をキーパネルへ反映する
        ''' </summary>
        Public Sub subFkey_Function()
            ' All 24 flags are copied before a single redraw through cntsubFP_Disp(1).
            For intKey As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intKey) = Fkey(intKey)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        ''' <summary>
        ''' 店舗マスタの店舗名称 (無い時は "")
        ''' </summary>
        Public Function fncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT NM FROM TENPO WHERE KAISYA = :KAISYA AND TENPO = :TENPO"
            ' Parameters are added in the same order as the placeholders. ODP.NET binds by
            ' position unless BindByName is set, so this order must match the SQL.
            For Each objParam As Object() In {New Object() {"KAISYA", gobjCommDB.Xml初期設定.Xml会社}, New Object() {"TENPO", intTenpo}}
                Dim p As Common.DbParameter = cmd.CreateParameter()
                p.ParameterName = CStr(objParam(0))
                p.Value = objParam(1)
                cmd.Parameters.Add(p)
            Next
            ' ExecuteScalar gives Nothing when no row matches and DBNull when NM is null; both
            ' become "".
            Dim objNM As Object = cmd.ExecuteScalar()
            If objNM Is Nothing OrElse IsDBNull(objNM) Then
                Return ""
            End If
            Return CStr(objNM)
        End Function

        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag is the item number set in the constructor.
            RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
        End Sub

        ''' <summary>
        ''' Raised for every key, before the character is in Text.
        ''' </summary>
        Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
        End Sub

        ''' <summary>
        ''' ボックスを離れた時の入力チェック: 範囲外か日付でない時はエラーにして項目のメモを出す
        ''' </summary>
        Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            Dim intItem As Integer = CInt(txt.Tag)

            ' Focus moving onto the key panel sets mblnChk_Cancel. This handler does not reset it,
            ' so checks stay skipped for later boxes until a caller clears it.
            If ActiveControl Is CntFP Then
                mblnChk_Cancel = True
            End If
            If Not mblnChk_Cancel Then
                ' Only the box that raised the error can clear it. If a different box passes, the
                ' message stays. If another box fails, mtxtErr moves to it, and fixing the first
                ' box no longer clears the message.
                If fnc入力Check(intItem, txt) Then
                    If mtxtErr Is txt Then
                        mtxtErr = Nothing
                        mblnERR_On = False
                        CntFP.mcntFPstrMsg = ""
                        CntFP.cntsubFP_Disp(5)
                    End If
                Else
                    mtxtErr = txt
                    mblnERR_On = True
                    CntFP.mcntFPstrMsg = Trim(gudt項目Data(intItem).mstrMemo1)
                    CntFP.cntsubFP_Disp(5)
                End If
            End If
            ' Raised on every focus loss, checked or not, and after fnc入力Check may have rewritten
            ' the text.
            RaiseEvent Frmプリント範囲_Lost(intItem)
        End Sub

        Private Function fnc入力Check(ByVal intItem As Integer, ByVal txt As TextBox) As Boolean
            Dim dtm As Date
            Dim lngValue As Long
            Select Case intItem
                Case C_日付
                    ' Accepts slashes with or without leading zeros, or eight plain digits.
                    ' Impossible calendar days fail. On success the text is rewritten in
                    ' zero-padded slash form, so later readers see one format. InvariantCulture
                    ' makes "/" a literal slash whatever the user's date separator.
                    If Not Date.TryParseExact(Trim(txt.Text), {"yyyy/MM/dd", "yyyy/M/d", "yyyyMMdd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtm) Then
                        Return False
                    End If
                    txt.Text = dtm.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
                Case C_年月
                    ' Same as above for year and month. The parsed day is discarded when the text
                    ' is rewritten.
                    If Not Date.TryParseExact(Trim(txt.Text), {"yyyy/MM", "yyyy/M", "yyyyMM"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dtm) Then
                        Return False
                    End If
                    txt.Text = dtm.ToString("yyyy/MM", CultureInfo.InvariantCulture)
                Case Else
                    ' Empty or non-integer text fails. Bounds are inclusive: with 1 and 999, "0"
                    ' and "1000" fail and "999" passes. Numeric text is not rewritten.
                    If Not Long.TryParse(Trim(txt.Text), lngValue) Then
                        Return False
                    End If
                    Return lngValue >= gudt項目Data(intItem).mlngInitFrom And lngValue <= gudt項目Data(intItem).mlngInitTo
            End Select
            Return True
        End Function

        Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim chk As CheckBox = CType(sender, CheckBox)
            ' Any check box not in group box 1 is reported as group 2.
            If chk.Parent Is mgbxChk(1) Then
                RaiseEvent Frmプリント範囲_Chk1Chg(CInt(chk.Tag))
            Else
                RaiseEvent Frmプリント範囲_Chk2chg(CInt(chk.Tag))
            End If
        End Sub

        Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim rbn As RadioButton = CType(sender, RadioButton)
            ' Changing the selection fires this twice, once for the button being cleared and once
            ' for the new one. Only the newly checked button raises an event.
            If Not rbn.Checked Then Exit Sub
            If rbn.Parent Is mgbxRbn(1) Then
                RaiseEvent Frmプリント範囲_Rbn1Chg(CInt(rbn.Tag))
            Else
                RaiseEvent Frmプリント範囲_Rbn2Chg(CInt(rbn.Tag))
                ' Only group 2 affects the date To box, since rbn2_6 belongs to it.
                sub日付To表示()
            End If
        End Sub
    End Class

End Namespace
