Namespace Global.Frm集計合計

    ''' <summary>
    ''' 集計合計画面
    ''' </summary>
    Public Class mFrm集計合計
        Inherits Form

        ''' <summary>
        ''' Each of these four structures holds a single item-name string and nothing else, so they
        ''' differ only in the name they are declared under.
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
