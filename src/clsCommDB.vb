Namespace clsCommDB
    ''' <summary>
    ''' 共通クラス: 共通設定ファイル、データベース接続、メッセージ、ログ、印刷連番、CSV保存ダイアログと書出し。
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>
        ''' 共通設定。XmlSerializer はフィールド名を要素名に使う。
        ''' </summary>
        Public Structure XmlData初期設定
            Dim Xml会社 As String
            Dim Xml店舗 As String
            Dim Xml名称 As String
            Dim Xml端末 As String
            Dim Xml端末名称 As String
            Dim Xml担当者 As String
            Dim Xml複数起動 As String
            Dim Xmlオラクル As String
            Dim XmlCSV_READ_PATH As String
            Dim XmlCSV_READ_PATHLast As String
            Dim XmlCSV_READ_Last As String
            Dim XmlCSV_WRITE_PATH As String
            Dim XmlCSV_WRITE_PATHLast As String
            Dim XmlCSV_WRITE_Last As String
            Dim XmlEXCEL_PATH As String
            Dim XmlPDF_PATH As String
            Dim XmlLOG_PATH As String
            Dim XmlLOG As String
            Dim Xml端末Level As String
            Dim Xml担当Level As String
            Dim XmlメンテMode As String
            Dim Xml実行チェック As String
            Dim XmlSuperPassWord As String
            Dim XmlPrintNo As String
            Dim Xml検索 As String
            Dim Xml処理店舗 As String
            Dim Xmlプリンター As String
            Dim Xml週開始曜日 As String
            Dim Xml下代表示 As String
        End Structure

        ''' <summary>
        ''' Base folder; the settings, pid, log and CSV paths are built from it, so it must be set
        ''' before pfc共通開始.
        ''' </summary>
        Public mstrPATH As String
        Public Xml初期設定 As XmlData初期設定
        Public mcnnMate As OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public mbln起動終了No_Log As Boolean
        ''' <summary>
        ''' Loaded from XmlPrintNo at start and written back by psb共通終了.
        ''' </summary>
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>
        ''' Result of pfcCSV_Write_Main; only 0 leaves a usable mstrCSV_Write_File_Name for
        ''' pfcCSV_Write_Item.
        ''' </summary>
        Public mintCSV_Write_Status As Integer

        Private Const mstr初期設定_File As String = "\INI\SK_初期設定.xml"
        Private Const mstr起動中_File As String = "\INI\SK_起動中.pid"
        Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' One serializer serves both the read at start and the write at the end.
        ''' </summary>
        Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData初期設定))

        '共通設定を読み込む。読めない時、または複数起動が許されず起動中の時は False
        Public Function pfc共通開始(ByVal objDummy As Object) As Boolean
            Try
                Using Reader As New System.IO.StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(Reader), XmlData初期設定)
                End Using
            Catch ex As Exception
                Return False
            End Try
            ' Val yields 0 for text that is not a number.
            mintPrintSEQ_999 = Val(Xml初期設定.XmlPrintNo)
            ' Only a value of 0 enforces a single running copy through the pid file.
            If Val(Xml初期設定.Xml複数起動) = 0 Then
                Dim strPid As String = mstrPATH & mstr起動中_File
                ' A leftover pid file from a process that has exited does not block start; it is
                ' overwritten below.
                If System.IO.File.Exists(strPid) AndAlso fnc起動中(System.IO.File.ReadAllText(strPid)) Then
                    Return False
                End If
                ' psb共通終了 deletes this file again.
                System.IO.File.WriteAllText(strPid, CStr(System.Diagnostics.Process.GetCurrentProcess.Id))
            End If
            Return True
        End Function

        Private Function fnc起動中(ByVal strPid As String) As Boolean
            Try
                ' A non-numeric pid or an id with no running process throws, and both count as not
                ' running.
                Return Not System.Diagnostics.Process.GetProcessById(CInt(strPid)).HasExited
            Catch ex As Exception
                Return False
            End Try
        End Function

        'データベースのオープン
        Public Function pfcDBOpen() As Boolean
            Try
                ' Xmlオラクル holds the connection string.
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'データベースの日付と時刻
        Public Sub pfcGetSysdate()
            Using cmd As New OracleCommand("SELECT TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDDHH24MISS')", mcnnMate)
                Dim strNow As String = CStr(cmd.ExecuteScalar())
                ' The first eight characters form the date as an integer; the rest is HHMMSS, so
                ' 09:30:05 becomes 93005.
                mintSYSDATE = CInt(strNow.Substring(0, 8))
                mintSYSDATE_Time = CInt(strNow.Substring(8))
            End Using
        End Sub

        'メッセージの取得
        Public Function FncGET_MSG(ByVal intMsgNo1 As Integer, ByVal intMsgNo2 As Integer) As Boolean
            Try
                Using cmd As New OracleCommand("SELECT MSG1 FROM MSG WHERE MSGNO = :MSGNO", mcnnMate)
                    cmd.Parameters.AddWithValue("MSGNO", intMsgNo1)
                    Dim objMsg As Object = cmd.ExecuteScalar()
                    ' No matching row gives Nothing and False, leaving mstrMsg_1 unchanged.
                    If objMsg Is Nothing Then Return False
                    mstrMsg_1 = CStr(objMsg)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        'ログファイルへの追記
        Private Sub subログ出力(ByVal strLine As String)
            ' Path.Combine uses XmlLOG_PATH alone when it is absolute; the folder is created if it
            ' is missing.
            Dim strFolder As String = System.IO.Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
            System.IO.Directory.CreateDirectory(strFolder)
            ' Each line is a timestamp, a comma and the text, appended in Shift_JIS.
            System.IO.File.AppendAllText(System.IO.Path.Combine(strFolder, "SK_LOG.txt"), Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strLine & vbNewLine, Shift_JIS)
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal objDummy As Object)
            subログ出力(strPGMID & ",ERR," & strSQL)
        End Sub

        '共通設定の書き戻しと終了ログ
        Public Sub psb共通終了()
            ' The sequence is copied into the settings before they are written back.
            Xml初期設定.XmlPrintNo = CStr(mintPrintSEQ_999)
            Using Writer As New System.IO.StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
                serializer.Serialize(Writer, Xml初期設定)
            End Using
            ' Removing the pid file lets the next start pass the check in pfc共通開始.
            System.IO.File.Delete(mstrPATH & mstr起動中_File)
            subログ出力(IIf(mbln起動終了No_Log, "正常終了", "終了"))
        End Sub

        '印刷連番を 1～999 で進める
        Public Sub subPrintSEQ_Next()
            ' Wraps from 999 back to 1: 998 gives 999, 999 gives 0 + 1 = 1, and a starting 0 gives
            ' 1.
            mintPrintSEQ_999 = mintPrintSEQ_999 Mod 999 + 1
        End Sub

        '保存ダイアログ 0:処理続行 1:キャンセル 2:例外 3:不整合
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    ' Relative paths resolve under mstrPATH; after a save, mstrCSV_Write_Path
                    ' holds an absolute folder, which Combine then uses as is.
                    dlg.InitialDirectory = System.IO.Path.Combine(mstrPATH, mstrCSV_Write_Path)
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return
                    End If
                    ' Kept for pfcCSV_Write_Item, which writes every line to this name.
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                ' GetExtension includes the dot, so mstrCSV_Write_Filter_Chk must too (for example
                ' ".csv"); the comparison ignores case.
                If UCase(System.IO.Path.GetExtension(mstrCSV_Write_File_Name)) <> UCase(mstrCSV_Write_Filter_Chk) Then
                    mintCSV_Write_Status = 3
                    Return
                End If
                ' Remembers the chosen folder as the starting folder for the next dialog.
                mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 2
            End Try
        End Sub

        'CSVへ1行書出し(False:新規 True:追加)
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strItem As String) As Boolean
            Try
                ' Opens and closes the file for every line; pass False for the first line to
                ' create or overwrite the file, and True after that.
                Using Writer As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    Writer.WriteLine(strItem)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
