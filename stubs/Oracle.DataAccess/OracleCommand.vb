' Stand-in for the Oracle data provider's command: hands the SQL on to an NpgsqlCommand.
' Oracle takes a full-width space (U+3000) as white space and PostgreSQL does not, so one that
' stands outside quotes is turned into a space before the SQL is handed on.
Imports System.Text
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleCommand
        Inherits DbCommand

        Private ReadOnly mcmdNpgsql As New NpgsqlCommand()
        Private mcnnOracle As OracleConnection

        Public Overrides Property CommandText As String
            Get
                ' The getter returns the SQL after the full-width-space change, not the text as
                ' set, unlike Oracle's OracleCommand, which returns CommandText unchanged.
                Return mcmdNpgsql.CommandText
            End Get
            Set(ByVal value As String)
                mcmdNpgsql.CommandText = FullWidthSpaceToSpace(value)
            End Set
        End Property

        Friend Shared Function FullWidthSpaceToSpace(ByVal sql As String) As String
            If sql Is Nothing Then Return Nothing
            Dim sb As New StringBuilder(sql.Length)
            Dim chrQuote As Char = ChrW(0)
            For Each c As Char In sql
                If chrQuote <> ChrW(0) Then
                    If c = chrQuote Then chrQuote = ChrW(0)
                    sb.Append(c)
                ElseIf c = "'"c OrElse c = """"c Then
                    chrQuote = c
                    sb.Append(c)
                ElseIf c = ChrW(&H3000) Then
                    sb.Append(" "c)
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        Public Overrides Property CommandTimeout As Integer
            Get
                Return mcmdNpgsql.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                mcmdNpgsql.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return mcmdNpgsql.CommandType
            End Get
            Set(ByVal value As CommandType)
                mcmdNpgsql.CommandType = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return mcmdNpgsql.DesignTimeVisible
            End Get
            Set(ByVal value As Boolean)
                mcmdNpgsql.DesignTimeVisible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return mcmdNpgsql.UpdatedRowSource
            End Get
            Set(ByVal value As UpdateRowSource)
                mcmdNpgsql.UpdatedRowSource = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mcnnOracle
            End Get
            Set(ByVal value As DbConnection)
                mcnnOracle = CType(value, OracleConnection)
                mcmdNpgsql.Connection = If(mcnnOracle Is Nothing, Nothing, mcnnOracle.mcnnNpgsql)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mcmdNpgsql.Parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return mcmdNpgsql.Transaction
            End Get
            Set(ByVal value As DbTransaction)
                mcmdNpgsql.Transaction = CType(value, NpgsqlTransaction)
            End Set
        End Property

        Public Overrides Sub Cancel()
            mcmdNpgsql.Cancel()
        End Sub

        Public Overrides Sub Prepare()
            mcmdNpgsql.Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return mcmdNpgsql.ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return mcmdNpgsql.ExecuteScalar()
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            ' Parameters come back as NpgsqlParameter objects, not OracleParameter, so code that
            ' casts them to the Oracle type fails in this stub.
            Return mcmdNpgsql.CreateParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return mcmdNpgsql.ExecuteReader(behavior)
        End Function

    End Class

End Namespace
