Imports Oracle.DataAccess.Client

Namespace Global.clsSYSTM

    ''' <summary>
    ''' システムマスタ (SYSTM: 会社, 期首月, 締日)
    ''' </summary>
    Public Class mclsSYSTM
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        Public Structure システム項目
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        ''' <summary>
        ''' Element 0 holds both the company key and the values read for it.
        ''' </summary>
        Public mudtSYSTM(0) As システム項目

        Public Sub subシステム_Clear_All()
            ' After this, the key company is 0 until it is set again.
            mudtSYSTM = New システム項目(0) {}
        End Sub

        ''' <summary>
        ''' mudtSYSTM(0) の会社の期首月と締日を読む。無い時は False
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            ' Set mudtSYSTM(0).mintKAISYA first; when no row exists, HAJIME and SIME keep their
            ' previous values.
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = "SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA"
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.ParameterName = "KAISYA"
            p.Value = mudtSYSTM(0).mintKAISYA
            cmd.Parameters.Add(p)
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                If Not reader.Read() Then
                    Return False
                End If
                ' A NULL in either column makes CInt throw, unlike the SNAME reader, which turns
                ' NULL into 0.
                mudtSYSTM(0).mintHAJIME = CInt(reader("HAJIME"))
                mudtSYSTM(0).mintSIME = CInt(reader("SIME"))
            End Using
            Return True
        End Function
    End Class

End Namespace
