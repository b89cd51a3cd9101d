' Carries an Oracle connection and an mclsCommDB object as public fields, both Nothing until a
' caller assigns them.
Imports Oracle.DataAccess.Client

Namespace Global.clsTENPO

    ''' <summary>
    ''' 店舗マスタ
    ''' </summary>
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
