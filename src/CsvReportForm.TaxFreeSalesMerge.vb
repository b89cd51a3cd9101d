' Folds rows from source tables into the aggregate table gdtbMain, adding each row's figures into
' up to three rows of gdtbMain. The first is the row's own register. The second is a store total
' under register 9999. The third is a grand total under store 99999 and register 9999. The key is
' (date, store, register) when gblnDailyTabulation is set, else (store, register). The current
' row's key values live in the shared gItemData, and each level overwrites them in turn.
' subMainT_Update and subMainU_Update do the adding. subdtbDataU_To_dtbMain_Syori drives the U
' path over every row of gdtbWorkU.
Option Strict Off
Option Explicit On

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each level does a Find on gdtbMain. If no row matches, it creates one, fills its key
    ''' columns, adds the figures and then appends it. Otherwise it adds into the existing row.
    ''' Levels run only when their flag (gblnItemRegno, gblnItemTenpo, gblnAllTenpo) is set.
    ''' </summary>
    Private Sub subRowMainT_Syori(ByVal dROW As DataRow)

        Dim vntKEY() As Object

        ' The key array length must equal the number of primary key columns of gdtbMain, or
        ' Rows.Find throws.
        If gblnDailyTabulation = True Then
            ReDim vntKEY(2)
        Else
            ReDim vntKEY(1)
        End If

        If gblnDailyTabulation = True Then
            ' With Option Strict Off these Object values are converted implicitly to the gItemData
            ' fields, so a DBNull or non-numeric cell throws here.
            gItemData.intSdate = dROW.Item("GSDATE")
        End If

        gItemData.intTENPO = dROW.Item("GTENPO")
        gItemData.intRegno = dROW.Item("GREGNO")
        gItemData.intType = dROW.Item("TYPE")

        If gblnItemRegno Then
            ' Register 8888 gets no per-register row, but its figures still reach the store and
            ' grand totals below.
            If gItemData.intRegno = 8888 Then
            Else

                If gblnDailyTabulation = True Then
                    vntKEY(0) = gItemData.intSdate
                    vntKEY(1) = gItemData.intTENPO
                    vntKEY(2) = gItemData.intRegno
                Else
                    vntKEY(0) = gItemData.intTENPO
                    vntKEY(1) = gItemData.intRegno
                End If

                Dim RowM As DataRow
                ' DataRowCollection.Find needs gdtbMain to have a primary key. It matches the
                ' values positionally against the key columns.
                RowM = gdtbMain.Rows.Find(vntKEY)

                If RowM Is Nothing Then

                    RowM = gdtbMain.NewRow

                    If gblnDailyTabulation = True Then
                        RowM.Item("SDATE") = gItemData.intSdate
                    End If

                    RowM.Item("TENPO") = gItemData.intTENPO
                    RowM.Item("REGNO") = gItemData.intRegno

                    ' The update runs on the detached new row before Rows.Add. The CDec reads in
                    ' subMainT_Update therefore need the amount columns to default to a number
                    ' rather than DBNull.
                    Call subMainT_Update(dROW, RowM)

                    gdtbMain.Rows.Add(RowM)

                Else

                    Call subMainT_Update(dROW, RowM)

                End If

            End If
        End If


        '店全レジ移行
        If gblnItemTenpo Then

            ' This overwrites the register held in the shared gItemData, so the per-register step
            ' must run first. For example, store 12, register 3 becomes key (12, 9999), or (date,
            ' 12, 9999) when tabulating daily.
            gItemData.intRegno = 9999

            If gblnDailyTabulation = True Then
                vntKEY(0) = gItemData.intSdate
                vntKEY(1) = gItemData.intTENPO
                vntKEY(2) = gItemData.intRegno
            Else
                vntKEY(0) = gItemData.intTENPO
                vntKEY(1) = gItemData.intRegno
            End If

            Dim RowM As DataRow
            RowM = gdtbMain.Rows.Find(vntKEY)

            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow

                If gblnDailyTabulation = True Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If

                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                Call subMainT_Update(dROW, RowM)

                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainT_Update(dROW, RowM)
            End If

        End If

        '全店全レジ移行
        If gblnAllTenpo Then

            ' Both store and register are overwritten, so every row, whatever its store, lands in
            ' one row per date (daily) or one row overall. For example, stores 12 and 15 both go
            ' to (99999, 9999).
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999

            If gblnDailyTabulation = True Then
                vntKEY(0) = gItemData.intSdate
                vntKEY(1) = gItemData.intTENPO
                vntKEY(2) = gItemData.intRegno
            Else
                vntKEY(0) = gItemData.intTENPO
                vntKEY(1) = gItemData.intRegno
            End If

            Dim RowM As DataRow
            RowM = gdtbMain.Rows.Find(vntKEY)

            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow

                If gblnDailyTabulation = True Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If

                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                Call subMainT_Update(dROW, RowM)

                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainT_Update(dROW, RowM)
            End If

        End If

    End Sub

    ''' <summary>
    ''' This selects the column set by gItemData.intType, so the caller must load intType from the
    ''' same row first. The row's DATA1, DATA9 and DATA3 are added into the KAI, TAI and KIN columns
    ''' of that set. Any other type adds nothing. The caller will still have added an otherwise
    ''' empty row to gdtbMain if none existed.
    ''' </summary>
    Private Sub subMainT_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)

        Select Case gItemData.intType

            Case 95

                RowM.Item("MEN_KAI") = CDec(RowM.Item("MEN_KAI")) + CDec(dROW.Item("DATA1"))
                RowM.Item("MEN_TAI") = CDec(RowM.Item("MEN_TAI")) + CDec(dROW.Item("DATA9"))
                RowM.Item("MEN_KIN") = CDec(RowM.Item("MEN_KIN")) + CDec(dROW.Item("DATA3"))


            Case 96

                ' Type 96 goes to the _TEN1 columns and type 97 to the _TENX columns, using the
                ' same three source fields as type 95.
                RowM.Item("MEN_KAI_TEN1") = CDec(RowM.Item("MEN_KAI_TEN1")) + CDec(dROW.Item("DATA1"))
                RowM.Item("MEN_TAI_TEN1") = CDec(RowM.Item("MEN_TAI_TEN1")) + CDec(dROW.Item("DATA9"))
                RowM.Item("MEN_KIN_TEN1") = CDec(RowM.Item("MEN_KIN_TEN1")) + CDec(dROW.Item("DATA3"))


            Case 97

                RowM.Item("MEN_KAI_TENX") = CDec(RowM.Item("MEN_KAI_TENX")) + CDec(dROW.Item("DATA1"))
                RowM.Item("MEN_TAI_TENX") = CDec(RowM.Item("MEN_TAI_TENX")) + CDec(dROW.Item("DATA9"))
                RowM.Item("MEN_KIN_TENX") = CDec(RowM.Item("MEN_KIN_TENX")) + CDec(dROW.Item("DATA3"))

        End Select

    End Sub

    ''' <summary>
    ''' The row count is taken once before the loop, so an empty gdtbWorkU adds nothing to gdtbMain.
    ''' </summary>
    Private Sub subdtbDataU_To_dtbMain_Syori()

        Dim inti As Integer
        Dim intCnt As Integer

        intCnt = gdtbWorkU.Rows.Count


        For inti = 0 To intCnt - 1

            ' Both flags are reset before each source row, so no flag value carries over from the
            ' previous row.
            mintInitFlag = 0
            mintInitFlag_Sub = 0
            Call subRowMainU_Syori(gdtbWorkU.Rows(inti))

        Next inti


    End Sub

    ''' <summary>
    ''' This follows the same three-level key and find-or-create pattern as subRowMainT_Syori, but
    ''' it reads gdtbWorkU columns and adds through subMainU_Update.
    ''' </summary>
    Private Sub subRowMainU_Syori(ByVal dROW As DataRow)

        Dim vntKEY() As Object

        If gblnDailyTabulation = True Then
            ReDim vntKEY(2)
        Else
            ReDim vntKEY(1)
        End If


        If gblnDailyTabulation = True Then
            gItemData.intSdate = dROW.Item("GSDATE")
        End If

        gItemData.intTENPO = dROW.Item("GTENPO")
        gItemData.intRegno = dROW.Item("GREGNO")
        ' These extra fields are loaded into gItemData before any level runs. They therefore hold
        ' this row's values whenever subMainU_Update is called, including at the store and
        ' grand-total levels.
        gItemData.intKubn = dROW.Item("GKUBN")
        gItemData.intDkubn = dROW.Item("GDKUBN")
        gItemData.intKyaku = dROW.Item("KYAKU")
        gItemData.intDeldate = dROW.Item("GDELDATE")

        If gblnItemRegno Then
            ' As on the T path, register 8888 skips only this per-register level.
            If gItemData.intRegno = 8888 Then
            Else

                If gblnDailyTabulation = True Then
                    vntKEY(0) = gItemData.intSdate
                    vntKEY(1) = gItemData.intTENPO
                    vntKEY(2) = gItemData.intRegno
                Else
                    vntKEY(0) = gItemData.intTENPO
                    vntKEY(1) = gItemData.intRegno
                End If

                Dim RowM As DataRow
                RowM = gdtbMain.Rows.Find(vntKEY)

                If RowM Is Nothing Then

                    RowM = gdtbMain.NewRow

                    If gblnDailyTabulation = True Then
                        RowM.Item("SDATE") = gItemData.intSdate
                    End If

                    RowM.Item("TENPO") = gItemData.intTENPO
                    RowM.Item("REGNO") = gItemData.intRegno

                    Call subMainU_Update(dROW, RowM)

                    gdtbMain.Rows.Add(RowM)

                Else

                    Call subMainU_Update(dROW, RowM)

                End If

            End If
        End If


        '店全レジ移行
        If gblnItemTenpo Then

            ' The per-register level above must already have used the real register, because it is
            ' replaced here.
            gItemData.intRegno = 9999

            If gblnDailyTabulation = True Then
                vntKEY(0) = gItemData.intSdate
                vntKEY(1) = gItemData.intTENPO
                vntKEY(2) = gItemData.intRegno
            Else
                vntKEY(0) = gItemData.intTENPO
                vntKEY(1) = gItemData.intRegno
            End If

            Dim RowM As DataRow
            RowM = gdtbMain.Rows.Find(vntKEY)

            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow

                If gblnDailyTabulation = True Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If

                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                Call subMainU_Update(dROW, RowM)

                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainU_Update(dROW, RowM)
            End If

        End If

        '全店全レジ移行
        If gblnAllTenpo Then

            ' This is the last level, so the overwritten store and register in gItemData are left
            ' in place. The next row reloads them from its own columns.
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999

            If gblnDailyTabulation = True Then
                vntKEY(0) = gItemData.intSdate
                vntKEY(1) = gItemData.intTENPO
                vntKEY(2) = gItemData.intRegno
            Else
                vntKEY(0) = gItemData.intTENPO
                vntKEY(1) = gItemData.intRegno
            End If

            Dim RowM As DataRow
            RowM = gdtbMain.Rows.Find(vntKEY)

            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow

                If gblnDailyTabulation = True Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If

                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                Call subMainU_Update(dROW, RowM)

                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainU_Update(dROW, RowM)
            End If

        End If

    End Sub

End Class
