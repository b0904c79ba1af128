Imports System.Text

''' <summary>
''' The start: settings, database, system master and options, the screen definition, the window.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The definition file lives under the test run's base folder, so the tests below can delete or
    ''' rewrite it there, and a start writes it again when it is absent.
    ''' </summary>
    Private ReadOnly mstrDefinition As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "H2543LP_商品消化率CSV出力.xml")

    <Fact>
    Public Sub Start_WritesTheDefinitionAndShowsTheDefaults()
        ' Deleting the file first makes the start write a fresh definition, which the first
        ' assertion then looks for.
        File.Delete(mstrDefinition)
        WithProgram(Sub(frm)
                        Assert.True(File.Exists(mstrDefinition))
                        Assert.Equal("商品消化率ＣＳＶ出力", frm.CntHP.mcntHP_NAME(0))
                        Assert.Equal("H2543LP", frm.CntHP.mcntHP_NAME(1))
                        ' The period box shows the date with slashes; stripping them lets it
                        ' compare with the current year and month followed by 01.
                        Assert.Equal(Format(Today, "yyyyMM") & "01", Replace(frm.txt売上期間.Text, "/", ""))
                        Assert.Equal("0件", frm.lbl選択件数_店舗.Text)
                        Assert.Equal("0件", frm.lbl選択件数_品番.Text)
                        Assert.True(frm.rbn_商品コード.Checked)
                        Assert.True(frm.rbn_在庫あり.Checked)
                        ' The mcntFPintF_FUNC entries at indexes 1, 3, 5, 12 and 17 are compared
                        ' as one array, and only index 5 is expected False.
                        Assert.Equal({True, True, False, True, True}, {1, 3, 5, 12, 17}.Select(Function(k) frm.CntFP.mcntFPintF_FUNC(k)).ToArray())
                    End Sub)
    End Sub

    <Fact>
    Public Sub SecondStart_ReadsTheDefinitionBack()
        OnUi(Sub()
                 StartProgram().Close()
                 ' The definition is read and written back as Shift_JIS. Any other encoding would
                 ' garble the Japanese title, and the Replace would then miss it.
                 Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
                 File.WriteAllText(mstrDefinition, File.ReadAllText(mstrDefinition, sjis).Replace("商品消化率ＣＳＶ出力", "消化率テスト"), sjis)
                 ' The second start finds the edited file and must take its title from it rather
                 ' than write the default again.
                 Dim frm As frmH2543LP = StartProgram()
                 Try
                     Assert.Equal("消化率テスト", frm.CntHP.mcntHP_NAME(0))
                 Finally
                     frm.Close()
                     ' The edited definition is deleted so that later starts write the default
                     ' title afresh.
                     File.Delete(mstrDefinition)
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub Start_ReadsTheOptionsOfSNAME999()
        OnUi(Sub()
                 ' Emptying SNAME first leaves the three MAIN 999 rows below as the only options
                 ' the start can read.
                 ClearRows()
                 Rows("SNAME(KAISYA, MAIN, SUB, NM, VALUE1, VALUE2)",
                      New Object() {1, 999, 23, "", 1, 0}, New Object() {1, 999, 27, "", 1, 0}, New Object() {1, 999, 302, "", 1, 2})
                 StartProgram().Close()
                 Assert.Equal({False, True}, {gblnUse, gblnInAllTenpo})
                 Assert.Equal({1, 2}, {gintRound原価, gintRound売価})

                 ' With no SNAME rows at all, the same globals are checked again to show the
                 ' values a start takes when the options are missing.
                 ClearRows()
                 StartProgram().Close()
                 Assert.Equal({True, False}, {gblnUse, gblnInAllTenpo})
                 Assert.Equal({0, 0}, {gintRound原価, gintRound売価})
             End Sub)
    End Sub

    <Fact>
    Public Sub Start_WithoutTheSystemMaster_SaysSoAndFails()
        OnUi(Sub()
                 Sql("DELETE FROM SYSTM WHERE KAISYA = :P1", 1)
                 Try
                     ' Rerunning the module's type initializer resets its shared state. The
                     ' database is then opened by hand, because fncStartMain is called directly
                     ' instead of through the window.
                     GetType(ModH2543LP_Main).TypeInitializer.Invoke(Nothing, Nothing)
                     gobjCommDB.mstrPATH = AppDomain.CurrentDomain.BaseDirectory
                     gobjCommDB.pfc共通開始(Nothing)
                     gobjCommDB.pfcDBOpen()
                     Dim strSeen As String = ""
                     ' The handler is armed before fncStartMain, so its timer can close the
                     ' message box while the call waits on it.
                     WhenMessage(Sub(strText) strSeen = strText)
                     Assert.False(fncStartMain())
                     Assert.Contains("システムマスター情報の取得に失敗しました", strSeen)
                     gobjCommDB.mcnnMate.Close()
                 Finally
                     ' The system master row goes back even when an assertion fails, so later
                     ' starts find it.
                     Rows("SYSTM(KAISYA, HASU, HAJIME, SIME)", New Object() {1, 0, 3, 31})
                 End Try
             End Sub)
    End Sub

    ''' <summary>
    ''' Exit (F1): the staff, level and last CSV folder go back into the settings file.
    ''' </summary>
    <Fact>
    Public Sub Exit_SavesTheSettings()
        OnUi(Sub()
                 Dim strSettings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "初期設定.xml")
                 Dim strKept As String = File.ReadAllText(strSettings)
                 Try
                     ' Setting the level to 3 lets the saved file show the exit's own write-back,
                     ' distinct from the original 9.
                     File.WriteAllText(strSettings, strKept.Replace("<Xml担当Level>9<", "<Xml担当Level>3<"))
                     Dim frm As frmH2543LP = StartProgram()
                     ' The connection is kept here, because after the exit gobjCommDB is Nothing
                     ' and the connection could not be reached through it.
                     Dim cnn As Oracle.DataAccess.Client.OracleConnection = gobjCommDB.mcnnMate
                     gstrIniCSV_WRITE_PATHLast = "/tmp/h2543lp-last"
                     frm.CntFP.cntFkey_Down_Chk(1)
                     Dim strSaved As String = File.ReadAllText(strSettings)
                     Assert.Contains("<XmlCSV_WRITE_PATHLast>/tmp/h2543lp-last</XmlCSV_WRITE_PATHLast>", strSaved)
                     Assert.Contains("<Xml担当者>00001</Xml担当者>", strSaved)
                     Assert.Contains("<Xml担当Level>3</Xml担当Level>", strSaved)
                     Assert.Equal(ConnectionState.Closed, cnn.State)
                     Assert.Null(gobjCommDB)
                 Finally
                     ' The original settings text is restored whatever the outcome.
                     File.WriteAllText(strSettings, strKept)
                 End Try
             End Sub)
    End Sub

End Class
