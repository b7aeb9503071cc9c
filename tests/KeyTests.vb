''' <summary>
''' Drives the program by keys and typed entries, then checks its error flag, guide messages, focus,
''' header names, settings and output files. Each test calls Start, acts, and calls Quit in Finally,
''' so a failed assertion still ends the program before the next test starts it again. Tests that
''' change the settings file, the definitions file or the tables put them back in Finally after
''' Quit, so nothing the program writes as it ends lands on the restored state. Key numbers follow
''' Driver: 13 and 17 are Shift+F1 and Shift+F5.
''' </summary>
Public Class KeyTests
    <Fact>
    Public Sub F3_PutsTheInitialValuesBackAfterAWrongRange()
        Start()
        Try
            ' From 5 above To 3 is a wrong range. Leaving the To box sets the error flag and the
            ' range guide message.
            Type(Dlg.txt委託From, "5")
            Type(Dlg.txt委託To, "3")
            Assert.True(Dlg.mblnERR_On)
            Assert.StartsWith("委託を設定してください。", Dlg.CntFP.mcntFPstrMsg)
            ' F3 puts both boxes back to their initial 0 and 9 and clears the flag.
            Key(3)
            Assert.Equal({"0", "9"}, {Dlg.txt委託From.Text, Dlg.txt委託To.Text})
            Assert.False(Dlg.mblnERR_On)
            Assert.Equal(101, CInt(Dlg.ActiveControl.Tag))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub WrongDate_ShowsTheGuide_AndOutputKeysRefuseWithMessage17()
        Start()
        Try
            ' 30 February does not exist, yet the box still shows it with slashes; the guide
            ' message marks it as refused.
            Type(Dlg.txt年月日From, "20260230")
            Assert.Equal("2026/02/30", Dlg.txt年月日From.Text)
            Assert.StartsWith("仕入期間を設定してください。", Dlg.CntFP.mcntFPstrMsg)
            ' F5 must refuse the wrong date with a message and open no preview form.
            Key(5)
            Assert.Equal("入力内容に誤りがあります。確認してください。", Dlg.CntFP.mcntFPstrMsg)
            Assert.DoesNotContain(OpenForms(), Function(f) TypeOf f Is mFrmRptPrint)
            Type(Dlg.txt年月日From, "20260228")
            Assert.False(Dlg.mblnERR_On)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ShiftF1_ChangesTheStaff_AndF1KeepsItOverARestart()
        Start()
        Try
            ' Shift+F1 opens the staff list. The test selects the entry whose text is 7 and
            ' confirms it.
            Key(13)
            Dim f = WaitForm(Of FrmMs_Get.mFrmMs_Get)()
            f.Invoke(Sub()
                         Dim lst = CType(f.Controls("lstMs"), ListView)
                         lst.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "7").Selected = True
                         CType(f.Controls("btnOK"), Button).PerformClick()
                     End Sub)
            Settle()
            Assert.Equal("7", Dlg.CntHP.mcntHP_NAME(8))
            ' F1 writes the chosen staff into the settings file, and the next Start reads it back.
            Quit()
            Assert.Contains("<Xml担当者>7</Xml担当者>", IO.File.ReadAllText(IniFile, SJIS))
            Start()
            Assert.Equal("7", Dlg.CntHP.mcntHP_NAME(8))
        Finally
            Quit()
            Setting("Xml担当者", "1")
        End Try
    End Sub

    <Fact>
    Public Sub ShiftF5_ChangesThePrinter_ForF6AndTheNextStart()
        Dim strSpool = IO.Path.Combine(Folder, "spool", "TestPrinter")
        ' The spool folder is cleared so that Assert.Single counts only the PDF this run prints.
        If IO.Directory.Exists(strSpool) Then IO.Directory.Delete(strSpool, True)
        Start()
        Try
            ' Shift+F5 opens the settings form, where the printer is chosen by name.
            Key(17)
            Dim f = WaitForm(Of FrmSK3005_設定)()
            f.Invoke(Sub()
                         f.Controls("cmbPrinter").Text = "TestPrinter"
                         CType(f.Controls("btnOK"), Button).PerformClick()
                     End Sub)
            Settle()
            Assert.Equal("TestPrinter", Dlg.CntHP.mcntHP_NAME(11))
            ConfirmLists()
            Key(6)
            Assert.Single(IO.Directory.GetFiles(strSpool, "*.pdf"))
            Quit()
            Start()
            Assert.Equal("TestPrinter", Dlg.CntHP.mcntHP_NAME(11))
        Finally
            Quit()
            IO.File.Delete(DefFile)
        End Try
    End Sub

    <Fact>
    Public Sub NoData_ShowsMessage39()
        Start()
        Try
            ' The range 9 to 9 gives no data, so F8 shows a message box and no save dialog.
            Type(Dlg.txt委託From, "9")
            Type(Dlg.txt委託To, "9")
            ConfirmLists()
            Key(8)
            Dim f = WaitForm(Of Form)("MessageBoxForm")
            Assert.Equal("抽出結果、該当するデータがありません。", MessageText(f))
            f.Invoke(Sub() f.Close())
            Settle()
            Assert.DoesNotContain(OpenForms(), Function(x) x.GetType().Name = "DialogForm")
            ' The closed message box is finalized without laying out the dialog from the finalizer thread.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub FailedSql_IsLogged_AndAFailedWorkTableWriteIsRolledBack()
        Dim strLog = IO.Path.Combine(Folder, "LOG", "SK_LOG.txt")
        ' The log is removed first so that only this run's lines are searched.
        IO.File.Delete(strLog)
        ' With SYOHN renamed away, the first F8 query fails.
        Sql("DELETE FROM TANAKAN; ALTER TABLE SYOHN RENAME TO SYOHN_X")
        Start()
        Try
            ConfirmLists()
            ' Each pass presses F8, accepts the error box, then changes the tables for the next
            ' pass. After the first, SYOHN is back and TANAKAN is missing, so the second F8 fails
            ' writing the work table. After the second, both tables are back.
            For Each strSQL In {"ALTER TABLE SYOHN_X RENAME TO SYOHN; ALTER TABLE TANAKAN RENAME TO TANAKAN_X", "ALTER TABLE TANAKAN_X RENAME TO TANAKAN"}
                Key(8)
                Dim f = WaitForm(Of Form)("MessageBoxForm")
                ' Setting DialogResult closes the modal box, as pressing OK does.
                f.Invoke(Sub() f.DialogResult = DialogResult.OK)
                WaitFor(Function() Not f.Visible)
                Settle()
                Sql(strSQL)
            Next
            Assert.Contains(IO.File.ReadAllLines(strLog, SJIS), Function(l) l.Contains(",SK3005,ERR,") AndAlso l.Contains("FROM SYOHN A"))
            ' The failed work-table write was rolled back, so the next run can begin its transaction.
            Assert.Contains(Csv(), Function(l) l.StartsWith("99999,"))
        Finally
            ' IF EXISTS lets this restore run whichever pass stopped the test.
            Sql("ALTER TABLE IF EXISTS SYOHN_X RENAME TO SYOHN; ALTER TABLE IF EXISTS TANAKAN_X RENAME TO TANAKAN")
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub FixedStore_IsTheOnlyStoreOutput()
        ' Setting returns the old value, which is written back after Quit.
        Dim strOld = Setting("Xml処理店舗", "2")
        ' Start(False) answers no store list, since the setting fixes the store.
        Start(False)
        Try
            Assert.True(Dlg.txt店舗From.ReadOnly)
            ConfirmLists()
            Assert.Equal({"2", "99999"}, Csv().Skip(3).Select(Function(l) Split(l, ",")(0)).Distinct())
        Finally
            Quit()
            Setting("Xml処理店舗", strOld)
        End Try
    End Sub

    <Fact>
    Public Sub SaveDialog_CancelAndOtherExtension_AreReported()
        Start()
        Try
            ConfirmLists()
            ' The first F8 is cancelled in the save dialog. The second names a .txt file, which
            ' must be refused and not written.
            Key(8)
            Dim f = WaitForm(Of Form)("DialogForm")
            f.Invoke(Sub() Find(Of Button)(f, Function(b) b.Text = "Cancel").PerformClick())
            Settle()
            Assert.Equal("キャンセルしました。", Dlg.CntFP.mcntFPstrMsg)
            Key(8)
            SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "sk3005.txt"))
            Assert.Equal("ファイルを書き出せませんでした。", Dlg.CntFP.mcntFPstrMsg)
            Assert.False(IO.File.Exists(IO.Path.Combine(IO.Path.GetTempPath(), "sk3005.txt")))
        Finally
            Quit()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the text of Mono's message box form from its private field by reflection.
    ''' </summary>
    Private Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function
End Class
