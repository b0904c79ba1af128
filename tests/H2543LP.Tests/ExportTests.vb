Imports System.Text
Imports clsCommDB

''' <summary>
''' Export (F12 実行): the CSV of sell-through per product (or item number), store by store and
''' for all stores, with the four total lines; the empty result and a cancelled save dialog.
''' </summary>
Public Class ExportTests

    Private Const JAN_A1 As Long = 4901234500011    ' A001 シャツ 赤 M
    Private Const JAN_A2 As Long = 4901234500028    ' A001 シャツ 青 M
    Private Const JAN_B1 As Long = 4901234500035    ' B002 パンツ 黒 L
    Private Const JAN_S1 As Long = 4901234500042    ' ソックス, in the smaller tests
    Private Const JAN_S2 As Long = 4901234500059    ' タイツ

    Private Const TITLE As String = "商品消化率ＣＳＶ出力(H2543LP)"
    Private Const HEAD_STORES As String = ",,,,本店,,,,,,,駅前店,,,,,,,全店舗合計"
    Private Const HEAD_BLOCK As String = ",初回投入日,投入枚数,売上枚数,ﾌﾟﾛﾊﾟｰ消化率,消化率,在庫枚数,消化日数"
    Private Const HEAD_NAMES As String = "品番,品名,ｶﾗｰ,ｻｲｽﾞ" & HEAD_BLOCK & HEAD_BLOCK & HEAD_BLOCK

    ' Texts the key panel's message showed during the last Export, and whether it asked for a file.
    Private ReadOnly mlstMessages As New List(Of String)
    Private mblnAsked As Boolean

    Private Shared Function R(ParamArray values() As Object) As Object()
        Return values
    End Function

    ''' <summary>
    ''' Empties the tables and puts in the two stores and the colour and size names.
    ''' </summary>
    Private Shared Sub Masters()
        ClearRows()
        Rows("TENPO(KAISYA, CD, NM)", R(1, 1, "本店"), R(1, 2, "駅前店"))
        Rows("SNAME(KAISYA, MAIN, SUB, NM)", R(1, 8, 1, "赤"), R(1, 8, 2, "青"), R(1, 8, 3, "黒"), R(1, 6, 1, "M"), R(1, 6, 2, "L"))
    End Sub

    ''' <summary>
    ''' With the sales period ending 2026/11/30, presses F12 and answers the save dialog with a
    ''' temporary .csv file; returns the file's lines, or Nothing when no file was written.
    ''' </summary>
    Private Function Export(ByVal frm As frmH2543LP, Optional ByVal answer As DialogResult = DialogResult.OK) As String()
        Dim strPath As String = Path.Combine(Path.GetTempPath(), "H2543LP_ExportTests.csv")
        frm.txt売上期間.Text = "2026/11/30"
        File.Delete(strPath)
        mlstMessages.Clear()
        mblnAsked = False
        Dim lblMsg As Label = frm.CntFP.Controls.OfType(Of Label)().Single()
        Dim onText As EventHandler = Sub() mlstMessages.Add(lblMsg.Text)
        AddHandler lblMsg.TextChanged, onText
        Dim original As Func(Of SaveFileDialog, DialogResult) = mclsCommDB.CSV_Write_Dialog
        mclsCommDB.CSV_Write_Dialog = Function(dlg)
                                          mblnAsked = True
                                          dlg.FileName = strPath
                                          Return answer
                                      End Function
        Try
            frm.CntFP.cntFkey_Down_Chk(12)
            Return If(File.Exists(strPath), File.ReadAllLines(strPath, Encoding.GetEncoding("Shift_JIS")), Nothing)
        Finally
            mclsCommDB.CSV_Write_Dialog = original
            RemoveHandler lblMsg.TextChanged, onText
            File.Delete(strPath)
        End Try
    End Function

    ''' <summary>
    ''' Two stores, each with its stocktake on 2026/09/30 (store 1 also an older one on 03/31, not
    ''' the last before the period end, so not counted), and three products: A001 red and blue, B002.
    ''' Stock = counted stock at the stocktake + purchases + transfers - sales after it up to 11/30;
    ''' sales count from any date up to 11/30. 投入 = stock + sales.
    ''' </summary>
    Private Shared Sub SalesData()
        Masters()
        Rows("SYOHN(KAISYA, TENPO, CD, NM, HINBAN, COLONO, SIZENO, SSDATE)",
             R(1, 1, JAN_A1, "シャツ", "A001", 1, 1, 20260901), R(1, 2, JAN_A1, "シャツ", "A001", 1, 1, 20260901),
             R(1, 1, JAN_A2, "シャツ", "A001", 2, 1, 20261001), R(1, 2, JAN_A2, "シャツ", "A001", 2, 1, 0),
             R(1, 1, JAN_B1, "パンツ", "B002", 3, 2, 20261010), R(1, 2, JAN_B1, "パンツ", "B002", 3, 2, 20261010))
        Rows("TANRI(KAISYA, CD, TAN_DATE)", R(1, 1, 20260331), R(1, 1, 20260930), R(1, 2, 20260930))
        Rows("ZAITZ(KAISYA, TENPO, JAN, S_DATE, TAKOSU, TADKEI, TAUKEI)",
             R(1, 1, JAN_A1, 20260331, 9, 9000, 27000), R(1, 1, JAN_A1, 20260930, 4, 4000, 12000), R(1, 2, JAN_A1, 20260930, 2, 2000, 6000))
        Rows("BAISJ_M2(KAISYA, TENPO, JAN, SDATE)", R(1, 1, JAN_A1, 20261115))
        Rows("SITZM(KAISYA, TENPO, JAN, S_DATE, KUBN, KOSU, DKEI, UKEI)",
             R(1, 1, JAN_A1, 20261005, 1, 6, 6000, 18000), R(1, 1, JAN_A2, 20261001, 1, 5, 5000, 15000),
             R(1, 1, JAN_B1, 20261010, 1, 3, 6000, 15000), R(1, 2, JAN_B1, 20261012, 1, 4, 8000, 20000))
        Rows("IDOTZ(KAISYA, TENPO, JAN, S_DATE, KUBN, KOSU, DKEI, UKEI)",
             R(1, 1, JAN_A2, 20261020, 51, -2, -2000, -6000), R(1, 2, JAN_A2, 20261020, 1, 2, 2000, 6000))
        Rows("URTZM(KAISYA, TENPO, JAN, S_DATE, KUBN, DELDATE, KOSU, DKEI, UKEI, URKEI)",
             R(1, 1, JAN_A1, 20260915, 1, 0, 1, 1000, 3000, 3000), R(1, 1, JAN_A1, 20261110, 1, 0, 3, 3000, 9000, 9000),
             R(1, 1, JAN_A1, 20261120, 1, 0, 2, 2000, 6000, 4000), R(1, 1, JAN_A2, 20261105, 1, 0, 1, 1000, 3000, 3000),
             R(1, 1, JAN_B1, 20261030, 1, 0, 2, 4000, 10000, 10000), R(1, 2, JAN_A1, 20261025, 1, 0, 1, 1000, 3000, 3000),
             R(1, 2, JAN_A1, 20261026, 1, 20261027, 5, 5000, 15000, 15000),
             R(1, 2, JAN_A2, 20261110, 1, 0, 2, 2000, 6000, 5400), R(1, 2, JAN_B1, 20261120, 1, 0, 1, 2000, 5000, 4500))
    End Sub

    ' The total lines of SalesData, the same by product and by item number. Per store:
    ' 合計数 投入 (stock + sales), sales, stock: store 1 11+3+3, 6+1+2, 5+2+1; store 2 2+2+4, 1+2+1, 1+0+3.
    ' 合計売価 the same with UKEI: store 1 (15000+18000)+(6000+3000)+(5000+10000), sales 31000, stock
    ' 26000; store 2 (3000+3000)+(0+6000)+(15000+5000), 14000, 18000. 合計原価 with DKEI: store 1
    ' (5000+6000)+(2000+1000)+(2000+4000), 11000, 9000; store 2 (1000+1000)+(0+2000)+(6000+2000), 5000,
    ' 7000. 合計粗利 = URKEI - sales DKEI: store 1 29000-11000, store 2 12900-5000.
    Private Shared ReadOnly mstrTotals() As String = {
        ",,,,合計数,17,9,,,8,,合計数,8,4,,,4,,合計数,25,13,,,12",
        ",,,,合計売価,57000,31000,,,26000,,合計売価,32000,14000,,,18000,,合計売価,89000,45000,,,44000",
        ",,,,合計原価,20000,11000,,,9000,,合計原価,12000,5000,,,7000,,合計原価,32000,16000,,,16000",
        ",,,,合計粗利,,18000,,,,,合計粗利,,7900,,,,,合計粗利,,25900"}

    <Fact>
    Public Sub ByProductCode_WritesEveryFigureByHand()
        ' Blocks: store 1, store 2, all stores. 投入 = stock + sales; 消化日数 = stock / sales * days.
        ' Red, store 1: stocktake 4, bought 6, sold 1 before the stocktake (counted in sales only), 3,
        ' and after the markdown of 11/15, 2: stock 4+6-3-2 = 5, sales 6, 6/11; stock on 11/15
        ' 4+6-3 = 7 and sales to then 4: ﾌﾟﾛﾊﾟｰ 4/(7+4); days 09/01-11/30 = 91, 5/6*91 = 75.8.
        ' Store 2 (the 10/26 sale deleted): stock 2-1 = 1, sales 1, 1/2, 1/1*91. All stores: stock 6,
        ' sales 7, 7/13, ﾌﾟﾛﾊﾟｰ (4+1)/(11+2), 6/7*91 = 78.0.
        Dim strRed As String = "A001,シャツ,赤,M" &
            ",2026/09/01,11,6,36.3636%,54.5455%,5,75.8" &
            ",2026/09/01,2,1,50.0000%,50.0000%,1,91.0" &
            ",2026/09/01,13,7,38.4615%,53.8462%,6,78.0"
        ' Blue (no markdown: ﾌﾟﾛﾊﾟｰ = 消化率), store 1: bought 5, moved out 2, sold 1: stock 2, 1/3,
        ' 2/1*61 days. Store 2 has no first-stocking date, so its first movement 10/20 is taken:
        ' moved in 2, sold 2, stock 0, 2/2, 0/2*42 days. All: stock 2, sales 3, 3/5, 2/3*61 = 40.7.
        Dim strBlue As String = "A001,シャツ,青,M" &
            ",2026/10/01,3,1,33.3333%,33.3333%,2,122.0" &
            ",2026/10/20,2,2,100.0000%,100.0000%,0,0.0" &
            ",2026/10/01,5,3,60.0000%,60.0000%,2,40.7"
        ' Pants, store 1: bought 3, sold 2, 2/3, 1/2*52 days; store 2: bought 4, sold 1, 1/4, 3/1*52;
        ' all: stock 4, sales 3, 3/7, 4/3*52 = 69.3.
        Dim strPants As String = "B002,パンツ,黒,L" &
            ",2026/10/10,3,2,66.6667%,66.6667%,1,26.0" &
            ",2026/10/10,4,1,25.0000%,25.0000%,3,156.0" &
            ",2026/10/10,7,3,42.8571%,42.8571%,4,69.3"
        SalesData()
        WithProgram(Sub(frm)
                        Dim lines() As String = Export(frm)
                        Assert.Equal({TITLE, "", HEAD_STORES, HEAD_NAMES, strRed, strBlue, strPants}.Concat(mstrTotals), lines)
                        Assert.Contains("ファイルを出力しました。", mlstMessages)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ByItemNumber_WritesOneLinePerItemNumber()
        ' A001 = red + blue. Store 1: stock 5+2 = 7, sales 6+1 = 7, 7/14; ﾌﾟﾛﾊﾟｰ: sales to the
        ' markdown 4+1 over the stock then, 7 (red, 11/15) + 2 (blue, 11/30), plus those sales: 5/14;
        ' 7/7*91. Store 2: the blue's missing first-stocking date makes the item's 0, so the item's
        ' earliest date there, the stocktake 09/30, is taken (62 days): stock 1, sales 1+2, 3/4,
        ' 1/3*62 = 20.7. All: stock 8, sales 10, 10/18, ﾌﾟﾛﾊﾟｰ 8/18, 8/10*91 = 72.8.
        Dim strShirts As String = "A001,シャツ,," &
            ",2026/09/01,14,7,35.7143%,50.0000%,7,91.0" &
            ",2026/09/30,4,3,75.0000%,75.0000%,1,20.7" &
            ",2026/09/01,18,10,44.4444%,55.5556%,8,72.8"
        ' B002 has one product: its figures as by product code.
        Dim strPants As String = "B002,パンツ,," &
            ",2026/10/10,3,2,66.6667%,66.6667%,1,26.0" &
            ",2026/10/10,4,1,25.0000%,25.0000%,3,156.0" &
            ",2026/10/10,7,3,42.8571%,42.8571%,4,69.3"
        SalesData()
        WithProgram(Sub(frm)
                        frm.rbn_品番.Checked = True
                        Assert.Equal({TITLE, "", HEAD_STORES, HEAD_NAMES, strShirts, strPants}.Concat(mstrTotals), Export(frm))
                    End Sub)
    End Sub

    <Theory>
    <InlineData(0, "D001")>
    <InlineData(1, "D002")>
    <InlineData(2, "D001|D002")>
    Public Sub OutputTarget_PicksProductsByStock(ByVal intTarget As Integer, ByVal strItems As String)
        Masters()
        ' D001 bought 3 sold 1 (stock 2); D002 bought 2 sold 2 (stock 0).
        Rows("SYOHN(KAISYA, TENPO, CD, NM, HINBAN, COLONO, SIZENO, SSDATE)",
             R(1, 1, JAN_S1, "ソックス", "D001", 3, 1, 20261001), R(1, 1, JAN_S2, "タイツ", "D002", 3, 1, 20261001))
        Rows("SITZM(KAISYA, TENPO, JAN, S_DATE, KUBN, KOSU, DKEI, UKEI)",
             R(1, 1, JAN_S1, 20261001, 1, 3, 900, 1500), R(1, 1, JAN_S2, 20261001, 1, 2, 600, 1000))
        Rows("URTZM(KAISYA, TENPO, JAN, S_DATE, KUBN, DELDATE, KOSU, DKEI, UKEI, URKEI)",
             R(1, 1, JAN_S1, 20261101, 1, 0, 1, 300, 500, 500), R(1, 1, JAN_S2, 20261101, 1, 0, 2, 600, 1000, 1000))
        WithProgram(Sub(frm)
                        Dim rbnTargets() As RadioButton = {frm.rbn_在庫あり, frm.rbn_在庫なし, frm.rbn_すべて}
                        rbnTargets(intTarget).Checked = True
                        Dim lines() As String = Export(frm)
                        Assert.Equal(strItems.Split("|"c), lines.Skip(4).Take(lines.Length - 8).Select(Function(s) s.Split(","c)(0)))
                    End Sub)
    End Sub

    <Fact>
    Public Sub NoProducts_ShowsNoDataAndAsksForNoFile()
        Masters()
        WithProgram(Sub(frm)
                        Dim strSeen As String = ""
                        WhenMessage(Sub(strText) strSeen = strText)
                        Assert.Null(Export(frm))
                        Assert.Contains("対象データが存在しません。", strSeen)
                        Assert.False(mblnAsked)
                    End Sub)
    End Sub

    <Fact>
    Public Sub CancelInSaveDialog_ShowsMessage22AndWritesNothing()
        SalesData()
        WithProgram(Sub(frm)
                        Assert.Null(Export(frm, DialogResult.Cancel))
                        Assert.True(mblnAsked)
                        Assert.Contains("キャンセルされました。", mlstMessages)
                    End Sub)
    End Sub

    <Fact>
    Public Sub EdgeFigures_LeaveEmptyFieldsAndShowUndatedStockAlone()
        ' No stocktakes, so stock counts every movement. C001 in store 1 only, marked down
        ' on 10/01 before it came in: bought 3 on 10/10, sold 1 on 10/20. C002: store 1
        ' bought 2 and moved them out; store 2 has no first-stocking date and only a counted
        ' stock of 4 dated 0 (a store with no stocktake takes the stock dated 0).
        Masters()
        Rows("SYOHN(KAISYA, TENPO, CD, NM, HINBAN, COLONO, SIZENO, SSDATE)",
             R(1, 1, JAN_S1, "ソックス", "C001", 3, 2, 20261010),
             R(1, 1, JAN_S2, "タイツ", "C002", 3, 1, 20261005), R(1, 2, JAN_S2, "タイツ", "C002", 3, 1, 0))
        Rows("BAISJ_M2(KAISYA, TENPO, JAN, SDATE)", R(1, 1, JAN_S1, 20261001))
        Rows("SITZM(KAISYA, TENPO, JAN, S_DATE, KUBN, KOSU, DKEI, UKEI)",
             R(1, 1, JAN_S1, 20261010, 1, 3, 900, 1500), R(1, 1, JAN_S2, 20261005, 1, 2, 600, 1000))
        Rows("IDOTZ(KAISYA, TENPO, JAN, S_DATE, KUBN, KOSU, DKEI, UKEI)", R(1, 1, JAN_S2, 20261015, 51, -2, -600, -1000))
        Rows("URTZM(KAISYA, TENPO, JAN, S_DATE, KUBN, DELDATE, KOSU, DKEI, UKEI, URKEI)", R(1, 1, JAN_S1, 20261020, 1, 0, 1, 300, 500, 500))
        Rows("ZAITZ(KAISYA, TENPO, JAN, S_DATE, TAKOSU, TADKEI, TAUKEI)", R(1, 2, JAN_S2, 0, 4, 1200, 2000))
        WithProgram(Sub(frm)
                        Dim lines() As String = Export(frm)
                        Assert.Equal(10, lines.Length)
                        ' C001 store 1: nothing in stock or sold by the markdown, so no ﾌﾟﾛﾊﾟｰ rate; 1/3,
                        ' 2/1*52 days. Store 2 does not carry it: no date, stock 0.
                        Assert.Equal("C001,ソックス,黒,L,2026/10/10,3,1,,33.3333%,2,104.0,,,,,,0,,2026/10/10,3,1,,33.3333%,2,104.0", lines(4))
                        ' C002 store 1: 投入 0, so both rates empty, and no sales, so no days. Store 2:
                        ' only its stock 4. All stores: dated 10/05, 投入 4, 0/4 twice, no days.
                        Assert.Equal("C002,タイツ,黒,M,2026/10/05,0,0,,,0,,,,,,,4,,2026/10/05,4,0,0.0000%,0.0000%,4,", lines(5))
                    End Sub)
    End Sub

End Class
