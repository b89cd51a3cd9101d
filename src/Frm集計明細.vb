Imports Oracle.DataAccess.Client

Namespace Global.Frm集計明細

    ''' <summary>
    ''' 集計明細画面
    ''' </summary>
    Public Class mFrm集計明細
        Inherits Form
        ''' <summary>
        ''' Public Oracle connection field; nothing in this class opens, closes or disposes it, so
        ''' whoever assigns it owns its lifetime.
        ''' </summary>
        Public gcnnMate As OracleConnection

        ''' <summary>
        ''' Like the three structures below, holds only one item-name string.
        ''' </summary>
        Public Structure 基本項目
            Public mstr項目名 As String
        End Structure

        Public Structure 明細項目
            Public mstr項目名 As String
        End Structure

        Public Structure 取得項目
            Public mstr項目名 As String
        End Structure

        Public Structure ソート項目
            Public mstr項目名 As String
        End Structure
    End Class

End Namespace
