''' <summary>
''' Checks what Start sets up and writes, then that a definition whose second radio group reads
''' Dummy,1 presets that group from the command line. Each test asserts between Start and a Quit in
''' Finally, so the dialog closes even when an assertion fails.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_ShowsHeaderKeysAndWritesTheDefinition()
        ' Removing the definition first lets the last assertion prove that Start writes it anew.
        IO.File.Delete(IO.Path.Combine(Folder, "INI", "SK3005_在庫リスト.xml"))
        Start()
        Try
            Assert.Equal("在 庫 リ ス ト", Dlg.CntHP.mcntHP_NAME(0).Trim)
            Assert.Equal("株式会社サンプル商事", Dlg.CntHP.mcntHP_NAME(1))
            Assert.Equal("1", Dlg.CntHP.mcntHP_NAME(8))
            Assert.Equal("FinePrint 2000", Dlg.CntHP.mcntHP_NAME(11))
            Assert.Equal({"終了", "中止", "表示", "即印字", "ＰＤＦ", "ＣＳＶ", "担当者", "設定"},
                         {1, 3, 5, 6, 7, 8, 13, 17}.Select(Function(n) Dlg.CntFP.mcntFPstrB_NAME(n)))
            ' The same key indices whose captions were checked must all be enabled.
            Assert.True({1, 3, 5, 6, 7, 8, 13, 17}.All(Function(n) Dlg.CntFP.mcntFPintF_FUNC(n)))
            Assert.Equal(Format(Now, "yyyy/MM/dd"), Dlg.txt日付From.Text)
            Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "INI", "SK3005_在庫リスト.xml")))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub CommandLine_PresetsRadioGroup2WhereTheDefinitionShowsIt()
        ' A first Start and Quit leaves the definition on disk before it is edited and rewritten
        ' with SJIS.
        Start()
        Quit()
        IO.File.WriteAllText(DefFile, Definition().Replace("<Xmlラジオ2>　Dummy,0,", "<Xmlラジオ2>　Dummy,1,"), SJIS)
        Start()
        Try
            ' The runner's own argument is the command line here: not a number from 1 to 6, so option 6.
            Assert.Equal(Split(Command(), ",")(0), gudtCommandData(1).mstrCommand)
            Assert.True(Dlg.rbn2_6.Visible AndAlso Dlg.rbn2_6.Checked)
            Assert.False(Dlg.rbn2_3.Checked)
        Finally
            Quit()
            ' Deleting the edited definition keeps its changed flag out of later tests.
            IO.File.Delete(DefFile)
        End Try
    End Sub
End Class
