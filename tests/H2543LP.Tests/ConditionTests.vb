Imports Frm店舗選択
Imports Frm品番選択

''' <summary>
''' Choosing the stores and item numbers, the keys, the calendar and 設定.
''' </summary>
Public Class ConditionTests

    ''' <summary>
    ''' Ticks the first and third of three stores: the count label reads "2件", and the codes and
    ''' names come out comma-joined as "1,3" and "本店,三号店". A later cancelled dialog leaves both as
    ''' they were.
    ''' </summary>
    <Fact>
    Public Sub StoreChoice_GivesTheTickedStores_AndCancelKeepsThem()
        ClearRows()
        Rows("TENPO(KAISYA, CD, NM)", New Object() {1, 1, "本店"}, New Object() {1, 2, "二号店"}, New Object() {1, 3, "三号店"})
        WithProgram(Sub(frm)
                        ' The dialog's answer is set up before the click that opens it, so the
                        ' handler runs while the dialog is showing.
                        WhenShown(Of mFrm店舗選択)(Sub(dlg)
                                                    dlg.lstItems.SetItemChecked(0, True)
                                                    dlg.lstItems.SetItemChecked(2, True)
                                                    dlg.btnOK.PerformClick()
                                                End Sub)
                        frm.btn選択_店舗.PerformClick()
                        Assert.Equal("2件", frm.lbl選択件数_店舗.Text)
                        Assert.Equal({"1,3", "本店,三号店"}, {gudt検索条件.strTENPO_CD, gudt検索条件.strTENPO_NM})

                        ' Store 1 is unticked before キャンセル, so the unchanged "1,3" afterwards
                        ' proves that cancelling throws the edit away rather than applying it.
                        WhenShown(Of mFrm店舗選択)(Sub(dlg)
                                                    dlg.lstItems.SetItemChecked(0, False)
                                                    dlg.btnCancel.PerformClick()
                                                End Sub)
                        frm.btn選択_店舗.PerformClick()
                        Assert.Equal("2件", frm.lbl選択件数_店舗.Text)
                        Assert.Equal("1,3", gudt検索条件.strTENPO_CD)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Of ab1, cd2 and ef3, every item but 帽子 is ticked. The item numbers come back upper-cased,
    ''' single-quoted and comma-joined as "'AB1','CD2'", and focus moves to the key panel's F12
    ''' button.
    ''' </summary>
    <Fact>
    Public Sub ItemChoice_GivesAQuotedUpperCaseList_ThenF12()
        ClearRows()
        Rows("SYOHN(KAISYA, TENPO, CD, NM, HINBAN)", New Object() {1, 1, 4901L, "シャツ", "ab1"},
             New Object() {1, 1, 4902L, "パンツ", "cd2"}, New Object() {1, 1, 4903L, "帽子", "ef3"})
        WithProgram(Sub(frm)
                        WhenShown(Of mFrm品番選択)(Sub(dlg)
                                                    ' Rows are ticked by their shown text, not by
                                                    ' position.
                                                    For i As Integer = 0 To dlg.lstItems.Items.Count - 1
                                                        dlg.lstItems.SetItemChecked(i, Not dlg.lstItems.Items(i).ToString.Contains("帽子"))
                                                    Next
                                                    dlg.btnOK.PerformClick()
                                                End Sub)
                        frm.btn選択_品番.PerformClick()
                        Assert.Equal("2件", frm.lbl選択件数_品番.Text)
                        Assert.Equal("'AB1','CD2'", gudt検索条件.strHINBAN_CD)
                        Assert.Same(frm.CntFP.btn12, frm.CntFP.ActiveControl)
                    End Sub)
    End Sub

    ''' <summary>
    ''' F3 clears the store choice and puts the output target back to 在庫あり. Shift followed by F5
    ''' opens 設定.
    ''' </summary>
    <Fact>
    Public Sub Keys_ShiftShowsTheRightHandSet_AndF3ClearsTheChoice()
        ClearRows()
        Rows("TENPO(KAISYA, CD, NM)", New Object() {1, 1, "本店"})
        WithProgram(Sub(frm)
                        WhenShown(Of mFrm店舗選択)(Sub(dlg)
                                                    dlg.lstItems.SetItemChecked(0, True)
                                                    dlg.btnOK.PerformClick()
                                                End Sub)
                        frm.btn選択_店舗.PerformClick()
                        ' すべて is chosen first so that F3's reset to 在庫あり can be seen.
                        frm.rbn_すべて.Checked = True
                        Assert.Equal("1件", frm.lbl選択件数_店舗.Text)

                        Raise(frm, "OnKeyDown", New KeyEventArgs(Keys.F3))
                        Assert.Equal("0件", frm.lbl選択件数_店舗.Text)
                        Assert.Equal("", gudt検索条件.strTENPO_CD)
                        Assert.True(frm.rbn_在庫あり.Checked)

                        Dim blnSettings As Boolean = False
                        WhenShown(Of frmH2543LP_設定)(Sub(dlg)
                                                        blnSettings = True
                                                        dlg.btnCancel.PerformClick()
                                                    End Sub)
                        ' F5 with Shift held acts as function key 17, the same key that
                        ' Settings_OKStoresThePrinter_CancelChangesNothing drives directly through
                        ' cntFkey_Down_Chk(17). The final key-up releases Shift.
                        Raise(frm, "OnKeyDown", New KeyEventArgs(Keys.ShiftKey Or Keys.Shift))
                        Raise(frm, "OnKeyDown", New KeyEventArgs(Keys.F5 Or Keys.Shift))
                        Raise(frm, "OnKeyUp", New KeyEventArgs(Keys.ShiftKey))
                        Assert.True(blnSettings)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Focus on each control puts its own guide text into the key panel's message.
    ''' </summary>
    <Fact>
    Public Sub GuideText_OfTheFocusedItem_ShowsInTheKeyPanel()
        WithProgram(Sub(frm)
                        Raise(frm.btn選択_品番, "OnGotFocus", EventArgs.Empty)
                        ' Only this message is compared after Trim, so it may carry padding around
                        ' the text.
                        Assert.Equal("品番を設定してください。", frm.CntFP.mcntFPstrMsg.Trim)
                        Raise(frm.rbn_品番, "OnGotFocus", EventArgs.Empty)
                        Assert.Equal("出力単位を選択してください。", frm.CntFP.mcntFPstrMsg)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Clicking the label opens a calendar on the box's date, 2026/11/05, and picking 11/20 writes
    ''' "2026/11/20" into the box. Esc in the calendar leaves the box unchanged.
    ''' </summary>
    <Fact>
    Public Sub Calendar_OnTheBoxDate_WritesThePickedDay_EscChangesNothing()
        WithProgram(Sub(frm)
                        frm.txt売上期間.Text = "2026/11/05"
                        Dim datShown As Date
                        WhenShown(Of Form)(Sub(cal)
                                               Dim calDate As MonthCalendar = cal.Controls.OfType(Of MonthCalendar)().First()
                                               datShown = calDate.SelectionStart
                                               Raise(calDate, "OnDateSelected", New DateRangeEventArgs(#11/20/2026#, #11/20/2026#))
                                           End Sub, Function(f) f.Controls.OfType(Of MonthCalendar)().Any())
                        Raise(frm.lbl売上期間, "OnClick", EventArgs.Empty)
                        Assert.Equal(#11/5/2026#, datShown)
                        Assert.Equal("2026/11/20", frm.txt売上期間.Text)

                        WhenShown(Of Form)(Sub(cal) Raise(cal.Controls.OfType(Of MonthCalendar)().First(), "OnKeyDown", New KeyEventArgs(Keys.Escape)),
                                           Function(f) f.Controls.OfType(Of MonthCalendar)().Any())
                        ' Home in the date box opens the calendar too, here answered with Esc.
                        Raise(frm.txt売上期間, "OnKeyDown", New KeyEventArgs(Keys.Home))
                        Assert.Equal("2026/11/20", frm.txt売上期間.Text)
                    End Sub)
    End Sub

    ''' <summary>
    ''' OK in 設定 writes the chosen printer into the Shift_JIS screen definition file under INI
    ''' beside the tests, and into the header panel's name 11. キャンセル writes nothing, and focus
    ''' returns to the date box either way.
    ''' </summary>
    <Fact>
    Public Sub Settings_OKStoresThePrinter_CancelChangesNothing()
        Dim strDefinition As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "H2543LP_商品消化率CSV出力.xml")
        Try
            WithProgram(Sub(frm)
                            ' Opens 設定 (F17), chooses the printer "PDF" and presses OK or キャンセル;
                            ' gives the screen definition file as it stands after.
                            Dim fncChoosePDF As Func(Of Boolean, String) =
                                Function(blnOK)
                                    WhenShown(Of frmH2543LP_設定)(Sub(dlg)
                                                                    ' "PDF" is added before it is selected, so the
                                                                    ' choice works whatever printers the list already
                                                                    ' holds.
                                                                    dlg.lstPrinter.Items.Add("PDF")
                                                                    dlg.lstPrinter.SelectedItem = "PDF"
                                                                    If blnOK Then dlg.btnOK.PerformClick() Else dlg.btnCancel.PerformClick()
                                                                End Sub)
                                    frm.CntFP.cntFkey_Down_Chk(17)
                                    Return File.ReadAllText(strDefinition, Text.Encoding.GetEncoding("Shift_JIS"))
                                End Function
                            ' The キャンセル run comes first, so the file cannot yet hold "PDF" from
                            ' the OK run.
                            Assert.DoesNotContain("<Xmlプリンター>PDF<", fncChoosePDF(False))
                            Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", fncChoosePDF(True))
                            Assert.Equal("PDF", frm.CntHP.mcntHP_NAME(11))
                            Assert.Same(frm.txt売上期間, frm.ActiveControl)
                        End Sub)
        Finally
            ' Deletes the definition file the OK run wrote, so no other test or later run reads
            ' it.
            File.Delete(strDefinition)
        End Try
    End Sub

End Class
