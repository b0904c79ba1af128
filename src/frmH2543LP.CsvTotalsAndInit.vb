' Builds the text of a store-by-store CSV report and sets up the screen that requests it.
' fncDetailAll appends the all-store detail row and adds every mudtAllTenpo field into
' mudtAllTotal, and sub合計行出力 later reads those sums together with mudtTenpoTotal from index 1
' upward. For that reason the accumulation must be complete before the total rows are written. The
' header functions and the total rows share one column layout: four leading columns and then seven
' columns per store block. fncRowVal* turn DBNull into an empty string or zero, the init subs fill
' the panels and labels, and fnc検索条件チェック copies the screen choices into gudt検索条件.
Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region "画面クラスモジュール変数設定"


#End Region

#Region "印刷用データファイル用変数設定"
#End Region


    '========================================================================================
    '機能      : 全店舗計レコード編集
    '返り値    : 
    '         strData                  -  CSVファイル書き込みデータ
    '
    '機能説明  : 全店舗計のCSV出力文字列を編集し、総合計に加算する
    '
    '備考      : 
    '========================================================================================
    Private Function fncDetailAll(ByVal strData As String) As String

        ' The result is the incoming strData with the edited all-store detail appended directly
        ' after it, with no separator inserted between them.
        Dim strTemp As String = ""

        '明細部
        strTemp = fncDetailEdit(mudtAllTenpo)

        '店舗計
        mudtAllTotal.decSIR_KOSU = mudtAllTotal.decSIR_KOSU + mudtAllTenpo.decSIR_KOSU
        ' Every mudtAllTenpo field is added into the same field of mudtAllTotal, and nothing here
        ' resets the total. Calling the function twice for the same data counts it twice. For
        ' example, a running decSIR_KOSU of 10 plus 3 becomes 13.
        mudtAllTotal.decSIR_DKEI = mudtAllTotal.decSIR_DKEI + mudtAllTenpo.decSIR_DKEI
        mudtAllTotal.decSIR_UKEI = mudtAllTotal.decSIR_UKEI + mudtAllTenpo.decSIR_UKEI
        mudtAllTotal.decSIR_BH_KOSU = mudtAllTotal.decSIR_BH_KOSU + mudtAllTenpo.decSIR_BH_KOSU
        mudtAllTotal.decSIR_BH_DKEI = mudtAllTotal.decSIR_BH_DKEI + mudtAllTenpo.decSIR_BH_DKEI
        mudtAllTotal.decSIR_BH_UKEI = mudtAllTotal.decSIR_BH_UKEI + mudtAllTenpo.decSIR_BH_UKEI
        mudtAllTotal.decSIR_KIKAN_KOSU = mudtAllTotal.decSIR_KIKAN_KOSU + mudtAllTenpo.decSIR_KIKAN_KOSU
        mudtAllTotal.decSIR_KIKAN_DKEI = mudtAllTotal.decSIR_KIKAN_DKEI + mudtAllTenpo.decSIR_KIKAN_DKEI
        mudtAllTotal.decSIR_KIKAN_UKEI = mudtAllTotal.decSIR_KIKAN_UKEI + mudtAllTenpo.decSIR_KIKAN_UKEI
        mudtAllTotal.decIDO_KOSU = mudtAllTotal.decIDO_KOSU + mudtAllTenpo.decIDO_KOSU
        mudtAllTotal.decIDO_DKEI = mudtAllTotal.decIDO_DKEI + mudtAllTenpo.decIDO_DKEI
        mudtAllTotal.decIDO_UKEI = mudtAllTotal.decIDO_UKEI + mudtAllTenpo.decIDO_UKEI
        mudtAllTotal.decIDO_BH_KOSU = mudtAllTotal.decIDO_BH_KOSU + mudtAllTenpo.decIDO_BH_KOSU
        mudtAllTotal.decIDO_BH_DKEI = mudtAllTotal.decIDO_BH_DKEI + mudtAllTenpo.decIDO_BH_DKEI
        mudtAllTotal.decIDO_BH_UKEI = mudtAllTotal.decIDO_BH_UKEI + mudtAllTenpo.decIDO_BH_UKEI
        mudtAllTotal.decIDO_KIKAN_KOSU = mudtAllTotal.decIDO_KIKAN_KOSU + mudtAllTenpo.decIDO_KIKAN_KOSU
        mudtAllTotal.decIDO_KIKAN_DKEI = mudtAllTotal.decIDO_KIKAN_DKEI + mudtAllTenpo.decIDO_KIKAN_DKEI
        mudtAllTotal.decIDO_KIKAN_UKEI = mudtAllTotal.decIDO_KIKAN_UKEI + mudtAllTenpo.decIDO_KIKAN_UKEI
        mudtAllTotal.decURI_KOSU = mudtAllTotal.decURI_KOSU + mudtAllTenpo.decURI_KOSU
        mudtAllTotal.decURI_DKEI = mudtAllTotal.decURI_DKEI + mudtAllTenpo.decURI_DKEI
        mudtAllTotal.decURI_UKEI = mudtAllTotal.decURI_UKEI + mudtAllTenpo.decURI_UKEI
        mudtAllTotal.decURI_BH_KOSU = mudtAllTotal.decURI_BH_KOSU + mudtAllTenpo.decURI_BH_KOSU
        mudtAllTotal.decURI_BH_DKEI = mudtAllTotal.decURI_BH_DKEI + mudtAllTenpo.decURI_BH_DKEI
        mudtAllTotal.decURI_BH_UKEI = mudtAllTotal.decURI_BH_UKEI + mudtAllTenpo.decURI_BH_UKEI
        mudtAllTotal.decURI_KIKAN_KOSU = mudtAllTotal.decURI_KIKAN_KOSU + mudtAllTenpo.decURI_KIKAN_KOSU
        mudtAllTotal.decURI_KIKAN_DKEI = mudtAllTotal.decURI_KIKAN_DKEI + mudtAllTenpo.decURI_KIKAN_DKEI
        mudtAllTotal.decURI_KIKAN_UKEI = mudtAllTotal.decURI_KIKAN_UKEI + mudtAllTenpo.decURI_KIKAN_UKEI
        ' The cumulative period sales are also summed because the fourth total row of sub合計行出力
        ' subtracts decURI_DKEI from this sum.
        mudtAllTotal.decURI_KIKAN_URKEI = mudtAllTotal.decURI_KIKAN_URKEI + mudtAllTenpo.decURI_KIKAN_URKEI
        mudtAllTotal.decZAI_KOSU = mudtAllTotal.decZAI_KOSU + mudtAllTenpo.decZAI_KOSU
        mudtAllTotal.decZAI_DKEI = mudtAllTotal.decZAI_DKEI + mudtAllTenpo.decZAI_DKEI
        mudtAllTotal.decZAI_UKEI = mudtAllTotal.decZAI_UKEI + mudtAllTenpo.decZAI_UKEI
        mudtAllTotal.decLOS_KOSU = mudtAllTotal.decLOS_KOSU + mudtAllTenpo.decLOS_KOSU
        mudtAllTotal.decLOS_DKEI = mudtAllTotal.decLOS_DKEI + mudtAllTenpo.decLOS_DKEI
        mudtAllTotal.decLOS_UKEI = mudtAllTotal.decLOS_UKEI + mudtAllTenpo.decLOS_UKEI
        mudtAllTotal.decBHZ_KOSU = mudtAllTotal.decBHZ_KOSU + mudtAllTenpo.decBHZ_KOSU
        mudtAllTotal.decBHZ_DKEI = mudtAllTotal.decBHZ_DKEI + mudtAllTenpo.decBHZ_DKEI
        mudtAllTotal.decBHZ_UKEI = mudtAllTotal.decBHZ_UKEI + mudtAllTenpo.decBHZ_UKEI
        mudtAllTotal.decBLS_KOSU = mudtAllTotal.decBLS_KOSU + mudtAllTenpo.decBLS_KOSU
        mudtAllTotal.decBLS_DKEI = mudtAllTotal.decBLS_DKEI + mudtAllTenpo.decBLS_DKEI
        mudtAllTotal.decBLS_UKEI = mudtAllTotal.decBLS_UKEI + mudtAllTenpo.decBLS_UKEI

        ' Returning through the function name gives the concatenated text, and mudtAllTotal has
        ' already been updated as a side effect.
        fncDetailAll = strData & strTemp

    End Function

    '========================================================================================
    '機能      : 合計行出力
    '返り値    : なし
    '機能説明  : 合計行を出力ファイルに印字する処理
    '
    '備考      : 
    '========================================================================================
    Private Sub sub合計行出力()

        Dim wkStr As String = ""
        Dim intCnt As Integer

        '計(数）
        wkStr = ""
        ' The loop starts at 1, so element 0 of mudtTenpoTotal is never written. With a length of
        ' 1 or less, only the all-store block follows.
        For intCnt = 1 To mudtTenpoTotal.Length - 1

            ' The first block skips cells 0 to 3, which lie under header A, so its label lands in
            ' cell 4 under the B1 label. Later blocks add two commas after the previous stock
            ' value in cell 9, which puts the next label in cell 11, the first column of the next
            ' seven-column block.
            If intCnt = 1 Then
                wkStr = wkStr & ",,,,"
            Else
                wkStr = wkStr & ",,"
            End If
            wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm1.Trim   '先頭  
            wkStr = wkStr & ","
            ' In VB, + binds tighter than &, so the three Decimal quantities are summed before the
            ' result is appended as text. For example, 5 + 2 + 1 appends 8. The sum sits under B2,
            ' sales go under B3, and after three commas stock goes under B6.
            wkStr = wkStr & mudtTenpoTotal(intCnt).decSIR_KOSU + mudtTenpoTotal(intCnt).decIDO_KOSU + mudtTenpoTotal(intCnt).decLOS_KOSU
            wkStr = wkStr & ","
            wkStr = wkStr & mudtTenpoTotal(intCnt).decURI_KOSU
            wkStr = wkStr & ",,,"
            wkStr = wkStr & mudtTenpoTotal(intCnt).decZAI_KOSU
        Next

        ' The all-store block uses the same two-comma gap as a non-first store block, so it reads
        ' as one more block to the right of the last store.
        wkStr = wkStr & ",,"
        wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm1.Trim   '先頭  
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decSIR_KOSU + mudtAllTotal.decIDO_KOSU + mudtAllTotal.decLOS_KOSU
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decURI_KOSU
        wkStr = wkStr & ",,,"
        wkStr = wkStr & mudtAllTotal.decZAI_KOSU
        ' Each of the four total rows is written as soon as it is built. The order count, receipt,
        ' slip, cumulative matches the labels Nm1 to Nm4 of ヘッダーC.
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkStr)

        '計（受）
        wkStr = ""
        ' Receipts use the same layout as the quantity row, but with the UKEI fields in place of
        ' KOSU.
        For intCnt = 1 To mudtTenpoTotal.Length - 1

            If intCnt = 1 Then
                wkStr = wkStr & ",,,,"
            Else
                wkStr = wkStr & ",,"
            End If
            wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm2.Trim   '先頭  
            wkStr = wkStr & ","
            wkStr = wkStr & mudtTenpoTotal(intCnt).decSIR_UKEI + mudtTenpoTotal(intCnt).decIDO_UKEI + mudtTenpoTotal(intCnt).decLOS_UKEI
            wkStr = wkStr & ","
            wkStr = wkStr & mudtTenpoTotal(intCnt).decURI_UKEI
            wkStr = wkStr & ",,,"
            wkStr = wkStr & mudtTenpoTotal(intCnt).decZAI_UKEI

        Next

        wkStr = wkStr & ",,"
        wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm2.Trim   '先頭  
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decSIR_UKEI + mudtAllTotal.decIDO_UKEI + mudtAllTotal.decLOS_UKEI
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decURI_UKEI
        wkStr = wkStr & ",,,"
        wkStr = wkStr & mudtAllTotal.decZAI_UKEI
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkStr)

        '計（伝）
        wkStr = ""
        ' Slips follow the same pattern, using the DKEI fields.
        For intCnt = 1 To mudtTenpoTotal.Length - 1

            If intCnt = 1 Then
                wkStr = wkStr & ",,,,"
            Else
                wkStr = wkStr & ",,"
            End If
            wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm3.Trim   '先頭  
            wkStr = wkStr & ","
            wkStr = wkStr & mudtTenpoTotal(intCnt).decSIR_DKEI + mudtTenpoTotal(intCnt).decIDO_DKEI + mudtTenpoTotal(intCnt).decLOS_DKEI
            wkStr = wkStr & ","
            wkStr = wkStr & mudtTenpoTotal(intCnt).decURI_DKEI
            wkStr = wkStr & ",,,"
            wkStr = wkStr & mudtTenpoTotal(intCnt).decZAI_DKEI

        Next
        wkStr = wkStr & ",,"
        wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm3.Trim   '先頭  
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decSIR_DKEI + mudtAllTotal.decIDO_DKEI + mudtAllTotal.decLOS_DKEI
        wkStr = wkStr & ","
        wkStr = wkStr & mudtAllTotal.decURI_DKEI
        wkStr = wkStr & ",,,"
        wkStr = wkStr & mudtAllTotal.decZAI_DKEI
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkStr)

        '計（売上期間累計）
        wkStr = ""
        ' This row carries only one value per block, placed two cells after the label, under B3.
        ' Each later block therefore needs five commas to move from that cell to the next block's
        ' first column: 6 + 5 = 11.
        For intCnt = 1 To mudtTenpoTotal.Length - 1

            If intCnt = 1 Then
                wkStr = wkStr & ",,,,"
            Else
                wkStr = wkStr & ",,,,,"
            End If
            wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm4.Trim   '売上期間累計  
            wkStr = wkStr & ",,"
            ' Minus binds tighter than &, so the difference is computed before it is appended. For
            ' example, a cumulative total of 120 with 20 for the period appends 100.
            wkStr = wkStr & mudtTenpoTotal(intCnt).decURI_KIKAN_URKEI - mudtTenpoTotal(intCnt).decURI_DKEI

        Next
        wkStr = wkStr & ",,,,,"
        wkStr = wkStr & gudt帳票ヘッダー項目Data(eHeader.ヘッダーC).mstrHeaderNm4.Trim   '売上期間累計  
        wkStr = wkStr & ",,"
        wkStr = wkStr & mudtAllTotal.decURI_KIKAN_URKEI - mudtAllTotal.decURI_DKEI
        ' The four rows are written in the order quantity, receipt, slip, cumulative, through the
        ' same writer with gstrPGMID and True.
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wkStr)


    End Sub

    '========================================================================================
    '機能      : データROW値取り出し関数（String)
    '返り値    : 取り出し値
    '機能説明  : 引き渡されたROW名のデータROW値を返す
    '
    '備考      : カラムがNullなら空文字を返す
    '========================================================================================
    Private Function fncRowValStr(ByVal rowData As DataRow, ByVal strName As String) As String

        ' A missing column name raises the DataRow.Item exception instead of returning "". Only
        ' DBNull is mapped to the empty string.
        If IsDBNull(rowData.Item(strName)) Then
            fncRowValStr = ""
        Else
            fncRowValStr = CStr(rowData.Item(strName))
        End If

    End Function

    '========================================================================================
    '機能      : データROW値取り出し関数（Int)
    '返り値    : 取り出し値
    '機能説明  : 引き渡されたROW名のデータROW値を返す
    '
    '備考      : カラムがNullならゼロを返す
    '========================================================================================
    Private Function fncRowValInt(ByVal rowData As DataRow, ByVal strName As String) As Integer

        ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. A value outside the
        ' Integer range raises an OverflowException instead of returning 0.
        If IsDBNull(rowData.Item(strName)) Then
            fncRowValInt = 0
        Else
            fncRowValInt = CInt(rowData.Item(strName))
        End If

    End Function

    '========================================================================================
    '機能      : データROW値取り出し関数（Long)
    '返り値    : 取り出し値
    '機能説明  : 引き渡されたROW名のデータROW値を返す
    '
    '備考      : カラムがNullならゼロ（長）を返す
    '========================================================================================
    Private Function fncRowValLng(ByVal rowData As DataRow, ByVal strName As String) As Long

        ' A DBNull value gives 0. Any other value goes through CLng, which rounds the same way as
        ' CInt but accepts the Long range.
        If IsDBNull(rowData.Item(strName)) Then
            fncRowValLng = 0
        Else
            fncRowValLng = CLng(rowData.Item(strName))
        End If

    End Function

    '========================================================================================
    '機能      : データROW値取り出し関数（Dec)
    '返り値    : 取り出し値
    '機能説明  : 引き渡されたROW名のデータROW値を返す
    '
    '備考      : カラムがNullならゼロを返す
    '========================================================================================
    Private Function fncRowValDec(ByVal rowData As DataRow, ByVal strName As String) As Decimal

        ' A DBNull value gives 0. Any other value is converted by CDec without rounding to a whole
        ' number.
        If IsDBNull(rowData.Item(strName)) Then
            fncRowValDec = 0
        Else
            fncRowValDec = CDec(rowData.Item(strName))
        End If

    End Function

    '========================================================================================
    '機能      : ヘッダー出力処理（１行目）
    '返り値    : １行目の文字列
    '機能説明  : ヘッダー情報を出力ファイルに印字する処理（１行目）
    '
    '備考      : 
    '========================================================================================
    Private Function fncHeaderLine1(ByVal strHeaderLine As String, ByVal strTenpo As String) As String

        Dim strTemp As String = ""

        If strHeaderLine = "" Then

            '１行目
            strTemp = ",,,,"  '先頭
            strTemp = strTemp & strTenpo

        Else

            '１行目
            strTemp = ",,,,,,,"  '先頭
            strTemp = strTemp & strTenpo

        End If

        '１行目
        fncHeaderLine1 = strHeaderLine & strTemp

    End Function

    '========================================================================================
    '機能      : ヘッダー出力処理（２行目）
    '返り値    : ２行目の文字列
    '機能説明  : ヘッダー情報を出力ファイルに印字する処理（２行目）
    '
    '備考      : 
    '========================================================================================
    Private Function fncHeaderLine2(ByVal strHeaderLine As String) As String

        Dim strTemp As String = ""

        ' Header A's four labels, in cells 0 to 3, are written only on the first call, matching
        ' the four leading empty cells of the detail and total rows.
        If strHeaderLine = "" Then
            '２行目
            strTemp = strTemp & gudt帳票ヘッダー項目Data(eHeader.ヘッダーA).mstrHeaderNm1.Trim   '先頭  
            strTemp = strTemp & "," & gudt帳票ヘッダー項目Data(eHeader.ヘッダーA).mstrHeaderNm2.Trim
            strTemp = strTemp & "," & gudt帳票ヘッダー項目Data(eHeader.ヘッダーA).mstrHeaderNm3.Trim
            strTemp = strTemp & "," & gudt帳票ヘッダー項目Data(eHeader.ヘッダーA).mstrHeaderNm4.Trim
        End If

        ' Every call appends a comma and then B's seven labels. On the first call the comma
        ' follows A4, and on later calls it follows the previous B7. This keeps each store block
        ' seven columns wide, starting at cell 4, 11, 18 and so on.
        With gudt帳票ヘッダー項目Data(eHeader.ヘッダーB)
            '２行目
            strTemp = strTemp & "," & .mstrHeaderNm1.Trim
            strTemp = strTemp & "," & .mstrHeaderNm2.Trim
            strTemp = strTemp & "," & .mstrHeaderNm3.Trim
            strTemp = strTemp & "," & .mstrHeaderNm4.Trim
            strTemp = strTemp & "," & .mstrHeaderNm5.Trim
            strTemp = strTemp & "," & .mstrHeaderNm6.Trim
            strTemp = strTemp & "," & .mstrHeaderNm7.Trim
        End With

        '２行目
        fncHeaderLine2 = strHeaderLine & strTemp

    End Function

#Region "画面初期化処理"
    '========================================================================================
    '機能      : HeaderPanel初期処理
    '返り値    : なし
    '機能説明  : HeaderPanelの初期化を行う処理
    '
    '備考      : 
    '========================================================================================
    Private Sub subInit_HeadPanel()

        ' mcntHP_Init runs before any name is assigned, so each slot set below overwrites the
        ' initial value. Slot 10 is not touched here.
        With CntHP

            '初期化
            .mcntHP_Init()

            .mcntHP_NAME(0) = gHeaderTitle        'ヘッダータイトル
            .mcntHP_NAME(1) = gstrPGMID           'ＩＤ
            .mcntHP_NAME(2) = gstrVER             'バージョン

            .mcntHP_NAME(3) = "店舗番号:"
            ' The format "####0" always yields at least one digit, so 0 shows as "0" and 123 as
            ' "123", with no padding.
            .mcntHP_NAME(4) = Format(gintIni店舗, "####0")                '店舗番号
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = Format(gintIni端末, "####0")                '端末番号
            .mcntHP_NAME(7) = "担当者:"
            .mcntHP_NAME(8) = Format(glngIni担当者, "####0")              '担当者
            .mcntHP_NAME(9) = gFnc担当名称取得(glngIni担当者)   '担当者名

            '-----ダミーremark禁止-----
            'プリンター
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

        End With

    End Sub

    '========================================================================================
    '機能      : FunctionPanel初期処理
    '返り値    : なし
    '機能説明  : FunctionPanelの初期化を行う処理
    '
    '備考      : 
    '========================================================================================
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)

        Dim intCnt As Integer

        ' Slots 1 to 12 hold the left keys and slots 13 to 17 the right ones. The right-hand
        ' labels carry a trailing space, as in "F1 ", which keeps them distinct from the left
        ' labels.
        With CntFP

            '初期化
            .mcntFP_Init()

            ' Of the slots set here, only 0, 1 and 17 start enabled. The others, such as 3, 5 to
            ' 8, 11 and 12, are given labels and colors but start disabled.
            .mcntFPintF_FUNC(0) = True

            '左１
            .mcntFPintF_FUNC(1) = True : .mcntFPstrL_NAME(1) = "F1" : .mcntFPstrB_NAME(1) = "終了" : .mcntFPcolBColor(1) = Color.LightCoral : .mcntFPcolFColor(1) = Color.Black
            .mcntFPintF_FUNC(3) = False : .mcntFPstrL_NAME(3) = "F3" : .mcntFPstrB_NAME(3) = "中止" : .mcntFPcolBColor(3) = Color.LightPink : .mcntFPcolFColor(3) = Color.Red
            .mcntFPintF_FUNC(5) = False : .mcntFPstrL_NAME(5) = "F5" : .mcntFPstrB_NAME(5) = "表示" : .mcntFPcolBColor(5) = gcolB表示 : .mcntFPcolFColor(5) = gcolF表示
            .mcntFPintF_FUNC(6) = False : .mcntFPstrL_NAME(6) = "F6" : .mcntFPstrB_NAME(6) = "即印字" : .mcntFPcolBColor(6) = gcolB即印字 : .mcntFPcolFColor(6) = gcolF即印字
            .mcntFPintF_FUNC(7) = False : .mcntFPstrL_NAME(7) = "F7" : .mcntFPstrB_NAME(7) = "ＰＤＦ" : .mcntFPcolBColor(7) = gcolBＰＤＦ : .mcntFPcolFColor(7) = gcolFＰＤＦ
            .mcntFPintF_FUNC(8) = False : .mcntFPstrL_NAME(8) = "F8" : .mcntFPstrB_NAME(8) = "ＣＳＶ" : .mcntFPcolBColor(8) = gcolBＣＳＶ : .mcntFPcolFColor(8) = gcolFＣＳＶ

            '左２
            .mcntFPintF_FUNC(11) = False : .mcntFPstrL_NAME(11) = "F11" : .mcntFPstrB_NAME(11) = "検索" : .mcntFPcolBColor(11) = Color.LightGray : .mcntFPcolFColor(11) = Color.Black
            .mcntFPintF_FUNC(12) = False : .mcntFPstrL_NAME(12) = "F12" : .mcntFPstrB_NAME(12) = "実行" : .mcntFPcolBColor(12) = Color.White : .mcntFPcolFColor(12) = Color.Black

            '右１
            .mcntFPintF_FUNC(13) = False : .mcntFPstrL_NAME(13) = "F1 " : .mcntFPstrB_NAME(13) = "担当者" : .mcntFPcolBColor(13) = Color.LightGray : .mcntFPcolFColor(13) = Color.Black
            .mcntFPintF_FUNC(15) = False : .mcntFPstrL_NAME(15) = "F3 " : .mcntFPstrB_NAME(15) = "印刷ｸﾘｱ" : .mcntFPcolBColor(15) = Color.LightPink : .mcntFPcolFColor(15) = Color.Red
            .mcntFPintF_FUNC(17) = True : .mcntFPstrL_NAME(17) = "F5 " : .mcntFPstrB_NAME(17) = "設定" : .mcntFPcolBColor(17) = Color.LightGray : .mcntFPcolFColor(17) = Color.Black

            '-----ダミーremark禁止-----
            'ファンクションキーの使用可否をコピー
            For intCnt = 1 To C_MAX_Fkey
                ' blnFkeyUse must have an upper bound of at least C_MAX_Fkey. Index 0 is not copied.
                blnFkeyUse(intCnt) = .mcntFPintF_FUNC(intCnt)
            Next

        End With

    End Sub

    '========================================================================================
    '機能      : 帳票の初期処理
    '返り値    : なし
    '機能説明  : 帳票の初期化を行う処理
    '
    '備考      : 
    '========================================================================================
    Private Sub subInit_Form()

        ' KeyPreview makes the form receive key events before the focused control does. The hidden
        ' control box and buttons leave the function keys as the way to act on the form.
        With Me
            '最大化、最小化、コントロールボックスを無効
            .MaximizeBox = False                                    '最大化ボタン
            .MinimizeBox = False                                    '最小化ボタン
            .ControlBox = False                                     'コントロールボックス
            .StartPosition = FormStartPosition.CenterScreen         'フォームセンタリング
            .KeyPreview = True                                      'キーイベント有効
            .Text = " "

            'ラベルボーダースタイル
            .lblPrnTitle.BorderStyle = BorderStyle.None
            .lblPrinter.BorderStyle = BorderStyle.None

            .FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

        End With

        'ラジオボックスと項目名の設定
        With Me
            ' The captions of the group labels and radio buttons are taken from gudtラジオボックス項目Data,
            ' trimmed, and indexed by ctl_rdo_Dat.
            .lbl出力単位.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mstrGbxNm.Trim
            .rbn_商品コード.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mstrchkNm1.Trim
            .rbn_品番.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mstrchkNm2.Trim

            .lbl出力対象.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mstrGbxNm.Trim
            .rbn_在庫あり.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mstrchkNm1.Trim
            .rbn_在庫なし.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mstrchkNm2.Trim
            .rbn_すべて.Text = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mstrchkNm3.Trim

            ' The condition labels come from gudt項目Data at C_日付, C_店舗 and C_品番. These are the same
            ' indexes that are stored in the Tags below.
            .lbl売上期間.Text = gudt項目Data(C_日付).mstrName.Trim
            .lbl店舗.Text = gudt項目Data(C_店舗).mstrName.Trim
            .lbl品番.Text = gudt項目Data(C_品番).mstrName.Trim

        End With

        '検索条件　設定
        With Me
            ' Each Tag is the index into gudt項目Data whose name labels the same condition above (C_日付
            ' period, C_店舗 store, C_品番 item number). Tag and label index must be changed together.
            .txt売上期間.Tag = C_日付
            .btn選択_店舗.Tag = C_店舗
            .btn選択_品番.Tag = C_品番

        End With

    End Sub
#End Region

    '========================================================================================
    '機能      : 検索条件チェック
    '返り値    : True
    '機能説明  : 画面の入力内容を検索条件に設定する
    '
    '備考      : 
    '========================================================================================
    Private Function fnc検索条件チェック() As Boolean

        '売上期間
        gudt検索条件.int売上期間 = fncCheck_CInt(txt売上期間.Text)

        '出力単位
        If rbn_商品コード.Checked Then
            ' Exactly one of the two unit flags is set. Any state other than 商品コード being checked
            ' selects the item-number unit.
            gudt検索条件.bln商品コード単位 = True
            gudt検索条件.bln品番単位 = False
        Else
            gudt検索条件.bln商品コード単位 = False
            gudt検索条件.bln品番単位 = True
        End If

        '出力対象
        If rbn_すべて.Checked Then
            ' The checks run in priority order すべて, then 在庫あり. Anything else, including no button
            ' being checked, gives 在庫なし.
            gudt検索条件.int出力対象 = enm出力対象.すべて
        ElseIf rbn_在庫あり.Checked Then
            gudt検索条件.int出力対象 = enm出力対象.在庫あり
        Else
            gudt検索条件.int出力対象 = enm出力対象.在庫なし
        End If

        ' The function always returns True, so no input is rejected here. The period value is
        ' whatever fncCheck_CInt returns for the text.
        fnc検索条件チェック = True

    End Function

End Class
