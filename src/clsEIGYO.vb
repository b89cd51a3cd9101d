Imports Oracle.DataAccess.Client

Namespace Global.clsEIGYO

    ''' <summary>
    ''' 営業所マスタ
    ''' </summary>
    Public Class mclsEIGYO
        ''' <summary>
        ''' Nothing in this class assigns these fields, so any value they hold comes from outside
        ''' the class.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
