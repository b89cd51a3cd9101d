Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section

''' <summary>
''' 会計売上詳細表: gdtbMain の１行 (レジ、店舗合計、全店合計) を１頁に、ＣＳＶと同じ数字を
''' 帳票ヘッダー項目 (A-D) の見出しと名称マスタの名称の下に４列で並べる。
''' Run(True) の時は頁に「n / 総頁」を出す。
''' </summary>
Public Class RptH2162KC_Out
    Inherits SectionReport

    ''' <summary>
    ''' Page width and height; the width is larger, so every page is landscape.
    ''' </summary>
    Private Const C_頁幅 As Single = 842
    Private Const C_頁高 As Single = 595
    ''' <summary>
    ''' Each sub行 call moves the cursor down by this height.
    ''' </summary>
    Private Const C_行高 As Single = 9
    ''' <summary>
    ''' sub列 places columns 202 apart (195 plus a gap of 7), at x = 20, 222, 424 and 626, so the
    ''' last column ends at 821, inside the page width.
    ''' </summary>
    Private Const C_列幅 As Single = 195
    Private Const C_上端 As Single = 78

    ''' <summary>
    ''' Current page and drawing cursor shared by all the helpers. Each helper draws on mpage at
    ''' (msngX, msngY) and moves msngY down, so blocks print in call order and must follow a sub列
    ''' call.
    ''' </summary>
    Private mpage As Page
    Private msngX As Single
    Private msngY As Single

    ''' <summary>
    ''' Adds one page per gdtbMain row, laid out in four columns; column 2 holds the cash-on-hand
    ''' block followed by deposits and withdrawals. msngY is never compared with C_頁高, so a long
    ''' column is not carried over to another page.
    ''' </summary>
    Protected Overrides Sub LayoutReport(ByVal blnTotalPage As Boolean)
        For Each row As DataRow In gdtbMain.Rows
            mpage = New Page(C_頁幅, C_頁高)
            Document.Pages.Add(mpage)
            sub頁ヘッダー(row)
            sub列(0)
            sub純売上(row)
            sub消費税計算(row)
            sub列(1)
            subテンダー(row)
            sub列(2)
            sub在高(row)
            ' Headers 20 and 25 select header-block-2 names 20 to 24 for deposits and 25 to 29 for
            ' withdrawals; each array must hold ten names.
            sub入出金(row, "NYK_", 20, gudt帳票ヘッダー項目Data(C_ヘッダー2), {gstrNyk_1_Nm, gstrNyk_2_Nm, gstrNyk_3_Nm, gstrNyk_4_Nm, gstrNyk_5_Nm, gstrNyk_6_Nm, gstrNyk_7_Nm, gstrNyk_8_Nm, gstrNyk_9_Nm, gstrNyk_10_Nm})
            sub入出金(row, "SYK_", 25, gudt帳票ヘッダー項目Data(C_ヘッダー2), {gstrSyk_1_Nm, gstrSyk_2_Nm, gstrSyk_3_Nm, gstrSyk_4_Nm, gstrSyk_5_Nm, gstrSyk_6_Nm, gstrSyk_7_Nm, gstrSyk_8_Nm, gstrSyk_9_Nm, gstrSyk_10_Nm})
            sub列(3)
            sub生産性(row)
            subポイント(row)
            sub取消中止(row)
            sub免税(row)
        Next
        ' Numbers are added only after all pages exist, so Pages.Count is the final total. With
        ' three rows and blnTotalPage the pages read "1 / 3", "2 / 3" and "3 / 3"; otherwise they
        ' read just "1", "2", "3", right-aligned to end 20 from the right edge.
        For intPage As Integer = 0 To Document.Pages.Count - 1
            Dim strPage As String = CStr(intPage + 1)
            If blnTotalPage Then strPage = strPage & " / " & Document.Pages.Count
            Document.Pages(intPage).AddText(C_頁幅 - 120, 20, 100, strPage, 8, StringAlignment.Far)
        Next
    End Sub

    ''' <summary>
    ''' TENPO 99999 is the all-store row, labelled 店舗合計 and 全店合計. REGNO 9999 is a store total,
    ''' showing the store code and name with レジ as 店舗合計. Otherwise store 12, register 3 show as
    ''' "00012 " plus the store name and "0003 " plus the register name.
    ''' </summary>
    Private Sub sub頁ヘッダー(ByVal row As DataRow)
        Dim intTenpo As Integer = CInt(row("TENPO"))
        Dim intRegno As Integer = CInt(row("REGNO"))
        Dim strTenpo As String = "店舗合計"
        Dim strRegno As String = "全店合計"
        If intTenpo <> 99999 Then
            strTenpo = Format(intTenpo, "00000") & " " & gFrmプリント範囲.fncTenpo_Nm_Get(intTenpo)
            strRegno = "店舗合計"
            If intRegno <> 9999 Then
                gobjRegmf.mudtREGMF = New RegisterMaster.RegisterMasterRecord.Data(0) {}
                gobjRegmf.mudtREGMF(0).mintKAISYA = gintIni会社
                gobjRegmf.mudtREGMF(0).mintTENPO = intTenpo
                gobjRegmf.mudtREGMF(0).mintCD = intRegno
                strRegno = Format(intRegno, "0000") & " "
                ' When no name is found, the label keeps only the four-digit number and a trailing
                ' space.
                If gobjRegmf.fncレジ集配信_get() Then strRegno = strRegno & gobjRegmf.mudtREGMF(0).mstrNM
            End If
        End If
        mpage.AddText(20, 14, C_頁幅 - 40, gHeaderTitle, 14, StringAlignment.Center)
        mpage.AddText(20, 40, 300, "期間 : " & fnc日付(glngSearchFromS_date) & " ～ " & fnc日付(glngSearchToS_date), 9)
        mpage.AddText(330, 40, 250, "店舗 : " & strTenpo, 9)
        mpage.AddText(590, 40, 230, "レジ : " & strRegno, 9)
        mpage.AddLine(20, 56, C_頁幅 - 20, 56)
    End Sub

    ''' <summary>
    ''' The custom numeric format zero-pads to eight digits and inserts slashes after the fourth and
    ''' sixth, so 12345678 gives "1234/56/78".
    ''' </summary>
    Private Function fnc日付(ByVal lngDate As Long) As String
        Return Format(lngDate, "0000/00/00")
    End Function

    Private Sub sub列(ByVal intCol As Integer)
        ' Example: column 3 gives x = 20 + 3 × 202 = 626, and y = 78 − 18 = 60, just below the
        ' header rule at 56.
        msngX = 20 + intCol * (C_列幅 + 7)
        msngY = C_上端 - C_行高 * 2
    End Sub

    ''' <summary>
    ''' 見出し行 (罫線入りの表題) と列名
    ''' </summary>
    Private Sub sub見出し(ByVal strTitle As String, ByVal str項目 As String, ByVal str回数 As String, ByVal str金額 As String)
        ' Leaves a half-row gap, centres the title across the column, then, only when column names
        ' are given, prints them as a row with a rule under it.
        msngY += C_行高 / 2
        mpage.AddText(msngX, msngY, C_列幅, Trim(strTitle), 8, StringAlignment.Center)
        msngY += C_行高
        If str項目 IsNot Nothing Then
            sub行(str項目, str回数, str金額)
            ' sub行 has already moved msngY down, so the rule sits under the column-name row.
            mpage.AddLine(msngX, msngY, msngX + C_列幅, msngY)
        End If
    End Sub

    Private Sub sub行(ByVal str名称 As String, ByVal str回数 As String, ByVal str金額 As String)
        ' Name in a 100-wide cell, count right-aligned in the next 35, amount right-aligned in the
        ' last 60. A Nothing count or amount leaves that cell blank, but the row still advances.
        mpage.AddText(msngX, msngY, 100, Trim(str名称), 7)
        If str回数 IsNot Nothing Then mpage.AddText(msngX + 100, msngY, 35, Trim(str回数), 7, StringAlignment.Far)
        If str金額 IsNot Nothing Then mpage.AddText(msngX + 135, msngY, C_列幅 - 135, Trim(str金額), 7, StringAlignment.Far)
        msngY += C_行高
    End Sub

    Private Function fnc数(ByVal row As DataRow, ByVal strColumn As String) As String
        ' A DBNull value makes CDec throw, so every column read through this method must hold a
        ' number.
        Return fnc数(CDec(row(strColumn)))
    End Function

    Private Function fnc数(ByVal decValue As Decimal) As String
        ' Thousands separators and no decimals; 1234567.6 gives "1,234,568" and −1500 gives
        ' "-1,500".
        Return Format(decValue, "#,##0")
    End Function

    Private Sub sub純売上(ByVal row As DataRow)
        Dim udtA As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー1)
        sub見出し(udtA.mstrHeaderNm1, udtA.mstrHeaderNm2, udtA.mstrHeaderNm3, udtA.mstrHeaderNm4)
        sub行(udtA.mstrHeaderNm5, fnc数(row, "URI_TOTAL_URI_KAI"), fnc数(row, "URI_TOTAL_URI_KIN"))
        sub行(udtA.mstrHeaderNm6, fnc数(row, "URI_HENPIN_KAI"), fnc数(row, "URI_HENPIN_KIN"))
        Dim strNebik() As String = {gstrUri_Nebik_1_Nm, gstrUri_Nebik_2_Nm, gstrUri_Nebik_3_Nm, gstrUri_Nebik_4_Nm, gstrUri_Nebik_S_Nm, gstrUri_Nebik_7_Nm, gstrUri_Nebik_8_Nm, gstrUri_Nebik_9_Nm}
        Dim strSnebik() As String = {gstrUri_Snebik_1_Nm, gstrUri_Snebik_2_Nm, gstrUri_Snebik_3_Nm, gstrUri_Snebik_4_Nm, gstrUri_Snebik_S_Nm, gstrUri_SNebik_7_Nm, gstrUri_SNebik_8_Nm, gstrUri_SNebik_9_Nm}
        ' Builds column names such as URI_NEBIK_S_KAI. Both name arrays must stay in the same
        ' order as these slots.
        Dim strSlot() As String = {"1", "2", "3", "4", "S", "7", "8", "9"}
        For i As Integer = 0 To 7
            sub行(strNebik(i), fnc数(row, "URI_NEBIK_" & strSlot(i) & "_KAI"), fnc数(row, "URI_NEBIK_" & strSlot(i) & "_KIN"))
        Next
        For i As Integer = 0 To 7
            sub行(strSnebik(i), fnc数(row, "URI_SNEBIK_" & strSlot(i) & "_KAI"), fnc数(row, "URI_SNEBIK_" & strSlot(i) & "_KIN"))
        Next
        ' Sum of total sales and returns; for example, 10000 and −500 print as 9,500.
        sub行(udtA.mstrHeaderNm7, Nothing, fnc数(CDec(row("URI_TOTAL_URI_KIN")) + CDec(row("URI_HENPIN_KIN"))))
        sub行(udtA.mstrHeaderNm9, Nothing, fnc数(row, "URI_VAT_KIN"))
        ' MultipleTax is read from the system master in pfcDBOpen. Only the value 1 adds the
        ' per-rate lines, labelled with the row's TAXRATE1 and TAXRATE2.
        If gobjCommDB.MultipleTax = 1 Then
            sub行(udtA.mstrHeaderNm9 & " " & CStr(row("TAXRATE1")) & "%", Nothing, fnc数(row, "VAT_T_TAXABLE_TAX1"))
            sub行(udtA.mstrHeaderNm9 & " " & CStr(row("TAXRATE2")) & "%", Nothing, fnc数(row, "VAT_T_TAXABLE_TAX2"))
        End If
    End Sub

    Private Sub sub消費税計算(ByVal row As DataRow)
        Dim udtA As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー1)
        Dim udtB As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー2)
        sub見出し(udtA.mstrHeaderNm26, udtA.mstrHeaderNm27, Nothing, Nothing)
        ' Taxable block first, then one block per rate when there are several rates, then the
        ' non-taxable block, and finally taxable plus non-taxable sales.
        sub税行(udtB.mstrHeaderNm1, row("VAT_T_TAXABLE_URI"), row("VAT_T_TAXABLE_TAX"), row("VAT_T_TAXABLE_URIS"))
        If gobjCommDB.MultipleTax = 1 Then
            For Each strRate As String In {"1", "2"}
                sub税行(udtB.mstrHeaderNm1 & " " & CStr(row("TAXRATE" & strRate)) & "%", row("VAT_T_TAXABLE_URI" & strRate), row("VAT_T_TAXABLE_TAX" & strRate), row("VAT_T_TAXABLE_URIS" & strRate))
            Next
        End If
        sub税行(udtB.mstrHeaderNm2, row("VAT_N_TAXABLE_URI"), row("VAT_N_TAXABLE_TAX"), row("VAT_N_TAXABLE_URIS"))
        sub行(udtB.mstrHeaderNm3, Nothing, fnc数(CDec(row("VAT_T_TAXABLE_URI")) + CDec(row("VAT_N_TAXABLE_URI"))))
    End Sub

    ''' <summary>
    ''' 税抜売上・税金額・税込額の３行
    ''' </summary>
    Private Sub sub税行(ByVal str名称 As String, ByVal objUri As Object, ByVal objTax As Object, ByVal objUris As Object)
        ' Takes raw row values as Object so callers can pass row(...) directly. Prints a label
        ' line, then three indented amount lines whose captions come from header block 1 items 28
        ' to 30.
        Dim udtA As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー1)
        sub行(str名称, Nothing, Nothing)
        sub行("  " & Trim(udtA.mstrHeaderNm28), Nothing, fnc数(CDec(objUri)))
        sub行("  " & Trim(udtA.mstrHeaderNm29), Nothing, fnc数(CDec(objTax)))
        sub行("  " & Trim(udtA.mstrHeaderNm30), Nothing, fnc数(CDec(objUris)))
    End Sub

    Private Sub subテンダー(ByVal row As DataRow)
        Dim udtA As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー1)
        Dim strTen() As String = {gstrTen_1_Nm, gstrTen_2_Nm, gstrTen_3_Nm, gstrTen_4_Nm, gstrTen_5_Nm, gstrTen_6_Nm, gstrTen_7_Nm, gstrTen_8_Nm, gstrTen_9_Nm, gstrTen_10_Nm,
                                  gstrTen_11_Nm, gstrTen_12_Nm, gstrTen_13_Nm, gstrTen_14_Nm, gstrTen_15_Nm, gstrTen_16_Nm, gstrTen_17_Nm, gstrTen_18_Nm, gstrTen_19_Nm, gstrTen_20_Nm}
        Dim strTenA() As String = {gstrTenA_1_Nm, gstrTenA_2_Nm, gstrTenA_3_Nm, gstrTenA_4_Nm, gstrTenA_5_Nm, gstrTenA_6_Nm, gstrTenA_7_Nm, gstrTenA_8_Nm, gstrTenA_9_Nm, gstrTenA_10_Nm,
                                   gstrTenA_11_Nm, gstrTenA_12_Nm, gstrTenA_13_Nm, gstrTenA_14_Nm, gstrTenA_15_Nm, gstrTenA_16_Nm, gstrTenA_17_Nm, gstrTenA_18_Nm, gstrTenA_19_Nm, gstrTenA_20_Nm}
        Dim decKIN As Decimal = 0
        sub見出し(udtA.mstrHeaderNm11, udtA.mstrHeaderNm12, udtA.mstrHeaderNm13, udtA.mstrHeaderNm14)
        ' The tender total is summed here from the 20 KIN columns rather than read from a column.
        For i As Integer = 1 To 20
            sub行(strTen(i - 1), fnc数(row, "TEN_" & i & "_KAI"), fnc数(row, "TEN_" & i & "_KIN"))
            decKIN += CDec(row("TEN_" & i & "_KIN"))
        Next
        sub行(udtA.mstrHeaderNm15, Nothing, fnc数(decKIN))

        decKIN = 0
        sub見出し(udtA.mstrHeaderNm20, udtA.mstrHeaderNm21, udtA.mstrHeaderNm22, udtA.mstrHeaderNm23)
        For i As Integer = 1 To 20
            sub行(strTenA(i - 1), fnc数(row, "TENA_" & i & "_KAI"), fnc数(row, "TENA_" & i & "_KIN"))
            decKIN += CDec(row("TENA_" & i & "_KIN"))
        Next
        ' The adjustment amount prints above the total but is not added into decKIN.
        sub行(gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm30, Nothing, fnc数(row, "TENA_CYOSEI_KIN"))
        sub行(udtA.mstrHeaderNm24, Nothing, fnc数(decKIN))
    End Sub

    ''' <summary>
    ''' Adds slots 1 to 11, meaning the ten named slots plus その他. For example, NYK_ with _KIN sums
    ''' NYK_1_KIN through NYK_11_KIN.
    ''' </summary>
    Private Function fnc入出金計(ByVal row As DataRow, ByVal strPrefix As String, ByVal strSuffix As String) As Decimal
        Dim decSum As Decimal = 0
        For i As Integer = 1 To 11
            decSum += CDec(row(strPrefix & i & strSuffix))
        Next
        Return decSum
    End Function

    Private Sub sub在高(ByVal row As DataRow)
        Dim udtA As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー1)
        Dim udtB As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー2)
        Dim udtC As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー3)
        sub見出し(udtA.mstrHeaderNm16, Nothing, Nothing, Nothing)
        sub行(udtB.mstrHeaderNm15, fnc数(row, "ZAI_S_KAI"), Nothing)
        sub行(udtA.mstrHeaderNm18, Nothing, fnc数(row, "ZAI_J_KIN"))
        sub行(udtA.mstrHeaderNm19, Nothing, fnc数(row, "ZAI_291_KIN"))
        ' TENO_1_KIN plus ZAI_30_KIN plus every deposit and withdrawal amount (slots 1 to 11 of
        ' each).
        sub行(udtA.mstrHeaderNm17, Nothing, fnc数(CDec(row("TENO_1_KIN")) + CDec(row("ZAI_30_KIN")) + fnc入出金計(row, "NYK_", "_KIN") + fnc入出金計(row, "SYK_", "_KIN")))
        sub行(udtB.mstrHeaderNm19, Nothing, fnc数(row, "ZAI_30_KIN"))
        sub行(udtC.mstrHeaderNm19, Nothing, fnc数(row, "MAEUKE_KIN"))
        ' ZAI_K_KIN goes in the count cell and ZAI_KF_KIN in the amount cell.
        sub行(udtB.mstrHeaderNm14, fnc数(row, "ZAI_K_KIN"), fnc数(row, "ZAI_KF_KIN"))
    End Sub

    Private Sub sub入出金(ByVal row As DataRow, ByVal strPrefix As String, ByVal intHeader As Integer, ByVal udtB As 帳票ヘッダー項目, ByVal str名称() As String)
        Dim strHeader() As String = {udtB.mstrHeaderNm20, udtB.mstrHeaderNm21, udtB.mstrHeaderNm22, udtB.mstrHeaderNm23, udtB.mstrHeaderNm24,
                                     udtB.mstrHeaderNm25, udtB.mstrHeaderNm26, udtB.mstrHeaderNm27, udtB.mstrHeaderNm28, udtB.mstrHeaderNm29}
        ' intHeader 20 selects indexes 0 to 4 (names 20 to 24) and 25 selects 5 to 9 (names 25 to
        ' 29): a title, three column names, then the total label.
        Dim intTop As Integer = intHeader - 20
        sub見出し(strHeader(intTop), strHeader(intTop + 1), strHeader(intTop + 2), strHeader(intTop + 3))
        For i As Integer = 1 To 10
            sub行(str名称(i - 1), fnc数(row, strPrefix & i & "_KAI"), fnc数(row, strPrefix & i & "_KIN"))
        Next
        sub行("その他", fnc数(row, strPrefix & "11_KAI"), fnc数(row, strPrefix & "11_KIN"))
        ' Uses the same 11-slot sums as the rows above, so the total matches them including その他.
        sub行(strHeader(intTop + 4), fnc数(fnc入出金計(row, strPrefix, "_KAI")), fnc数(fnc入出金計(row, strPrefix, "_KIN")))
    End Sub

    Private Sub sub生産性(ByVal row As DataRow)
        Dim udtB As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー2)
        ' Same sales figure as the last line of the consumption-tax block.
        Dim decUri As Decimal = CDec(row("VAT_T_TAXABLE_URI")) + CDec(row("VAT_N_TAXABLE_URI"))
        Dim decKyaku As Decimal = CDec(row("PDC_KYAKU"))
        Dim decKosu As Decimal = CDec(row("PDC_KOSU"))
        sub見出し(udtB.mstrHeaderNm4, Nothing, Nothing, Nothing)
        sub行(udtB.mstrHeaderNm5, Nothing, fnc数(decUri))
        sub行(udtB.mstrHeaderNm6, Nothing, fnc数(decKosu))
        sub行(udtB.mstrHeaderNm7, Nothing, fnc数(decKyaku))
        ' Fix truncates, so 10000 over 3 customers prints 3,333. A zero on either side prints 0
        ' instead of dividing.
        sub行(udtB.mstrHeaderNm8, Nothing, fnc数(If(decUri = 0 Or decKyaku = 0, 0D, Fix(decUri / decKyaku))))
        sub行(udtB.mstrHeaderNm9, Nothing, fnc数(If(decUri = 0 Or decKosu = 0, 0D, Fix(decUri / decKosu))))
    End Sub

    Private Sub subポイント(ByVal row As DataRow)
        Dim udtB As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー2)
        Dim udtD As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー4)
        Dim decUse As Decimal = 0
        ' gintPoint_Tender selects which second-block tender counts as points used; 4 reads
        ' TENA_4_KIN, and any value outside 1 to 10 shows 0.
        If gintPoint_Tender >= 1 And gintPoint_Tender <= 10 Then decUse = CDec(row("TENA_" & gintPoint_Tender & "_KIN"))
        sub見出し(udtB.mstrHeaderNm10, Nothing, Nothing, Nothing)
        sub行(udtD.mstrHeaderNm5, Nothing, Nothing)
        sub行("  " & Trim(udtD.mstrHeaderNm7), Nothing, fnc数(row, "PNT_KURI"))
        sub行("  " & Trim(udtD.mstrHeaderNm8), Nothing, fnc数(row, "PNT_ADD"))
        sub行("  " & Trim(udtD.mstrHeaderNm9), Nothing, fnc数(row, "PNT_ADJUSTMENT"))
        sub行("  " & Trim(udtD.mstrHeaderNm10), Nothing, fnc数(row, "PNT_RETURN"))
        sub行("  " & Trim(udtD.mstrHeaderNm12), Nothing, fnc数(row, "PNT_ZAN"))
        sub行(udtD.mstrHeaderNm6, Nothing, Nothing)
        sub行("  " & Trim(udtD.mstrHeaderNm7), Nothing, fnc数(row, "PNK_KURI"))
        sub行("  " & Trim(udtD.mstrHeaderNm10), Nothing, fnc数(row, "PNK_ADD"))
        sub行("  " & Trim(udtD.mstrHeaderNm11), Nothing, fnc数(decUse))
        sub行("  " & Trim(udtD.mstrHeaderNm12), Nothing, fnc数(row, "PNK_ZAN"))
    End Sub

    Private Sub sub取消中止(ByVal row As DataRow)
        ' Printed only when the setting is 1; otherwise column 3 ends after the points block.
        If gintIni取消中止 <> 1 Then Exit Sub
        Dim udtD As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー4)
        sub見出し(udtD.mstrHeaderNm1 & "・" & udtD.mstrHeaderNm3, Nothing, Nothing, Nothing)
        sub行(udtD.mstrHeaderNm1, fnc数(row, "CANCEL1_KAI"), fnc数(row, "CANCEL1_KIN"))
        sub行(udtD.mstrHeaderNm2, fnc数(row, "CANCEL2_KAI"), fnc数(row, "CANCEL2_KIN"))
        sub行(udtD.mstrHeaderNm3, fnc数(row, "VOID1_KAI"), fnc数(row, "VOID1_KIN"))
        sub行(udtD.mstrHeaderNm4, fnc数(row, "VOID2_KAI"), fnc数(row, "VOID2_KIN"))
    End Sub

    Private Sub sub免税(ByVal row As DataRow)
        ' Printed only when gintTaxFree is 1, as the last block of column 3.
        If gintTaxFree <> 1 Then Exit Sub
        Dim udtC As 帳票ヘッダー項目 = gudt帳票ヘッダー項目Data(C_ヘッダー3)
        sub見出し(Trim(udtC.mstrHeaderNm13) & " " & gstrTen_X_Nm, Nothing, Nothing, Nothing)
        sub行(udtC.mstrHeaderNm14, fnc数(row, "MEN_KAI"), Nothing)
        sub行(udtC.mstrHeaderNm15, Nothing, fnc数(row, "MEN_TAI"))
        sub行(udtC.mstrHeaderNm16, Nothing, fnc数(row, "MEN_KIN"))
    End Sub

End Class
