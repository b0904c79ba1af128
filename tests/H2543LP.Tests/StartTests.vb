Imports System.Text

''' <summary>
''' J1 start: settings, database, system master and options, the screen definition, the window.
''' </summary>
Public Class StartTests

    Private ReadOnly mstrDefinition As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "H2543LP_商品消化率CSV出力.xml")

    <Fact>
    Public Sub Start_WritesTheDefinitionAndShowsTheDefaults()
        OnUi(Sub()
                 File.Delete(mstrDefinition)
                 Dim frm As frmH2543LP = StartProgram()
                 Try
                     Assert.True(File.Exists(mstrDefinition))
                     Assert.Equal("商品消化率ＣＳＶ出力", frm.CntHP.mcntHP_NAME(0))
                     Assert.Equal("H2543LP", frm.CntHP.mcntHP_NAME(1))
                     Assert.Equal(Format(Today, "yyyyMM") & "01", Replace(frm.txt売上期間.Text, "/", ""))
                     Assert.Equal("0件", frm.lbl選択件数_店舗.Text)
                     Assert.Equal("0件", frm.lbl選択件数_品番.Text)
                     Assert.True(frm.rbn_商品コード.Checked)
                     Assert.True(frm.rbn_在庫あり.Checked)
                     Assert.Equal({True, True, False, True, True}, {1, 3, 5, 12, 17}.Select(Function(k) frm.CntFP.mcntFPintF_FUNC(k)).ToArray())
                 Finally
                     frm.Close()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub SecondStart_ReadsTheDefinitionBack()
        OnUi(Sub()
                 StartProgram().Close()
                 Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
                 File.WriteAllText(mstrDefinition, File.ReadAllText(mstrDefinition, sjis).Replace("商品消化率ＣＳＶ出力", "消化率テスト"), sjis)
                 Dim frm As frmH2543LP = StartProgram()
                 Try
                     Assert.Equal("消化率テスト", frm.CntHP.mcntHP_NAME(0))
                 Finally
                     frm.Close()
                     File.Delete(mstrDefinition)
                 End Try
             End Sub)
    End Sub

End Class
