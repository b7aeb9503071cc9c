''' <summary>
''' Runs SK3005 in this process as its Main does, on one STA thread, and acts on its forms as a user does:
''' keys through the F-key panel's buttons, entries in the boxes, answers to the dialogs it opens.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module Driver
    Public Const ConnStr As String = "Host=127.0.0.1;Port=55432;Database=sk3005;Username=postgres"
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly SJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private ReadOnly mqueUI As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private mblnRunning As Boolean
    Private mblnBusy As Boolean
    Private mblnShown As Boolean

    Sub New()
        Control.CheckForIllegalCrossThreadCalls = False
        Dim thr As New Threading.Thread(Sub()
                                            For Each act In mqueUI.GetConsumingEnumerable()
                                                act()
                                            Next
                                        End Sub)
        thr.SetApartmentState(Threading.ApartmentState.STA)
        thr.IsBackground = True
        thr.Start()
    End Sub

    Public ReadOnly Property Dlg As Frmプリント範囲.mFrmプリント範囲
        Get
            Return gFrmプリント範囲
        End Get
    End Property

    ''' <summary>Starts the program with the module's objects new, as at a process start, and waits for its dialog.</summary>
    Public Sub Start(Optional ByVal blnStoreList As Boolean = True)
        mblnRunning = True : mblnShown = False
        mqueUI.Add(Sub()
                       Try
                           gobjCommDB = New clsCommDB.mclsCommDB : gobjTENPO = New clsTENPO.mclsTENPO
                           gobjBUMON = New clsBUMON.mclsBUMON : gobjTANTO = New clsTANTO.mclsTANTO
                           gobjSYSTM = New clsSYSTM.mclsSYSTM : gobjSNAME = New clsSNAME.mclsSNAME
                           gobjSYOHN = New clsSYOHN.mclsSYOHN : gobjTANAKAN = New clsTANAKAN.mclsTANAKAN
                           gFrmMs_Get = New FrmMs_Get.mFrmMs_Get : gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
                           AddHandler gFrmプリント範囲.Shown, Sub() mblnShown = True
                           gFrm集計明細 = New Frm集計明細.mFrm集計明細 : mcnnMate = New Npgsql.NpgsqlConnection
                           gdtbMain = New DataTable : gdtbWork = New DataTable
                           mFrmSK3005.Main()
                       Finally
                           mblnRunning = False
                       End Try
                   End Sub)
        'Visible comes before the dialog has loaded; what is posted after Shown runs once its start is done
        WaitFor(Function() mblnShown)
        Post(Sub() mblnShown = True)
        If blnStoreList Then Pick(Of Frm自由選択.mFrm店舗選択)()
    End Sub

    ''' <summary>F1, then waits for the program to end.</summary>
    Public Sub Quit()
        If Not mblnRunning Then Return
        For Each f In OpenForms().Where(Function(x) x IsNot gFrmプリント範囲 AndAlso x.Modal)
            f.Invoke(Sub() f.Close())
        Next
        Key(1)
        WaitFor(Function() Not mblnRunning)
    End Sub

    Public Sub WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal intSec As Integer = 60)
        Dim datEnd = Now.AddSeconds(intSec)
        Do Until cond()
            If Now > datEnd Then Throw New TimeoutException("SK3005 did not get there")
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Public Function OpenForms() As List(Of Form)
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    'Mono's flag for a form whose Shown has run: before it, Visible is set but the form may not have loaded
    Private ReadOnly mfldShown As Reflection.FieldInfo = GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>Waits for a shown form whose type is T, or whose type name is strType.</summary>
    Public Function WaitForm(Of T As Form)(Optional ByVal strType As String = Nothing) As T
        Dim f As Form = Nothing
        WaitFor(Function()
                    f = OpenForms().FirstOrDefault(Function(x) CBool(mfldShown.GetValue(x)) AndAlso If(strType Is Nothing, TypeOf x Is T, x.GetType().Name = strType))
                    Return f IsNot Nothing
                End Function)
        Return CType(f, T)
    End Function

    Public Function Find(Of T As Control)(ByVal ctlIn As Control, ByVal cond As Func(Of T, Boolean)) As T
        For Each c As Control In ctlIn.Controls
            If TypeOf c Is T AndAlso cond(CType(c, T)) Then Return CType(c, T)
            Dim x = Find(c, cond)
            If x IsNot Nothing Then Return x
        Next
        Return Nothing
    End Function

    ''' <summary>Gives the program an action, as a key or a click does, and settles.</summary>
    Public Sub Post(ByVal act As Action)
        mblnBusy = True
        gFrmプリント範囲.BeginInvoke(Sub()
                                    Try
                                        act()
                                    Finally
                                        mblnBusy = False
                                    End Try
                                End Sub)
        Settle()
    End Sub

    ''' <summary>Waits until the program has done what it was given, or waits for an answer in a form it opened.</summary>
    Public Sub Settle()
        WaitFor(Function() Not mblnBusy OrElse OpenForms().Any(Function(f) f.Modal AndAlso f IsNot gFrmプリント範囲 AndAlso
                    f IsNot gFrm集計明細 AndAlso Not (TypeOf f Is mFrmRptPrint AndAlso gintPrintType <> 1)))
    End Sub

    ''' <summary>Presses key n (1–12 F1–F12, 13–24 Shift+F1–F12) on the F-key panel.</summary>
    Public Sub Key(ByVal n As Integer)
        Post(Sub() CType(Dlg.CntFP.Controls.Find("btnF" & n, True)(0), Button).PerformClick())
    End Sub

    ''' <summary>Types a value into a box and leaves it for the next one.</summary>
    Public Sub Type(ByVal txt As TextBox, ByVal strText As String)
        Post(Sub()
                 Dlg.ActiveControl = txt
                 txt.Text = strText
                 Dlg.ActiveControl = Dlg.txt委託To
                 Dlg.ActiveControl = Dlg.txt委託From
             End Sub)
    End Sub

    ''' <summary>Enters the pick-list field with event code intCode (102 item, 104 brand, 105 season).</summary>
    Public Sub Enter(ByVal intCode As Integer)
        Post(Sub() Dlg.ActiveControl = Find(Of Button)(Dlg, Function(b) Equals(b.Tag, intCode)))
    End Sub

    ''' <summary>Answers an open pick list: ticks only the given codes (all when none are given), then OK.</summary>
    Public Sub Pick(Of T As Frm自由選択.mFrm選択)(ParamArray intCodes() As Integer)
        Dim f = WaitForm(Of T)()
        f.Invoke(Sub()
                     Dim lst = CType(f.Controls("lstSel"), CheckedListBox)
                     For intI = 0 To lst.Items.Count - 1
                         lst.SetItemChecked(intI, intCodes.Length = 0 OrElse intCodes.Contains(CInt(Split(lst.Items(intI).ToString)(0))))
                     Next
                     CType(f.Controls("btnOK"), Button).PerformClick()
                 End Sub)
        WaitFor(Function() Not f.Visible)
        Settle()
    End Sub

    ''' <summary>Answers the save dialog with the given file.</summary>
    Public Sub SaveAs(ByVal strFile As String)
        Dim f = WaitForm(Of Form)("DialogForm")
        f.Invoke(Sub()
                     Find(Of ComboBox)(f, Function(c) c.Text = gobjCommDB.mstrCSV_Write_Name).Text = strFile
                     Find(Of Button)(f, Function(b) b.Text = "Save").PerformClick()
                 End Sub)
        Settle()
    End Sub

    ''' <summary>Opens the brand, item and season lists and confirms them as they stand.</summary>
    Public Sub ConfirmLists()
        Enter(104) : Pick(Of Frm自由選択.mFrmメーカー選択)()
        Enter(102) : Pick(Of Frm自由選択.mFrm部門選択)()
        Enter(105) : Pick(Of Frm自由選択.mFrm季節選択)()
    End Sub

    ''' <summary>F8 into a new file; returns its lines (Shift_JIS).</summary>
    Public Function Csv() As String()
        Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), "sk3005_" & Guid.NewGuid.ToString("N") & ".csv")
        Key(8)
        SaveAs(strFile)
        Return IO.File.ReadAllLines(strFile, SJIS)
    End Function

    Public Function Row(ByVal strLines() As String, ByVal intTenpo As Integer, ByVal lngJan As Long) As String()
        Return strLines.Select(Function(l) Split(l, ",")).Single(Function(c) c(0) = CStr(intTenpo) AndAlso c.Length > 11 AndAlso c(11) = CStr(lngJan))
    End Function

    Public Sub Sql(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection(ConnStr)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function PdfText(ByVal strFile As String) As String
        Dim psi As New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function
End Module

''' <summary>Settings and definition files beside the program, changed for one test and put back after it.</summary>
Public Module Files
    Public ReadOnly IniFile As String = IO.Path.Combine(Folder, "INI", "SK_初期設定.xml")
    Public ReadOnly DefFile As String = IO.Path.Combine(Folder, "INI", "SK3005_在庫リスト.xml")

    ''' <summary>Sets element strName of the settings file; returns the value it had.</summary>
    Public Function Setting(ByVal strName As String, ByVal strValue As String) As String
        Dim strXml = IO.File.ReadAllText(IniFile, SJIS)
        Dim m = Text.RegularExpressions.Regex.Match(strXml, "<" & strName & ">(.*)</" & strName & ">")
        IO.File.WriteAllText(IniFile, strXml.Replace(m.Value, "<" & strName & ">" & strValue & "</" & strName & ">"), SJIS)
        Return m.Groups(1).Value
    End Function

    Public Function Definition() As String
        Return IO.File.ReadAllText(DefFile, SJIS)
    End Function
End Module
