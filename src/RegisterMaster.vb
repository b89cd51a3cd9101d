Imports Oracle.DataAccess.Client

Namespace Global.RegisterMaster

    ''' <summary>
    ''' レジマスタ (REGMF: 会社, 店舗, レジ番号, 名称)
    ''' </summary>
    Public Class RegisterMasterRecord
        ''' <summary>
        ''' Shared by both queries below; it must already be open, because neither method opens it
        ''' and query errors are not caught here.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Company code for the range query in FncREGMF_DataTable_Get_1 only; the name lookup takes
        ''' its company from mudtREGMF(0).mintKAISYA instead.
        ''' </summary>
        Public mintKaisya As Integer

        Public Structure Data
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mintCD As Integer
            Public mstrNM As String
        End Structure

        ''' <summary>
        ''' Starts as one empty element. fncレジ集配信_get reads its keys from element 0 and writes the
        ''' name back there, so callers fill element 0 before calling; the report replaces the whole
        ''' array before each lookup.
        ''' </summary>
        Public mudtREGMF() As Data = New Data(0) {}

        ''' <summary>
        ''' 店舗・レジ範囲のレジマスタ全件について、表に行を足す: レジ別、店舗計 (9999)、全店計 (99999)
        ''' </summary>
        Public Function FncREGMF_DataTable_Get_1(ByVal dtbTable As DataTable, ByVal blnRegno As Boolean, ByVal blnTenpo As Boolean, ByVal blnAllTenpo As Boolean,
                                                 ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer, ByVal intRegnoFrom As Integer, ByVal intRegnoTo As Integer) As Boolean
            ' Always returns True when it returns at all. BETWEEN is inclusive at both ends, and a
            ' From greater than its To gives no rows, leaving dtbTable unchanged.
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT TENPO, CD FROM REGMF WHERE KAISYA = :KAISYA AND TENPO BETWEEN :TENPOFROM AND :TENPOTO AND CD BETWEEN :CDFROM AND :CDTO ORDER BY TENPO, CD"
            subParam(cmd, "KAISYA", mintKaisya)
            subParam(cmd, "TENPOFROM", intTenpoFrom)
            subParam(cmd, "TENPOTO", intTenpoTo)
            subParam(cmd, "CDFROM", intRegnoFrom)
            subParam(cmd, "CDTO", intRegnoTo)
            Dim dtbREGMF As New DataTable
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                dtbREGMF.Load(reader)
            End Using
            ' Rows arrive sorted by store then register, and each one also tries its store total
            ' and the all-store total, with subRow_Add dropping repeats. Example: store 1 with
            ' registers 1 and 2 and all flags set adds (1,1), (1,9999), (99999,9999), then only
            ' (1,2).
            For Each row As DataRow In dtbREGMF.Rows
                If blnRegno Then subRow_Add(dtbTable, CInt(row("TENPO")), CInt(row("CD")))
                If blnTenpo Then subRow_Add(dtbTable, CInt(row("TENPO")), 9999)
                If blnAllTenpo Then subRow_Add(dtbTable, 99999, 9999)
            Next
            Return True
        End Function

        Private Sub subRow_Add(ByVal dtbTable As DataTable, ByVal intTenpo As Integer, ByVal intRegno As Integer)
            ' The key may start with the date (daily tabulation); those rows keep its default.
            Dim vntKey As New List(Of Object)
            ' Builds the search key in primary-key column order. Rows.Find needs a primary key,
            ' and dtbTable must have TENPO and REGNO columns. Any other key column is matched on
            ' its default value only.
            For Each col As DataColumn In dtbTable.PrimaryKey
                If col.ColumnName = "TENPO" Then
                    vntKey.Add(intTenpo)
                ElseIf col.ColumnName = "REGNO" Then
                    vntKey.Add(intRegno)
                Else
                    vntKey.Add(col.DefaultValue)
                End If
            Next
            ' Only keys not already present are added, so repeated store or all-store totals from
            ' many registers give one row each. Other columns, including extra key columns, take
            ' their defaults in NewRow, which matches the key searched for.
            If dtbTable.Rows.Find(vntKey.ToArray()) Is Nothing Then
                Dim rowNew As DataRow = dtbTable.NewRow()
                rowNew("TENPO") = intTenpo
                rowNew("REGNO") = intRegno
                dtbTable.Rows.Add(rowNew)
            End If
        End Sub

        ''' <summary>
        ''' mudtREGMF(0) の会社・店舗・レジの名称を読む。無い時は False
        ''' </summary>
        Public Function fncレジ集配信_get() As Boolean
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT NM FROM REGMF WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD"
            subParam(cmd, "KAISYA", mudtREGMF(0).mintKAISYA)
            subParam(cmd, "TENPO", mudtREGMF(0).mintTENPO)
            subParam(cmd, "CD", mudtREGMF(0).mintCD)
            Dim objNM As Object = cmd.ExecuteScalar()
            ' Nothing means no matching row and DBNull a row with a null NM. Both return False and
            ' leave mstrNM as it was.
            If objNM Is Nothing OrElse IsDBNull(objNM) Then
                Return False
            End If
            mudtREGMF(0).mstrNM = CStr(objNM)
            Return True
        End Function

        ''' <summary>
        ''' Parameters are added in the order they appear in the SQL, so binding by position or by
        ''' name gives the same result.
        ''' </summary>
        Private Sub subParam(ByVal cmd As Common.DbCommand, ByVal strName As String, ByVal objValue As Object)
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.ParameterName = strName
            p.Value = objValue
            cmd.Parameters.Add(p)
        End Sub
    End Class

End Namespace
