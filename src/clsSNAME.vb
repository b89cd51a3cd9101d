Imports Oracle.DataAccess.Client

Namespace Global.clsSNAME

    ''' <summary>
    ''' 名称マスタ (SNAME: 会社, MAIN, SUB, 名称, 値1, 値2)
    ''' </summary>
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Only fncSQL_DataTable_Index_Get reads this company number; fncその他名_get takes its company
        ''' from mudtSNAME(0) instead.
        ''' </summary>
        Public mintKaisya As Integer

        ''' <summary>
        ''' Key of one SNAME row (company, MAIN, SUB) together with its two values; fncその他名_get
        ''' fills only VALUE1 and VALUE2.
        ''' </summary>
        Public Structure 名称項目
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure

        ''' <summary>
        ''' Only element 0 is read or written in this class; it serves as the lookup key and the
        ''' result at once.
        ''' </summary>
        Public mudtSNAME(0) As 名称項目

        Public Sub subその他名_Clear_All()
            ' A new one-element array replaces the old one, so the key fields and both values
            ' return to zero.
            mudtSNAME = New 名称項目(0) {}
        End Sub

        ''' <summary>
        ''' mudtSNAME(0) の会社・MAIN・SUB の行を読む。無い時は False
        ''' </summary>
        Public Function fncその他名_get() As Boolean
            ' When several rows match, only the first one the reader returns is used.
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB"
            ' ODP.NET binds parameters by position unless BindByName is set, so these three calls
            ' must stay in the order the placeholders appear in the SQL.
            subParam(cmd, "KAISYA", mudtSNAME(0).mintKAISYA)
            subParam(cmd, "MAIN", mudtSNAME(0).mintMAIN)
            subParam(cmd, "SUB", mudtSNAME(0).mlngSUB)
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                If Not reader.Read() Then
                    ' When no row is found, VALUE1 and VALUE2 keep whatever they held before, so
                    ' clear first if stale values matter.
                    Return False
                End If
                ' A NULL column becomes 0, so callers cannot tell a NULL from a stored zero.
                mudtSNAME(0).mdecVALUE1 = If(IsDBNull(reader("VALUE1")), 0D, CDec(reader("VALUE1")))
                mudtSNAME(0).mdecVALUE2 = If(IsDBNull(reader("VALUE2")), 0D, CDec(reader("VALUE2")))
            End Using
            Return True
        End Function

        ''' <summary>
        ''' 会社 mintKaisya の名称 (MAIN, SUB, NM) を表へ
        ''' </summary>
        Public Sub fncSQL_DataTable_Index_Get(ByVal dtbTable As DataTable)
            ' Rows.Add fills columns by position, so the table needs three columns that accept
            ' Integer, Long and String in that order; rows are appended to any already there.
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT MAIN, SUB, NM FROM SNAME WHERE KAISYA = :KAISYA"
            subParam(cmd, "KAISYA", mintKaisya)
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' A NULL NM gives an empty string, because DBNull.ToString returns an empty
                    ' string, while a NULL MAIN or SUB makes CInt or CLng throw.
                    dtbTable.Rows.Add(CInt(reader("MAIN")), CLng(reader("SUB")), reader("NM").ToString())
                End While
            End Using
        End Sub

        ''' <summary>
        ''' The parameter type is taken from the value's .NET type, for example Long for SUB.
        ''' </summary>
        Private Sub subParam(ByVal cmd As Common.DbCommand, ByVal strName As String, ByVal objValue As Object)
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.ParameterName = strName
            p.Value = objValue
            cmd.Parameters.Add(p)
        End Sub
    End Class

End Namespace
