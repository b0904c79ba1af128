' Writes a CSV report with one line per item and a block of columns for each store row under that
' item. fncCSV_Write_Item walks the kept rows of gdtbMain and groups consecutive rows by HINBAN,
' or by HINBAN plus JAN when bln商品コード単位 is set. It sends each row to fncTenpoDetail, which derives
' loss figures, formats them through fncDetailEdit, and adds them into mudtTenpoTotal (per store
' position) and mudtAllTenpo (per item). When an item ends, fncDetailAll appends the item's
' all-store columns and the line is written. The two header lines are written once, just before
' the first data line, and are built from the first item's store names. fncCSV_Write_Item resets
' the shared totals at its start, so the other two methods rely on it having run first.
Imports H2543LP.ModH2543LP_Main


Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Two rows belong to the same item only when they are adjacent, because each row is compared
    ''' with the previous kept row. A line is written only when the item changes, plus once after
    ''' the loop for the last item. The shown code has no path that returns False.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strData As String = ""
        Dim dtRow As DataRow
        Dim intColCount As Integer = gdtbMain.Columns.Count
        Dim intRowCount As Integer = 0
        Dim strBeHINBAN As String = ""
        Dim lngBeJAN As Long = 0
        Dim blnTotalOutput As Boolean = False
        Dim strHeader1 As String = ""
        Dim strHeader2 As String = ""
        Dim intDETAILIndex As Integer = 0

        ' The progress range counts every row, deleted ones included, while the position counts
        ' only kept rows.
        CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        CntFP.mcntFPintPbar(1) = intRowCount

        ' ReDim to (0) leaves one empty slot at index 0. Detail indexes start at 1, so slot n
        ' collects the nth row of every item.
        ReDim mudtTenpoTotal(0)
        mudtAllTotal = New udtEditData_Def

        For intRowindex As Integer = 0 To gdtbMain.Rows.Count - 1

            dtRow = gdtbMain.Rows(intRowindex)

            ' A deleted row touches no state. If the first rows are deleted, intRowCount is still
            ' 0, so the first kept row starts the first item.
            If CInt(dtRow("DELETE_FLAG")) = 1 Then GoTo NextRowindex



            ' The first kept row opens the first item and becomes detail index 1.
            If intRowCount = 0 Then
                strBeHINBAN = CStr(dtRow("HINBAN"))
                If gudt検索条件.bln商品コード単位 Then
                    lngBeJAN = CLng(dtRow("JAN"))
                End If
                strData = ""
                intDETAILIndex = 1
            Else
                If gudt検索条件.bln商品コード単位 Then
                    ' In item-code mode the key is the HINBAN and JAN pair. Two colours of the
                    ' same HINBAN therefore give two lines.
                    If CStr(dtRow("HINBAN")) = strBeHINBAN And CLng(dtRow("JAN")) = lngBeJAN Then
                        intDETAILIndex = intDETAILIndex + 1
                    Else

                        ' Headers must come before the first data line. By this point they hold
                        ' only the store names collected while the first item was open, so later
                        ' items are assumed to fit the same columns.
                        If blnTotalOutput = False Then
                            strHeader1 = fncHeaderLine1(strHeader1, "全店舗合計")
                            strHeader2 = fncHeaderLine2(strHeader2)
                            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader1)
                            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader2)
                            blnTotalOutput = True
                        End If
                        ' Closes the finished item with its all-store block and writes the line,
                        ' then restarts the buffer so the current row opens the new item at index
                        ' 1.
                        strData = fncDetailAll(strData)
                        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)
                        strBeHINBAN = CStr(dtRow("HINBAN"))
                        lngBeJAN = CLng(dtRow("JAN"))
                        intDETAILIndex = 1
                        strData = ""
                    End If

                Else

                    ' Outside item-code mode only HINBAN is compared, and JAN is never read.
                    If CStr(dtRow("HINBAN")) = strBeHINBAN Then
                        intDETAILIndex = intDETAILIndex + 1
                    Else
                        If blnTotalOutput = False Then
                            strHeader1 = fncHeaderLine1(strHeader1, "全店舗合計")
                            strHeader2 = fncHeaderLine2(strHeader2)
                            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader1)
                            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader2)
                            blnTotalOutput = True
                        End If
                        strData = fncDetailAll(strData)
                        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)
                        strBeHINBAN = CStr(dtRow("HINBAN"))
                        intDETAILIndex = 1
                        strData = ""
                    End If
                End If
            End If

            intRowCount = intRowCount + 1
            CntFP.mcntFPintPbar(1) = intRowCount
            Call CntFP.cntsubFP_Disp(6)

            ' Header columns grow only while the first item is still open. Example: if the first
            ' item has rows for stores A and B, header1 gets A and B here, and the closing call
            ' adds 全店舗合計.
            If blnTotalOutput = False Then
                strHeader1 = fncHeaderLine1(strHeader1, fncRowValStr(dtRow, "TENPO_NM"))
                strHeader2 = fncHeaderLine2(strHeader2)
            End If

            '商品コード単位の場合はヘッダー部
            If intDETAILIndex = 1 Then
                ' Item columns are written only on an item's first row; later rows append only
                ' their store block.
                If Not IsDBNull(dtRow("HINBAN")) Then
                    strData = strData & dtRow("HINBAN").ToString
                End If

                ' Both branches write four leading columns (HINBAN, JAN_NM, COLOR, SSIZE or
                ' HINBAN, HINBAN_NM and two blanks), so the store blocks line up under one header
                ' in either mode.
                If gudt検索条件.bln商品コード単位 Then
                    strData = strData & ","
                    If Not IsDBNull(dtRow("JAN_NM")) Then
                        strData = strData & dtRow("JAN_NM").ToString
                    End If

                    strData = strData & ","
                    If Not IsDBNull(dtRow("COLOR")) Then
                        strData = strData & dtRow("COLOR").ToString
                    End If

                    strData = strData & ","
                    If Not IsDBNull(dtRow("SSIZE")) Then
                        strData = strData & dtRow("SSIZE").ToString
                    End If
                Else
                    strData = strData & ","
                    If Not IsDBNull(dtRow("HINBAN_NM")) Then
                        strData = strData & dtRow("HINBAN_NM").ToString
                    End If
                    strData = strData & ",,"

                End If
            End If

            ' Every kept row, the first included, adds its store block and feeds the running
            ' totals.
            strData = fncTenpoDetail(strData, dtRow, intDETAILIndex)


NextRowindex:
        Next

        ' Reached when every kept row belongs to one item, or when there are no kept rows. With no
        ' kept rows, header1 holds only 全店舗合計 and fncDetailAll receives an empty buffer.
        If blnTotalOutput = False Then
            strHeader1 = fncHeaderLine1(strHeader1, "全店舗合計")
            strHeader2 = fncHeaderLine2(strHeader2)
            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader1)
            gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strHeader2)
            blnTotalOutput = True
        End If
        '全店舗計の出力
        strData = fncDetailAll(strData)
        ' The loop writes only on an item change, so the last item is flushed here.
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData)


        ' Runs after every item line is written, when mudtTenpoTotal and mudtAllTotal hold their
        ' final state.
        sub合計行出力()

        Return True

    End Function

    ''' <summary>
    ''' Reads one store row through the fncRowVal helpers. It derives loss counts and amounts,
    ''' formats the row with fncDetailEdit, adds it into both total sets, and returns the buffer
    ''' with this row's block appended.
    ''' </summary>
    Private Function fncTenpoDetail(strData As String, Row As DataRow, intTenpoIndex As Integer) As String
        Dim strFuncDetail As String = ""
        Dim udtEditData As udtEditData_Def
        udtEditData = New udtEditData_Def

        udtEditData.intSSDATE = fncRowValInt(Row, "SSDATE")
        udtEditData.decSIR_KOSU = fncRowValDec(Row, "SIR_KOSU")
        udtEditData.decSIR_DKEI = fncRowValDec(Row, "SIR_DKEI")
        udtEditData.decSIR_UKEI = fncRowValDec(Row, "SIR_UKEI")
        udtEditData.decSIR_BH_KOSU = fncRowValDec(Row, "SIR_BH_KOSU")
        udtEditData.decSIR_BH_DKEI = fncRowValDec(Row, "SIR_BH_DKEI")
        udtEditData.decSIR_BH_UKEI = fncRowValDec(Row, "SIR_BH_UKEI")
        udtEditData.decSIR_KIKAN_KOSU = fncRowValDec(Row, "SIR_KIKAN_KOSU")
        udtEditData.decSIR_KIKAN_DKEI = fncRowValDec(Row, "SIR_KIKAN_DKEI")
        udtEditData.decSIR_KIKAN_UKEI = fncRowValDec(Row, "SIR_KIKAN_UKEI")

        udtEditData.decIDO_KOSU = fncRowValDec(Row, "IDO_KOSU")
        udtEditData.decIDO_DKEI = fncRowValDec(Row, "IDO_DKEI")
        udtEditData.decIDO_UKEI = fncRowValDec(Row, "IDO_UKEI")
        udtEditData.decIDO_BH_KOSU = fncRowValDec(Row, "IDO_BH_KOSU")
        udtEditData.decIDO_BH_DKEI = fncRowValDec(Row, "IDO_BH_DKEI")
        udtEditData.decIDO_BH_UKEI = fncRowValDec(Row, "IDO_BH_UKEI")
        udtEditData.decIDO_KIKAN_KOSU = fncRowValDec(Row, "IDO_KIKAN_KOSU")
        udtEditData.decIDO_KIKAN_DKEI = fncRowValDec(Row, "IDO_KIKAN_DKEI")
        udtEditData.decIDO_KIKAN_UKEI = fncRowValDec(Row, "IDO_KIKAN_UKEI")

        udtEditData.decURI_KOSU = fncRowValDec(Row, "URI_KOSU")
        udtEditData.decURI_DKEI = fncRowValDec(Row, "URI_DKEI")
        udtEditData.decURI_UKEI = fncRowValDec(Row, "URI_UKEI")
        udtEditData.decURI_BH_KOSU = fncRowValDec(Row, "URI_BH_KOSU")
        udtEditData.decURI_BH_DKEI = fncRowValDec(Row, "URI_BH_DKEI")
        udtEditData.decURI_BH_UKEI = fncRowValDec(Row, "URI_BH_UKEI")
        udtEditData.decURI_KIKAN_KOSU = fncRowValDec(Row, "URI_KIKAN_KOSU")
        udtEditData.decURI_KIKAN_DKEI = fncRowValDec(Row, "URI_KIKAN_DKEI")
        udtEditData.decURI_KIKAN_UKEI = fncRowValDec(Row, "URI_KIKAN_UKEI")
        udtEditData.decURI_KIKAN_URKEI = fncRowValDec(Row, "URI_KIKAN_URKEI")

        udtEditData.decZAI_KOSU = fncRowValDec(Row, "ZAI_KOSU")
        udtEditData.decZAI_DKEI = fncRowValDec(Row, "ZAI_DKEI")
        udtEditData.decZAI_UKEI = fncRowValDec(Row, "ZAI_UKEI")

        ' Loss is actual stock minus expected stock, where expected stock is purchases plus
        ' transfers minus sales. Example: SIR 10, IDO 2, URI 7, ZAI 4 gives an expected 5, so LOS
        ' is -1.
        udtEditData.decLOS_KOSU = udtEditData.decZAI_KOSU - (udtEditData.decSIR_KOSU + udtEditData.decIDO_KOSU - udtEditData.decURI_KOSU)
        udtEditData.decLOS_DKEI = udtEditData.decZAI_DKEI - (udtEditData.decSIR_DKEI + udtEditData.decIDO_DKEI - udtEditData.decURI_DKEI)
        udtEditData.decLOS_UKEI = udtEditData.decZAI_UKEI - (udtEditData.decSIR_UKEI + udtEditData.decIDO_UKEI - udtEditData.decURI_UKEI)

        udtEditData.decBHZ_KOSU = fncRowValDec(Row, "BHZ_KOSU")
        udtEditData.decBHZ_DKEI = fncRowValDec(Row, "BHZ_DKEI")
        udtEditData.decBHZ_UKEI = fncRowValDec(Row, "BHZ_UKEI")

        ' The same formula runs on the BH fields against BHZ stock, which gives the loss used in
        ' the proper-ratio denominator.
        udtEditData.decBLS_KOSU = udtEditData.decBHZ_KOSU - (udtEditData.decSIR_BH_KOSU + udtEditData.decIDO_BH_KOSU - udtEditData.decURI_BH_KOSU)
        udtEditData.decBLS_DKEI = udtEditData.decBHZ_DKEI - (udtEditData.decSIR_BH_DKEI + udtEditData.decIDO_BH_DKEI - udtEditData.decURI_BH_DKEI)
        udtEditData.decBLS_UKEI = udtEditData.decBHZ_UKEI - (udtEditData.decSIR_BH_UKEI + udtEditData.decIDO_BH_UKEI - udtEditData.decURI_BH_UKEI)


        strFuncDetail = fncDetailEdit(udtEditData)

        ' Grows the array so an item with more rows than any earlier item gets a new slot;
        ' Preserve keeps the sums already added.
        If mudtTenpoTotal.Length - 1 < intTenpoIndex Then
            ReDim Preserve mudtTenpoTotal(intTenpoIndex)
        End If

        ' intSSDATE is not summed per position; only mudtAllTenpo tracks a date.
        With mudtTenpoTotal(intTenpoIndex)
            .decSIR_KOSU = .decSIR_KOSU + udtEditData.decSIR_KOSU
            .decSIR_DKEI = .decSIR_DKEI + udtEditData.decSIR_DKEI
            .decSIR_UKEI = .decSIR_UKEI + udtEditData.decSIR_UKEI
            .decSIR_BH_KOSU = .decSIR_BH_KOSU + udtEditData.decSIR_BH_KOSU
            .decSIR_BH_DKEI = .decSIR_BH_DKEI + udtEditData.decSIR_BH_DKEI
            .decSIR_BH_UKEI = .decSIR_BH_UKEI + udtEditData.decSIR_BH_UKEI
            .decSIR_KIKAN_KOSU = .decSIR_KIKAN_KOSU + udtEditData.decSIR_KIKAN_KOSU
            .decSIR_KIKAN_DKEI = .decSIR_KIKAN_DKEI + udtEditData.decSIR_KIKAN_DKEI
            .decSIR_KIKAN_UKEI = .decSIR_KIKAN_UKEI + udtEditData.decSIR_KIKAN_UKEI

            .decIDO_KOSU = .decIDO_KOSU + udtEditData.decIDO_KOSU
            .decIDO_DKEI = .decIDO_DKEI + udtEditData.decIDO_DKEI
            .decIDO_UKEI = .decIDO_UKEI + udtEditData.decIDO_UKEI
            .decIDO_BH_KOSU = .decIDO_BH_KOSU + udtEditData.decIDO_BH_KOSU
            .decIDO_BH_DKEI = .decIDO_BH_DKEI + udtEditData.decIDO_BH_DKEI
            .decIDO_BH_UKEI = .decIDO_BH_UKEI + udtEditData.decIDO_BH_UKEI
            .decIDO_KIKAN_KOSU = .decIDO_KIKAN_KOSU + udtEditData.decIDO_KIKAN_KOSU
            .decIDO_KIKAN_DKEI = .decIDO_KIKAN_DKEI + udtEditData.decIDO_KIKAN_DKEI
            .decIDO_KIKAN_UKEI = .decIDO_KIKAN_UKEI + udtEditData.decIDO_KIKAN_UKEI

            .decURI_KOSU = .decURI_KOSU + udtEditData.decURI_KOSU
            .decURI_DKEI = .decURI_DKEI + udtEditData.decURI_DKEI
            .decURI_UKEI = .decURI_UKEI + udtEditData.decURI_UKEI
            .decURI_BH_KOSU = .decURI_BH_KOSU + udtEditData.decURI_BH_KOSU
            .decURI_BH_DKEI = .decURI_BH_DKEI + udtEditData.decURI_BH_DKEI
            .decURI_BH_UKEI = .decURI_BH_UKEI + udtEditData.decURI_BH_UKEI
            .decURI_KIKAN_KOSU = .decURI_KIKAN_KOSU + udtEditData.decURI_KIKAN_KOSU
            .decURI_KIKAN_DKEI = .decURI_KIKAN_DKEI + udtEditData.decURI_KIKAN_DKEI
            .decURI_KIKAN_UKEI = .decURI_KIKAN_UKEI + udtEditData.decURI_KIKAN_UKEI
            .decURI_KIKAN_URKEI = .decURI_KIKAN_URKEI + udtEditData.decURI_KIKAN_URKEI

            .decZAI_KOSU = .decZAI_KOSU + udtEditData.decZAI_KOSU
            .decZAI_DKEI = .decZAI_DKEI + udtEditData.decZAI_DKEI
            .decZAI_UKEI = .decZAI_UKEI + udtEditData.decZAI_UKEI

            .decLOS_KOSU = .decLOS_KOSU + udtEditData.decLOS_KOSU
            .decLOS_DKEI = .decLOS_DKEI + udtEditData.decLOS_DKEI
            .decLOS_UKEI = .decLOS_UKEI + udtEditData.decLOS_UKEI

            .decBHZ_KOSU = .decBHZ_KOSU + udtEditData.decBHZ_KOSU
            .decBHZ_DKEI = .decBHZ_DKEI + udtEditData.decBHZ_DKEI
            .decBHZ_UKEI = .decBHZ_UKEI + udtEditData.decBHZ_UKEI
            .decBLS_KOSU = .decBLS_KOSU + udtEditData.decBLS_KOSU
            .decBLS_DKEI = .decBLS_DKEI + udtEditData.decBLS_DKEI
            .decBLS_UKEI = .decBLS_UKEI + udtEditData.decBLS_UKEI
        End With

        'intTenpoIndex=1は商品毎の先頭行のため改めて初期化
        If intTenpoIndex = 1 Then
            ' The result starts from a new udtEditData_Def, so the per-item sums do not carry over
            ' between items.
            mudtAllTenpo = New udtEditData_Def
        End If

        ' Keeps the earliest non-zero SSDATE across the item's stores. A store with 0 (no data)
        ' never overwrites a real date.
        If udtEditData.intSSDATE <> 0 Then
            If mudtAllTenpo.intSSDATE = 0 Then
                mudtAllTenpo.intSSDATE = udtEditData.intSSDATE
            ElseIf udtEditData.intSSDATE < mudtAllTenpo.intSSDATE Then
                mudtAllTenpo.intSSDATE = udtEditData.intSSDATE
            End If

        End If

        mudtAllTenpo.decSIR_KOSU = mudtAllTenpo.decSIR_KOSU + udtEditData.decSIR_KOSU
        mudtAllTenpo.decSIR_DKEI = mudtAllTenpo.decSIR_DKEI + udtEditData.decSIR_DKEI
        mudtAllTenpo.decSIR_UKEI = mudtAllTenpo.decSIR_UKEI + udtEditData.decSIR_UKEI
        mudtAllTenpo.decSIR_BH_KOSU = mudtAllTenpo.decSIR_BH_KOSU + udtEditData.decSIR_BH_KOSU
        mudtAllTenpo.decSIR_BH_DKEI = mudtAllTenpo.decSIR_BH_DKEI + udtEditData.decSIR_BH_DKEI
        mudtAllTenpo.decSIR_BH_UKEI = mudtAllTenpo.decSIR_BH_UKEI + udtEditData.decSIR_BH_UKEI
        mudtAllTenpo.decSIR_KIKAN_KOSU = mudtAllTenpo.decSIR_KIKAN_KOSU + udtEditData.decSIR_KIKAN_KOSU
        mudtAllTenpo.decSIR_KIKAN_DKEI = mudtAllTenpo.decSIR_KIKAN_DKEI + udtEditData.decSIR_KIKAN_DKEI
        mudtAllTenpo.decSIR_KIKAN_UKEI = mudtAllTenpo.decSIR_KIKAN_UKEI + udtEditData.decSIR_KIKAN_UKEI

        mudtAllTenpo.decIDO_KOSU = mudtAllTenpo.decIDO_KOSU + udtEditData.decIDO_KOSU
        mudtAllTenpo.decIDO_DKEI = mudtAllTenpo.decIDO_DKEI + udtEditData.decIDO_DKEI
        mudtAllTenpo.decIDO_UKEI = mudtAllTenpo.decIDO_UKEI + udtEditData.decIDO_UKEI
        mudtAllTenpo.decIDO_BH_KOSU = mudtAllTenpo.decIDO_BH_KOSU + udtEditData.decIDO_BH_KOSU
        mudtAllTenpo.decIDO_BH_DKEI = mudtAllTenpo.decIDO_BH_DKEI + udtEditData.decIDO_BH_DKEI
        mudtAllTenpo.decIDO_BH_UKEI = mudtAllTenpo.decIDO_BH_UKEI + udtEditData.decIDO_BH_UKEI
        mudtAllTenpo.decIDO_KIKAN_KOSU = mudtAllTenpo.decIDO_KIKAN_KOSU + udtEditData.decIDO_KIKAN_KOSU
        mudtAllTenpo.decIDO_KIKAN_DKEI = mudtAllTenpo.decIDO_KIKAN_DKEI + udtEditData.decIDO_KIKAN_DKEI
        mudtAllTenpo.decIDO_KIKAN_UKEI = mudtAllTenpo.decIDO_KIKAN_UKEI + udtEditData.decIDO_KIKAN_UKEI

        mudtAllTenpo.decURI_KOSU = mudtAllTenpo.decURI_KOSU + udtEditData.decURI_KOSU
        mudtAllTenpo.decURI_DKEI = mudtAllTenpo.decURI_DKEI + udtEditData.decURI_DKEI
        mudtAllTenpo.decURI_UKEI = mudtAllTenpo.decURI_UKEI + udtEditData.decURI_UKEI
        mudtAllTenpo.decURI_BH_KOSU = mudtAllTenpo.decURI_BH_KOSU + udtEditData.decURI_BH_KOSU
        mudtAllTenpo.decURI_BH_DKEI = mudtAllTenpo.decURI_BH_DKEI + udtEditData.decURI_BH_DKEI
        mudtAllTenpo.decURI_BH_UKEI = mudtAllTenpo.decURI_BH_UKEI + udtEditData.decURI_BH_UKEI
        mudtAllTenpo.decURI_KIKAN_KOSU = mudtAllTenpo.decURI_KIKAN_KOSU + udtEditData.decURI_KIKAN_KOSU
        mudtAllTenpo.decURI_KIKAN_DKEI = mudtAllTenpo.decURI_KIKAN_DKEI + udtEditData.decURI_KIKAN_DKEI
        mudtAllTenpo.decURI_KIKAN_UKEI = mudtAllTenpo.decURI_KIKAN_UKEI + udtEditData.decURI_KIKAN_UKEI
        mudtAllTenpo.decURI_KIKAN_URKEI = mudtAllTenpo.decURI_KIKAN_URKEI + udtEditData.decURI_KIKAN_URKEI

        mudtAllTenpo.decZAI_KOSU = mudtAllTenpo.decZAI_KOSU + udtEditData.decZAI_KOSU
        mudtAllTenpo.decZAI_DKEI = mudtAllTenpo.decZAI_DKEI + udtEditData.decZAI_DKEI
        mudtAllTenpo.decZAI_UKEI = mudtAllTenpo.decZAI_UKEI + udtEditData.decZAI_UKEI

        mudtAllTenpo.decLOS_KOSU = mudtAllTenpo.decLOS_KOSU + udtEditData.decLOS_KOSU
        mudtAllTenpo.decLOS_DKEI = mudtAllTenpo.decLOS_DKEI + udtEditData.decLOS_DKEI
        mudtAllTenpo.decLOS_UKEI = mudtAllTenpo.decLOS_UKEI + udtEditData.decLOS_UKEI

        mudtAllTenpo.decBHZ_KOSU = mudtAllTenpo.decBHZ_KOSU + udtEditData.decBHZ_KOSU
        mudtAllTenpo.decBHZ_DKEI = mudtAllTenpo.decBHZ_DKEI + udtEditData.decBHZ_DKEI
        mudtAllTenpo.decBHZ_UKEI = mudtAllTenpo.decBHZ_UKEI + udtEditData.decBHZ_UKEI
        mudtAllTenpo.decBLS_KOSU = mudtAllTenpo.decBLS_KOSU + udtEditData.decBLS_KOSU
        mudtAllTenpo.decBLS_DKEI = mudtAllTenpo.decBLS_DKEI + udtEditData.decBLS_DKEI
        mudtAllTenpo.decBLS_UKEI = mudtAllTenpo.decBLS_UKEI + udtEditData.decBLS_UKEI


        ' The row's block goes after whatever the buffer already holds, which is the item columns
        ' or earlier store blocks.
        Return strData & strFuncDetail

    End Function

    ''' <summary>
    ''' Builds one store block of eight fields, each preceded by a comma: blank, date, purchase
    ''' count, sales count, proper ratio, consumption ratio, stock and period average. Both branches
    ''' emit the same field count, so the columns stay aligned.
    ''' </summary>
    Private Function fncDetailEdit(udtEditData As udtEditData_Def) As String

        Dim strData As String = ""
        Dim decData As Decimal = 0
        Dim BD As Date
        Dim ED As Date
        Dim intDayCount As Integer = 0

        '空行1
        strData = strData & ","

        'SSDATE  データが無い店舗の取り扱いについて最終行に在庫を出すため処理が入っているので注意
        If udtEditData.intSSDATE <> 0 Then
            ' Turns an eight-digit year-month-day integer into slash-separated text; 0 marks a
            ' store without data.
            strData = strData & Format(udtEditData.intSSDATE, "0000/00/00")
        End If
        ' A store without a date still shows its stock in the seventh field (",,,,,,ZAI,"), and
        ' every other field stays empty.
        If udtEditData.intSSDATE = 0 Then
            strData = strData & ","
            strData = strData & ","
            strData = strData & ","
            strData = strData & ","
            strData = strData & ","
            strData = strData & udtEditData.decZAI_KOSU
            strData = strData & ","
        Else

            '仕入数
            strData = strData & ","
            ' LOS already includes SIR and IDO, so this sum equals ZAI plus URI. With the loss
            ' example: 10 + 2 - 1 = 11 = 4 + 7.
            strData = strData & (udtEditData.decSIR_KOSU + udtEditData.decIDO_KOSU + udtEditData.decLOS_KOSU)

            '売上数計
            strData = strData & ","
            strData = strData & udtEditData.decURI_KOSU

            'ﾌﾟﾛﾊﾟｰ消化率
            strData = strData & ","
            ' A zero denominator leaves the field empty. The denominator works out to BHZ plus
            ' URI_BH.
            If udtEditData.decSIR_BH_KOSU + udtEditData.decIDO_BH_KOSU + udtEditData.decBLS_KOSU = 0 Then
            Else
                ' Example: URI_BH 3 over a denominator of 7 gives 42.857142..., which the shared
                ' helper rounds (type 1, 4 digits) before it is printed with four decimals and a
                ' percent sign.
                decData = (udtEditData.decURI_BH_KOSU * 100) / (udtEditData.decSIR_BH_KOSU + udtEditData.decIDO_BH_KOSU + udtEditData.decBLS_KOSU)
                With gobj共通4Out5in
                    .mdecInData = decData
                    .mintInType = 1 '四捨
                    .mintInKETA = 4
                    .sub4Out5In()
                    strData = strData & Format(.mdecOutData, "0.0000") & "%"
                End With
            End If

            'stat追加20160420
            strData = strData & ","
            '消化率
            If udtEditData.decSIR_KOSU + udtEditData.decIDO_KOSU + udtEditData.decLOS_KOSU = 0 Then
            Else
                ' This uses the same denominator as the purchase count above, so it equals sales
                ' divided by (stock plus sales). Example: URI 7, ZAI 4 gives 63.6363...%.
                decData = udtEditData.decURI_KOSU * 100 / (udtEditData.decSIR_KOSU + udtEditData.decIDO_KOSU + udtEditData.decLOS_KOSU)
                With gobj共通4Out5in
                    .mdecInData = decData
                    .mintInType = 1 '四捨
                    .mintInKETA = 4
                    .sub4Out5In()
                    strData = strData & Format(.mdecOutData, "0.0000") & "%"
                End With
            End If
            'end

            '在庫数
            strData = strData & ","
            strData = strData & udtEditData.decZAI_KOSU

            '期間平均
            BD = CDate(Format(udtEditData.intSSDATE, "0000/00/00"))
            ED = CDate(Format(gudt検索条件.int売上期間, "0000/00/00"))
            ' The day count includes both ends: a start three days before the end gives 4.
            intDayCount = CInt(DateDiff(DateInterval.Day, BD, ED, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) + 1
            strData = strData & ","
            ' Returning here leaves the period-average field empty after its comma, and avoids
            ' dividing by zero sales.
            If udtEditData.decURI_KOSU = 0 Then
                Return strData
            End If
            ' Stock divided by sales, times the days in the period. Example: ZAI 6, URI 8 and 4
            ' days give 0.75 × 4 = 3, printed as 3.0.
            decData = (udtEditData.decZAI_KOSU / udtEditData.decURI_KOSU) * intDayCount
            With gobj共通4Out5in
                .mdecInData = decData
                .mintInType = 1 '四捨
                .mintInKETA = 1
                .sub4Out5In()
                strData = strData & Format(.mdecOutData, "0.0")
            End With


        End If


        Return strData

    End Function

End Class
