' Folds one source row (dROW) into a running summary row (RowM) by adding or subtracting its COUNT
' and DATAn values into named columns, according to the current item's category fields in
' gItemData and the gintDenpVoid and gintIni取消中止 settings. The item's intDeldate decides between
' two paths: the normal path, which spreads sales, tax, tender, point, deposit, payout and stock
' figures over many columns, and the cancel/void path, which only fills the CANCEL and VOID
' columns. RowM is changed in place, so the caller must set every column it touches to a number
' before the first call and can call the method once per source row to build totals. gItemData and
' the flags are read, never written, and must already describe dROW when the method is called.
Partial Public Class CsvReportForm
    Inherits Form

#Region "メインルーチンＭｅｍｂｅｒ作成Ｐｒｏｃｅｄｕｒｅ"
    ''' <summary>
    ''' メインルーチンＭｅｍｂｅｒ作成処理
    ''' </summary>
    Private Sub subMainU_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)

        ' intDeldate = 0 takes the normal path. Any other value goes to the ElseIf, which acts
        ' only when gintIni取消中止 is 1 and intDkubn is 0, so otherwise the call leaves RowM
        ' unchanged. Every update reads a column with CDec, so a DBNull column in RowM throws
        ' InvalidCastException rather than being treated as zero.
        If gItemData.intDeldate = 0 Then
            ' intDkubn selects the column group: 0 is the sales/tax/customer block, 1 to 20 are
            ' the TEN_n columns and 28 is points. Other values, such as 21 to 27, match no case
            ' here but can still reach the intKubn 23, 24, 25, 27 and 30 checks below.
            Select Case gItemData.intDkubn
                Case 0
                    ' Kind 1 adds to the sales count and amount. Kind 2 feeds the HENPIN pair
                    ' below, and both kinds share the tax and customer blocks that follow.
                    If gItemData.intKubn = 1 Then
                        RowM("URI_TOTAL_URI_KAI") = CDec(RowM("URI_TOTAL_URI_KAI")) + CInt(dROW("COUNT"))
                        RowM("URI_TOTAL_URI_KIN") = CDec(RowM("URI_TOTAL_URI_KIN")) + CDec(dROW("DATA3"))
                    End If
                    If gItemData.intKubn = 2 Then
                        ' The count is subtracted while the amount is added. From zero, two kind-2
                        ' rows with COUNT 1 leave URI_HENPIN_KAI at -2, and any sign on the amount
                        ' comes from DATA3 itself.
                        RowM("URI_HENPIN_KAI") = CDec(RowM("URI_HENPIN_KAI")) - CInt(dROW("COUNT"))
                        RowM("URI_HENPIN_KIN") = CDec(RowM("URI_HENPIN_KIN")) + CDec(dROW("DATA3"))
                    End If
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        ' The VAT total is DATA10 plus DATA11, the same sum posted to
                        ' VAT_T_TAXABLE_TAX just below.
                        RowM("URI_VAT_KIN") = CDec(RowM("URI_VAT_KIN")) + (CDec(dROW("DATA10")) + CDec(dROW("DATA11")))
                    End If

                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        ' Worked example with DATA3 = 1100, DATA10 = 80, DATA11 = 0 and DATA9 =
                        ' 200: the taxable net gains 1100 - 280 = 820, the tax gains 80, the
                        ' taxable gross gains 900 and both non-taxable figures gain 200. Net plus
                        ' tax (820 + 80) always equals the gross gain (900).
                        RowM("VAT_T_TAXABLE_URI") = CDec(RowM("VAT_T_TAXABLE_URI")) + (CDec(dROW("DATA3")) - (CDec(dROW("DATA10")) + CDec(dROW("DATA11")) + CDec(dROW("DATA9"))))
                        RowM("VAT_T_TAXABLE_TAX") = CDec(RowM("VAT_T_TAXABLE_TAX")) + (CDec(dROW("DATA10")) + CDec(dROW("DATA11")))
                        RowM("VAT_T_TAXABLE_URIS") = CDec(RowM("VAT_T_TAXABLE_URIS")) + (CDec(dROW("DATA3")) - CDec(dROW("DATA9")))
                        RowM("VAT_N_TAXABLE_URI") = CDec(RowM("VAT_N_TAXABLE_URI")) + CDec(dROW("DATA9"))
                        ' Adding 0 keeps the non-taxable tax column in step with its siblings, so
                        ' its value stays as it was.
                        RowM("VAT_N_TAXABLE_TAX") = CDec(RowM("VAT_N_TAXABLE_TAX")) + 0
                        RowM("VAT_N_TAXABLE_URIS") = CDec(RowM("VAT_N_TAXABLE_URIS")) + CDec(dROW("DATA9"))
                    End If

                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        ' The PDC amount is DATA3 without the two tax parts. With the figures
                        ' above that is 1100 - 80 - 0 = 1020, so DATA9 is not removed here, unlike
                        ' the taxable net.
                        RowM("PDC_URI") = CDec(RowM("PDC_URI")) + (CDec(dROW("DATA3")) - CDec(dROW("DATA10")) - CDec(dROW("DATA11")))
                        RowM("PDC_KOSU") = CDec(RowM("PDC_KOSU")) + CDec(dROW("DATA2"))
                        RowM("PDC_KYAKU") = CDec(RowM("PDC_KYAKU")) + CDec(dROW("DATA1"))
                        ' The split columns grow only for intKyaku 0 or 1. Any other value adds to
                        ' the PDC totals alone, so PDC_URI equals PDC_URI0 plus PDC_URI1 only
                        ' while every row's intKyaku is 0 or 1.
                        If gItemData.intKyaku = 0 Then
                            RowM("PDC_URI0") = CDec(RowM("PDC_URI0")) + (CDec(dROW("DATA3")) - CDec(dROW("DATA10")) - CDec(dROW("DATA11")))
                            RowM("PDC_KOSU0") = CDec(RowM("PDC_KOSU0")) + CDec(dROW("DATA2"))
                            RowM("PDC_KYAKU0") = CDec(RowM("PDC_KYAKU0")) + CDec(dROW("DATA1"))
                        End If
                        If gItemData.intKyaku = 1 Then
                            RowM("PDC_URI1") = CDec(RowM("PDC_URI1")) + (CDec(dROW("DATA3")) - CDec(dROW("DATA10")) - CDec(dROW("DATA11")))
                            RowM("PDC_KOSU1") = CDec(RowM("PDC_KOSU1")) + CDec(dROW("DATA2"))
                            RowM("PDC_KYAKU1") = CDec(RowM("PDC_KYAKU1")) + CDec(dROW("DATA1"))
                        End If
                    End If

                    ' This runs only on the normal path with intDkubn 0, while kinds 93 and 94
                    ' reach the VOID columns only on the ElseIf path. So one call never does both.
                    ' intKubn 93 or 94 also skips the kind 1 and 2 blocks above, so nothing was
                    ' added to PDC_KYAKU in this call.
                    If gintDenpVoid = 1 AndAlso (gItemData.intKubn = 93 Or gItemData.intKubn = 94) Then
                        ' Each voided customer counts double: DATA1 = 1 lowers PDC_KYAKU by 2. The
                        ' same intKyaku 0/1 split applies, so the totals and split columns fall
                        ' together.
                        RowM("PDC_KYAKU") = CDec(RowM("PDC_KYAKU")) - CDec(dROW("DATA1")) * 2
                        If gItemData.intKyaku = 0 Then
                            RowM("PDC_KYAKU0") = CDec(RowM("PDC_KYAKU0")) - CDec(dROW("DATA1")) * 2
                        End If
                        If gItemData.intKyaku = 1 Then
                            RowM("PDC_KYAKU1") = CDec(RowM("PDC_KYAKU1")) - CDec(dROW("DATA1")) * 2
                        End If
                    End If
                Case 1
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        ' Tender slot n takes its count from COUNT and its amount from DATA1, not
                        ' DATA3 as on the sales path. Only kinds 1 and 2 are posted.
                        RowM("TEN_1_KAI") = CDec(RowM("TEN_1_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_1_KIN") = CDec(RowM("TEN_1_KIN")) + CDec(dROW("DATA1"))
                        ' Slot 1 alone also mirrors its amount into TENO_1_KIN, so TENO_1_KIN
                        ' equals TEN_1_KIN as long as only this line feeds it.
                        RowM("TENO_1_KIN") = CDec(RowM("TENO_1_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 2
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_2_KAI") = CDec(RowM("TEN_2_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_2_KIN") = CDec(RowM("TEN_2_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 3
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_3_KAI") = CDec(RowM("TEN_3_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_3_KIN") = CDec(RowM("TEN_3_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 4
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_4_KAI") = CDec(RowM("TEN_4_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_4_KIN") = CDec(RowM("TEN_4_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 5
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_5_KAI") = CDec(RowM("TEN_5_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_5_KIN") = CDec(RowM("TEN_5_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 6
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_6_KAI") = CDec(RowM("TEN_6_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_6_KIN") = CDec(RowM("TEN_6_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 7
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_7_KAI") = CDec(RowM("TEN_7_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_7_KIN") = CDec(RowM("TEN_7_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 8
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_8_KAI") = CDec(RowM("TEN_8_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_8_KIN") = CDec(RowM("TEN_8_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 9
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_9_KAI") = CDec(RowM("TEN_9_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_9_KIN") = CDec(RowM("TEN_9_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 10
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_10_KAI") = CDec(RowM("TEN_10_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_10_KIN") = CDec(RowM("TEN_10_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 11
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_11_KAI") = CDec(RowM("TEN_11_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_11_KIN") = CDec(RowM("TEN_11_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 12
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_12_KAI") = CDec(RowM("TEN_12_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_12_KIN") = CDec(RowM("TEN_12_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 13
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_13_KAI") = CDec(RowM("TEN_13_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_13_KIN") = CDec(RowM("TEN_13_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 14
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_14_KAI") = CDec(RowM("TEN_14_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_14_KIN") = CDec(RowM("TEN_14_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 15
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_15_KAI") = CDec(RowM("TEN_15_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_15_KIN") = CDec(RowM("TEN_15_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 16
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_16_KAI") = CDec(RowM("TEN_16_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_16_KIN") = CDec(RowM("TEN_16_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 17
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_17_KAI") = CDec(RowM("TEN_17_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_17_KIN") = CDec(RowM("TEN_17_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 18
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_18_KAI") = CDec(RowM("TEN_18_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_18_KIN") = CDec(RowM("TEN_18_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 19
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_19_KAI") = CDec(RowM("TEN_19_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_19_KIN") = CDec(RowM("TEN_19_KIN")) + CDec(dROW("DATA1"))
                    End If
                Case 20
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Then
                        RowM("TEN_20_KAI") = CDec(RowM("TEN_20_KAI")) + CInt(dROW("COUNT"))
                        RowM("TEN_20_KIN") = CDec(RowM("TEN_20_KIN")) + CDec(dROW("DATA1"))
                    End If

                ' Kind 28 is accepted here along with kinds 1 and 2, so point rows that carry
                ' intDkubn 28 are counted.
                Case 28
                    If gItemData.intKubn = 1 Or gItemData.intKubn = 2 Or gItemData.intKubn = 28 Then
                        ' Exit Select leaves only this Select for intRegno 8888. The intKubn
                        ' checks below still run, so such rows are left out of the point totals
                        ' but can still reach the other groups.
                        If gItemData.intRegno = 8888 Then
                            Exit Select
                        End If
                        ' DATA4 is posted twice, to PNT_RETURN and to PNK_ADD. DATA2 and DATA3
                        ' each go to one column.
                        RowM("PNT_RETURN") = CDec(RowM("PNT_RETURN")) + CDec(dROW("DATA4"))
                        RowM("PNT_ADD") = CDec(RowM("PNT_ADD")) + CDec(dROW("DATA2"))
                        RowM("PNT_ADJUSTMENT") = CDec(RowM("PNT_ADJUSTMENT")) + CDec(dROW("DATA3"))
                        RowM("PNK_ADD") = CDec(RowM("PNK_ADD")) + CDec(dROW("DATA4"))
                    End If

            End Select

            ' Kind 23 spreads COUNT and DATA1 over eleven deposit slots by intDkubn. The Select
            ' above does nothing for this kind, because its branches need kind 1, 2, 28 or 93/94,
            ' so nothing is counted twice.
            If gItemData.intKubn = 23 Then
                Select Case gItemData.intDkubn
                    Case 1
                        RowM("NYK_1_KAI") = CDec(RowM("NYK_1_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_1_KIN") = CDec(RowM("NYK_1_KIN")) + CDec(dROW("DATA1"))
                    Case 2
                        RowM("NYK_2_KAI") = CDec(RowM("NYK_2_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_2_KIN") = CDec(RowM("NYK_2_KIN")) + CDec(dROW("DATA1"))
                    Case 3
                        RowM("NYK_3_KAI") = CDec(RowM("NYK_3_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_3_KIN") = CDec(RowM("NYK_3_KIN")) + CDec(dROW("DATA1"))
                    Case 4
                        RowM("NYK_4_KAI") = CDec(RowM("NYK_4_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_4_KIN") = CDec(RowM("NYK_4_KIN")) + CDec(dROW("DATA1"))
                    Case 5
                        RowM("NYK_5_KAI") = CDec(RowM("NYK_5_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_5_KIN") = CDec(RowM("NYK_5_KIN")) + CDec(dROW("DATA1"))
                    Case 6
                        RowM("NYK_6_KAI") = CDec(RowM("NYK_6_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_6_KIN") = CDec(RowM("NYK_6_KIN")) + CDec(dROW("DATA1"))
                    Case 7
                        RowM("NYK_7_KAI") = CDec(RowM("NYK_7_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_7_KIN") = CDec(RowM("NYK_7_KIN")) + CDec(dROW("DATA1"))
                    Case 8
                        RowM("NYK_8_KAI") = CDec(RowM("NYK_8_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_8_KIN") = CDec(RowM("NYK_8_KIN")) + CDec(dROW("DATA1"))
                    Case 9
                        RowM("NYK_9_KAI") = CDec(RowM("NYK_9_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_9_KIN") = CDec(RowM("NYK_9_KIN")) + CDec(dROW("DATA1"))
                    Case 10
                        RowM("NYK_10_KAI") = CDec(RowM("NYK_10_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_10_KIN") = CDec(RowM("NYK_10_KIN")) + CDec(dROW("DATA1"))
                    ' intDkubn 0 goes to slot 11, not slot 0. Values above 10 match no case and
                    ' the row is dropped from these columns.
                    Case 0
                        RowM("NYK_11_KAI") = CDec(RowM("NYK_11_KAI")) + CInt(dROW("COUNT"))
                        RowM("NYK_11_KIN") = CDec(RowM("NYK_11_KIN")) + CDec(dROW("DATA1"))
                End Select
            End If

            ' Kind 24 uses the same slot layout as kind 23, but for the SYK columns.
            If gItemData.intKubn = 24 Then
                Select Case gItemData.intDkubn
                    Case 1
                        RowM("SYK_1_KAI") = CDec(RowM("SYK_1_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_1_KIN") = CDec(RowM("SYK_1_KIN")) + CDec(dROW("DATA1"))
                    Case 2
                        RowM("SYK_2_KAI") = CDec(RowM("SYK_2_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_2_KIN") = CDec(RowM("SYK_2_KIN")) + CDec(dROW("DATA1"))
                    Case 3
                        RowM("SYK_3_KAI") = CDec(RowM("SYK_3_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_3_KIN") = CDec(RowM("SYK_3_KIN")) + CDec(dROW("DATA1"))
                    Case 4
                        RowM("SYK_4_KAI") = CDec(RowM("SYK_4_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_4_KIN") = CDec(RowM("SYK_4_KIN")) + CDec(dROW("DATA1"))
                    Case 5
                        RowM("SYK_5_KAI") = CDec(RowM("SYK_5_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_5_KIN") = CDec(RowM("SYK_5_KIN")) + CDec(dROW("DATA1"))
                    Case 6
                        RowM("SYK_6_KAI") = CDec(RowM("SYK_6_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_6_KIN") = CDec(RowM("SYK_6_KIN")) + CDec(dROW("DATA1"))
                    Case 7
                        RowM("SYK_7_KAI") = CDec(RowM("SYK_7_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_7_KIN") = CDec(RowM("SYK_7_KIN")) + CDec(dROW("DATA1"))
                    Case 8
                        RowM("SYK_8_KAI") = CDec(RowM("SYK_8_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_8_KIN") = CDec(RowM("SYK_8_KIN")) + CDec(dROW("DATA1"))
                    Case 9
                        RowM("SYK_9_KAI") = CDec(RowM("SYK_9_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_9_KIN") = CDec(RowM("SYK_9_KIN")) + CDec(dROW("DATA1"))
                    Case 10
                        RowM("SYK_10_KAI") = CDec(RowM("SYK_10_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_10_KIN") = CDec(RowM("SYK_10_KIN")) + CDec(dROW("DATA1"))
                    ' As with deposits, intDkubn 0 lands in slot 11, and values outside 0 to 10
                    ' are ignored.
                    Case 0
                        RowM("SYK_11_KAI") = CDec(RowM("SYK_11_KAI")) + CInt(dROW("COUNT"))
                        RowM("SYK_11_KIN") = CDec(RowM("SYK_11_KIN")) + CDec(dROW("DATA1"))
                End Select
            End If
            ' Kind 25 counts only when intDkubn is also 25. It takes COUNT and three separate
            ' amounts: DATA1, DATA2 and DATA13.
            If gItemData.intKubn = 25 And gItemData.intDkubn = 25 Then
                RowM("ZAI_S_KAI") = CDec(RowM("ZAI_S_KAI")) + CInt(dROW("COUNT"))
                RowM("ZAI_J_KIN") = CDec(RowM("ZAI_J_KIN")) + CDec(dROW("DATA1"))
                RowM("ZAI_K_KIN") = CDec(RowM("ZAI_K_KIN")) + CDec(dROW("DATA2"))
                RowM("ZAI_KF_KIN") = CDec(RowM("ZAI_KF_KIN")) + CDec(dROW("DATA13"))
            End If
            ' Only DATA3 of a kind-27 row with intDkubn 0 is used. With any other intDkubn the
            ' kind-27 row adds nothing anywhere in this branch.
            If gItemData.intKubn = 27 And gItemData.intDkubn = 0 Then
                RowM("ZAI_291_KIN") = CDec(RowM("ZAI_291_KIN")) + CDec(dROW("DATA3"))
            End If

            ' Kind 30 is split by intDkubn. At 31, DATA1 goes to ZAI_30_KIN and also to
            ' TENA_1_KIN.
            If gItemData.intKubn = 30 And gItemData.intDkubn = 31 Then
                RowM("ZAI_30_KIN") = CDec(RowM("ZAI_30_KIN")) + CDec(dROW("DATA1"))
                RowM("TENA_1_KIN") = CDec(RowM("TENA_1_KIN")) + CDec(dROW("DATA1"))
            End If

            ' Any other intDkubn posts DATA4 instead of DATA1 and skips TENA_1_KIN. The two tests
            ' exclude each other, so each kind-30 row adds to ZAI_30_KIN once.
            If gItemData.intKubn = 30 And gItemData.intDkubn <> 31 Then
                RowM("ZAI_30_KIN") = CDec(RowM("ZAI_30_KIN")) + CDec(dROW("DATA4"))
            End If

        ElseIf gintIni取消中止 = 1 AndAlso gItemData.intDkubn = 0 Then

            ' Types 91 and 93 add DATA3, while 92 and 94 subtract it. 91 and 92 feed CANCEL1 and
            ' CANCEL2, 93 and 94 feed VOID1 and VOID2.
            Select Case gItemData.intKubn
                ' Kinds other than 91 to 94 match no case and change nothing. Only kinds 91 to 94
                ' are posted.
                Case 91
                    RowM("CANCEL1_KAI") = CDec(RowM("CANCEL1_KAI")) + CInt(dROW("COUNT"))
                    RowM("CANCEL1_KIN") = CDec(RowM("CANCEL1_KIN")) + CDec(dROW("DATA3"))
                Case 92
                    RowM("CANCEL2_KAI") = CDec(RowM("CANCEL2_KAI")) + CInt(dROW("COUNT"))
                    ' COUNT is still added for the subtracting kinds. For example, one kind-92 row
                    ' with DATA3 = 500 moves CANCEL2_KAI from 0 to 1 and CANCEL2_KIN from 0 to
                    ' -500.
                    RowM("CANCEL2_KIN") = CDec(RowM("CANCEL2_KIN")) - CDec(dROW("DATA3"))
                Case 93
                    RowM("VOID1_KAI") = CDec(RowM("VOID1_KAI")) + CInt(dROW("COUNT"))
                    RowM("VOID1_KIN") = CDec(RowM("VOID1_KIN")) + CDec(dROW("DATA3"))
                Case 94
                    RowM("VOID2_KAI") = CDec(RowM("VOID2_KAI")) + CInt(dROW("COUNT"))
                    ' VOID2 follows the same pattern as CANCEL2: the count grows and the amount
                    ' falls by DATA3.
                    RowM("VOID2_KIN") = CDec(RowM("VOID2_KIN")) - CDec(dROW("DATA3"))
            End Select

        End If

    End Sub
#End Region

End Class
