Imports Oracle.DataAccess.Client

Namespace Global.frmMASTER_GET

    ''' <summary>
    ''' マスタ取得画面
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits Form
        ''' <summary>
        ''' No code in this form assigns or reads this connection.
        ''' </summary>
        Public mcnnMate As OracleConnection
    End Class

End Namespace
