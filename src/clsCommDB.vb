Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace Global.clsCommDB

    ''' <summary>
    ''' 共通処理: 初期設定ファイル、データベース接続、メッセージ、ＣＳＶ書出し、ログ
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>
        ''' 初期設定ファイル (the program's folder & this name), Shift_JIS XML
        ''' </summary>
        Private Const mstr初期設定_File As String = "\INI\初期設定.xml"
        ''' <summary>
        ''' One encoding for the settings file, CSV output and logs.
        ''' </summary>
        Private ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ''' <summary>
        ''' XmlSerializer writes each public field as an element named after it, so renaming or
        ''' retyping a field changes which settings the file can be read with.
        ''' </summary>
        Public Structure 初期設定項目
            Public Xml会社 As Integer
            Public Xml店舗 As Integer
            Public Xml名称 As String
            Public Xml端末 As Integer
            Public Xml端末名称 As String
            Public Xml担当者 As String
            Public Xml複数起動 As Integer
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As Integer
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As Integer
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As Integer
            Public Xml担当Level As Integer
            Public XmlメンテMode As Integer
            Public Xml実行チェック As Boolean
            Public XmlSuperPassWord As Integer
            Public XmlPrintNo As Integer
            Public Xml検索 As Integer
            Public Xml処理店舗 As Integer
            Public Xmlプリンター As String
            Public Xml週開始曜日 As Integer
            Public XmlTotalPage As Integer
            Public Xml画面解像度 As Integer
        End Structure

        ''' <summary>
        ''' The settings file as a whole: system type and folder, then the settings proper.
        ''' </summary>
        Public Structure 初期設定ファイル
            Public SYS_TYPE As Integer
            Public SYSTEM_DIR As String
            Public 初期設定 As 初期設定項目
        End Structure

        ''' <summary>
        ''' Loaded by pfc共通開始 and written back whole by psb共通終了, so changes made between the two
        ''' calls are saved.
        ''' </summary>
        Public Xml初期設定 As 初期設定項目
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Folder prefix that must be set before pfc共通開始. The file constant starts with a
        ''' backslash, so this value should not end with one.
        ''' </summary>
        Public mstrPATH As String
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String

        ''' <summary>
        ''' Filled by pfcGetSysdate from the database clock.
        ''' </summary>
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        ''' <summary>
        ''' 1 = several tax rates (system master MULTITAX, 0 when unset)
        ''' </summary>
        Public MultipleTax As Integer
        ''' <summary>
        ''' Filled by pfcGetRrinrSEQ_999 after each increment.
        ''' </summary>
        Public mintPrintSEQ_999 As Integer

        ''' <summary>
        ''' Inputs to pfcCSV_Write_Main. Filter_Chk is the ending the chosen name must have, and
        ''' Path is replaced by the folder of the last accepted file.
        ''' </summary>
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>
        ''' 0 a file was chosen, 1 no usable file, 2 cancelled, other = error
        ''' </summary>
        Public mintCSV_Write_Status As Integer

        '************************************************************
        ' 共通開始: 初期設定ファイルを読む
        '************************************************************
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using sr As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                    ' Deserialisation finishes before any field is assigned, so a missing or
                    ' unreadable file returns False and leaves earlier values intact.
                    Dim udtFile As 初期設定ファイル = CType(New XmlSerializer(GetType(初期設定ファイル)).Deserialize(sr), 初期設定ファイル)
                    gintSYS_TYPE = udtFile.SYS_TYPE
                    mstrSYSTEM_DIR = udtFile.SYSTEM_DIR
                    Xml初期設定 = udtFile.初期設定
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        '************************************************************
        ' 共通終了: 初期設定ファイルを書き戻す
        '************************************************************
        Public Sub psb共通終了()
            ' Overwrites the whole file. There is no Try, so write errors reach the caller.
            Dim udtFile As New 初期設定ファイル With {.SYS_TYPE = gintSYS_TYPE, .SYSTEM_DIR = mstrSYSTEM_DIR, .初期設定 = Xml初期設定}
            Using sw As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
                Dim serializer As New XmlSerializer(GetType(初期設定ファイル))
                serializer.Serialize(sw, udtFile)
            End Using
        End Sub

        '************************************************************
        ' データベース接続 (システムマスタの複数税率も読む)
        '************************************************************
        Public Function pfcDBOpen() As Boolean
            Try
                ' Any failure returns False. MultipleTax stays 0 when the MULTITAX query fails,
                ' finds no row or reads null.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()

                MultipleTax = 0
                Dim objValue As Object = fncSQL_Value("SELECT MULTITAX FROM SYSTM WHERE KAISYA = :KEY", Xml初期設定.Xml会社)
                If objValue IsNot Nothing AndAlso Not IsDBNull(objValue) Then
                    MultipleTax = CInt(objValue)
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        '************************************************************
        ' データベースの日付・時刻 (yyyyMMdd, HHmmss)
        '************************************************************
        Public Sub pfcGetSysdate()
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            ' Uses the database time, not the PC clock. Converting to Integer drops leading zeros,
            ' so 09:30:15 becomes 93015; when no row is read, both fields keep their old values.
            cmd.CommandText = "SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDD') AS SDATE, TO_CHAR(CURRENT_TIMESTAMP, 'HH24MISS') AS STIME FROM DUAL"
            Using reader As Common.DbDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    mintSYSDATE = CInt(reader("SDATE"))
                    mintSYSDATE_Time = CInt(reader("STIME"))
                End If
            End Using
        End Sub

        '************************************************************
        ' メッセージマスタ: メッセージ intFrom の文言を mstrMsg_1 へ
        '************************************************************
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            ' Cleared first, so any failure leaves an empty message. Only intFrom is looked up.
            mstrMsg_1 = ""
            Try
                Dim objValue As Object = fncSQL_Value("SELECT MSG FROM MSG WHERE MSGNO = :KEY", intFrom)
                If objValue Is Nothing OrElse IsDBNull(objValue) Then
                    Return False
                End If
                mstrMsg_1 = CStr(objValue)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        '************************************************************
        ' 文書管理連番: システムマスタの連番を１つ進めて取得
        '************************************************************
        Public Sub pfcGetRrinrSEQ_999()
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            ' COALESCE treats a null counter as 0, so the first call yields 1. With no SYSTM row
            ' for the company, nothing is updated and the read-back gives Nothing, which CInt
            ' turns into 0.
            cmd.CommandText = "UPDATE SYSTM SET PRINTSEQ = COALESCE(PRINTSEQ, 0) + 1 WHERE KAISYA = :KAISYA"
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.ParameterName = "KAISYA"
            p.Value = Xml初期設定.Xml会社
            cmd.Parameters.Add(p)
            cmd.ExecuteNonQuery()
            mintPrintSEQ_999 = CInt(fncSQL_Value("SELECT PRINTSEQ FROM SYSTM WHERE KAISYA = :KEY", Xml初期設定.Xml会社))
        End Sub

        ''' <summary>
        ''' Binds one parameter named KEY. ExecuteScalar returns the first column of the first row,
        ''' Nothing when there are no rows, and DBNull for a null value.
        ''' </summary>
        Private Function fncSQL_Value(ByVal strSQL As String, ByVal objKey As Object) As Object
            Dim cmd As Common.DbCommand = mcnnMate.CreateCommand()
            cmd.CommandText = strSQL
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.ParameterName = "KEY"
            p.Value = objKey
            cmd.Parameters.Add(p)
            Return cmd.ExecuteScalar()
        End Function

        '************************************************************
        ' ＣＳＶ(ＰＤＦ)書出しファイルの選択
        '************************************************************
        Public Sub pfcCSV_Write_Main()
            ' Cleared first, so the file name is empty for every status except 0.
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog()
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 2
                    ElseIf Not dlg.FileName.ToUpper().EndsWith(mstrCSV_Write_Filter_Chk.ToUpper()) Then
                        mintCSV_Write_Status = 1
                    Else
                        mstrCSV_Write_File_Name = dlg.FileName
                        mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                        mintCSV_Write_Status = 0
                    End If
                End Using
            Catch ex As Exception
                ' Errors from the dialog become status 9 rather than an exception.
                mintCSV_Write_Status = 9
            End Try
        End Sub

        '************************************************************
        ' ＣＳＶ１行書込み (blnAppend = False で新しく始める)
        '************************************************************
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                ' Opening with blnAppend False creates or empties the file, and True appends. A
                ' text already ending in vbCrLf is not given a second one.
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    If strText.EndsWith(vbCrLf) Then
                        sw.Write(strText)
                    Else
                        sw.Write(strText & vbCrLf)
                    End If
                End Using
            Catch ex As Exception
                ' Logged whatever the LOG setting, with "CSV " and the file path in the SQL field.
                psbログ出力ERR(strPGMID, "CSV " & mstrCSV_Write_File_Name, ex)
                Return False
            End Try
            Return True
        End Function

        '************************************************************
        ' ログ出力 (初期設定のLOGが1の時)
        '************************************************************
        Public Sub psbログ出力(ByVal strText As String)
            ' Ordinary logs are written only when LOG is "1"; error logs through psbログ出力ERR are
            ' always written.
            If Xml初期設定.XmlLOG = "1" Then
                psbログ書込(strText)
            End If
        End Sub

        '************************************************************
        ' エラーログ出力 (失敗したSQLとプログラムID)
        '************************************************************
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal objErr As Object)
            ' Line text is "ERR" + program ID, then SQL, then the exception text when one is
            ' given, separated by commas.
            psbログ書込("ERR" & strPGMID & "," & strSQL & If(objErr Is Nothing, "", "," & objErr.ToString()))
        End Sub

        Private Sub psbログ書込(ByVal strText As String)
            Try
                ' One file per day named yyyyMMdd.log. A rooted XmlLOG_PATH replaces mstrPATH in
                ' Path.Combine. Any failure is swallowed, so logging never raises.
                Dim strDir As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
                Directory.CreateDirectory(strDir)
                File.AppendAllText(Path.Combine(strDir, Format(Now, "yyyyMMdd") & ".log"),
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf, Shift_JIS)
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
