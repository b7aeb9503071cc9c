' マスタークラス(店舗・部門・担当者・システム・名称・商品・棚卸しワーク・メーカー)
' 値はすべて :NAME のパラメータで渡す。SQL エラーは共通クラスのエラーログに出力する。
Friend Module modMaster

    ''' <summary>SQL を実行する。dtb が Nothing なら更新系、それ以外は結果を dtb へ。objP は 名前, 値 の組。</summary>
    Friend Function fncMaster_Exec(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal dtb As DataTable, ByVal ParamArray objP() As Object) As Boolean
        ' Any failure is logged with the SQL text and reported only as False.
        Try
            Using cmd As New OracleCommand(strSQL, cnn)
                ' Reads objP as name, value pairs: four elements bind names at indices 0 and 2
                ' with the values after them; an odd last element is skipped.
                For intI As Integer = 0 To objP.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(objP(intI)), objP(intI + 1))
                Next
                ' Nothing selects ExecuteNonQuery; otherwise the rows are loaded into the caller's
                ' table.
                If dtb Is Nothing Then
                    cmd.ExecuteNonQuery()
                Else
                    Using rdr As OracleDataReader = cmd.ExecuteReader()
                        ' Load adds the reader's columns and rows to dtb.
                        dtb.Load(rdr)
                    End Using
                End If
            End Using
            Return True
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>先頭行を返す(該当なし・エラー時は Nothing)。</summary>
    Friend Function fncMaster_Row(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray objP() As Object) As DataRow
        Dim dtb As New DataTable
        ' A failed query and a query with no rows both give Nothing, so callers cannot tell them
        ' apart; which row comes first depends on the SQL's ordering.
        If fncMaster_Exec(cnn, strSQL, dtb, objP) AndAlso dtb.Rows.Count > 0 Then Return dtb.Rows(0)
        Return Nothing
    End Function

End Module

Namespace clsTENPO
    ''' <summary>
    ''' Callers set the connection, company and code before calling fncTENPO_Check; True means the
    ''' store exists.
    ''' </summary>
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintCD As Integer

        '店舗の存在チェック
        Public Function fncTENPO_Check() As Boolean
            Return fncMaster_Row(mcnnMate, "SELECT CD FROM TENPO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKAISYA, "CD", mintCD) IsNot Nothing
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Public Structure udtSYSTM
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer       '期首月
            Dim mintSIME As Integer         '締日(0/31 = 月末)
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Element 0 is both the input (the company) and the output of fncシステム_get.
        ''' </summary>
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' ReDim also zeroes the company, so set it again before calling fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        'mintKAISYA のシステムマスターを取得
        Public Function fncシステム_get() As Boolean
            Dim row As DataRow = fncMaster_Row(mcnnMate, "SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", "KAISYA", mudtSYSTM(0).mintKAISYA)
            If row Is Nothing Then Return False
            ' Row values are converted implicitly to Integer, so HAJIME and SIME must be non-null
            ' numbers.
            mudtSYSTM(0).mintHAJIME = row("HAJIME")
            mudtSYSTM(0).mintSIME = row("SIME")
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Public Structure udtSNAME
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mdecVALUE1 As Decimal
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As udtSNAME
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        ''' <summary>
        ''' Starts empty and keeps the last name found when a later lookup fails.
        ''' </summary>
        Public mstrSname_Name As String = ""

        'その他名(VALUE1)の取得。ここで指定した会社は名称チェックの会社にもなる
        Public Function fncその他名_get() As Boolean
            ' Copying the company here makes later fncSname_Check calls use it as well.
            mintKaisya = mudtSNAME(0).mintKAISYA
            Dim row As DataRow = fncSNAME_Row(mintKaisya, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
            If row Is Nothing Then Return False
            ' VALUE1 is converted implicitly to Decimal and must be non-null.
            mudtSNAME(0).mdecVALUE1 = row("VALUE1")
            Return True
        End Function

        '名称の取得(mintKaisya, mintMain, mlngSub)
        Public Function fncSname_Check() As Boolean
            ' The keys come from the separate fields, not from mudtSNAME.
            Dim row As DataRow = fncSNAME_Row(mintKaisya, mintMain, mlngSub)
            If row Is Nothing Then Return False
            ' ToString turns a null name into an empty string.
            mstrSname_Name = row("NM").ToString
            Return True
        End Function

        Private Function fncSNAME_Row(ByVal intKaisya As Integer, ByVal intMain As Integer, ByVal lngSub As Long) As DataRow
            ' Shared by both lookups; each takes the column it needs from the same row.
            Return fncMaster_Row(mcnnMate, "SELECT NM, VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB",
                                 "KAISYA", intKaisya, "MAIN", intMain, "SUB", lngSub)
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Public Structure udtSYOHN
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mintMAKER As Integer
            Dim mintBUMON As Integer
            Dim mstrHINBAN As String
            Dim mintCOLONO As Integer
            Dim mintSIZENO As Integer
            Dim mstrCOLOR As String
            Dim mstrSSIZE As String
            Dim mintKISETU As Integer
            Dim mstrNM As String
            Dim mdecUKIN As Decimal
            Dim mdecDKIN As Decimal
            Dim mintSSDATE As Integer
        End Structure
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Single element: fnc商品_get reads the key fields from it and fills in the rest.
        ''' </summary>
        Public mudtSYOHN(0) As udtSYOHN

        Public Sub sub商品_Clear_All()
            ReDim mudtSYOHN(0)
        End Sub

        '会社・店舗・JAN の商品を取得
        Public Function fnc商品_get() As Boolean
            ' The key is company, store and the Long code; the other fields stay as they were when
            ' no row matches.
            Dim row As DataRow = fncMaster_Row(mcnnMate, "SELECT * FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                                               "KAISYA", mudtSYOHN(0).mintKAISYA, "TENPO", mudtSYOHN(0).mintTENPO, "CD", mudtSYOHN(0).mlngCD)
            If row Is Nothing Then Return False
            ' Text columns go through ToString, so nulls become empty strings; numeric columns
            ' convert implicitly and must be non-null.
            With mudtSYOHN(0)
                .mintMAKER = row("MAKER")
                .mintBUMON = row("BUMON")
                .mstrHINBAN = row("HINBAN").ToString
                .mintCOLONO = row("COLONO")
                .mintSIZENO = row("SIZENO")
                .mstrCOLOR = row("COLOR").ToString
                .mstrSSIZE = row("SSIZE").ToString
                .mintKISETU = row("KISETU")
                .mstrNM = row("NM").ToString
                .mdecUKIN = row("UKIN")
                .mdecDKIN = row("DKIN")
                .mintSSDATE = row("SSDATE")
            End With
            Return True
        End Function
    End Class
End Namespace

Namespace clsTANAKAN
    Public Class mclsTANAKAN
        Public mcnnMate As OracleConnection
        Public mtrnOracle As OracleTransaction     '呼出し元が開始・コミット・ロールバックする
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer                '端末
        Public mintTTENPO As Integer
        Public mintTBUMON As Integer
        Public mlngTJAN As Long
        Public mintTYOU As Integer
        Public mintTANA As Integer

        'この端末のワークを削除
        Public Function FncTANAKAN_Delete() As Boolean
            ' Clears the work rows for this company, store and terminal, the same triple that 集計明細
            ' uses to filter by stocktake work.
            Return fncTANAKAN_Exec("DELETE FROM TANAKAN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND TNMTNO = :TNMTNO")
        End Function

        'ワーク1行の登録
        Public Function fncTANAKAN_Insert_JAN() As Boolean
            ' Inserts one row built from the current field values, so set all of them before each
            ' call.
            Return fncTANAKAN_Exec("INSERT INTO TANAKAN (KAISYA, TENPO, TNMTNO, TTENPO, TBUMON, TJAN, TYOU, TANA) " &
                                   "VALUES (:KAISYA, :TENPO, :TNMTNO, :TTENPO, :TBUMON, :TJAN, :TYOU, :TANA)")
        End Function

        Private Function fncTANAKAN_Exec(ByVal strSQL As String) As Boolean
            ' Both statements bind the same full list of nine named values taken from the fields.
            Return fncMaster_Exec(mcnnMate, strSQL, Nothing, "KAISYA", mintKAISYA, "TENPO", mintTENPO, "TNMTNO", mintTNMTNO, "TTENPO", mintTTENPO,
                                  "TBUMON", mintTBUMON, "TJAN", mlngTJAN, "TYOU", mintTYOU, "TANA", mintTANA)
        End Function
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrMaker_Name As String = ""

        'メーカー名の取得
        Public Function fncMaker_Check() As Boolean
            ' Returns True and sets the name when the maker exists; a null name becomes an empty
            ' string.
            Dim row As DataRow = fncMaster_Row(mcnnMate, "SELECT NM FROM MAKER WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKaisya, "CD", mintCd)
            If row Is Nothing Then Return False
            mstrMaker_Name = row("NM").ToString
            Return True
        End Function
    End Class
End Namespace
