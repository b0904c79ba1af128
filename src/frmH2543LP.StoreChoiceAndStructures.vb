' Lets the user pick stores in a modal store selection form and hands the picks back as search
' conditions, and also declares two data structures. Sub店舗自由選択 copies the store item's display
' mode, name, initial range and maximum store count into the shared form gFrm店舗選択, then shows it.
' Once the form closes with mblnOutFlag set, it reads the form's mudtTENPO_SET array and writes
' comma-joined codes, comma-joined names and a selection count into gudt検索条件. XmlData holds only
' string fields, and udtEditData_Def holds one integer plus decimal totals.
Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region "店舗選択"
    '************************************************************************************************
    '   処理概要    : 「店選択画面」クラスをオブジェクト化し、画面を表示
    '   　　　　　  : 
    '   関数名      : Sub店舗自由選択
    '   引数        : 
    '   戻り値      : なし
    '   機能説明    : 
    '   備考        : なし
    '************************************************************************************************
    Public Sub Sub店舗自由選択()
        Dim i As Integer
        Dim strWork1 As String
        Dim strWork2 As String

        ' All settings must be assigned before ShowDialog, because the form reads them while it is
        ' shown.
        With gFrm店舗選択
            .gobjcommDB = gobjCommDB                        'データベース接クラス
            .mint店舗選択 = gudt項目Data(C_店舗).mintFlag        '1:10店表示     2:20店表示　3:30店表示　4:全店表示
            ' Both "*" and ":" are removed anywhere in the name, so "*店舗:" becomes "店舗".
            .mstr名称 = Replace(Replace(gudt項目Data(C_店舗).mstrName, "*", ""), ":", "")    '配列の:と*を除外する
            ' CInt throws OverflowException if the Long value is outside the Integer range.
            .mintTenpo_S = CInt(gudt項目Data(C_店舗).mlngInitFrom)    '送られてきたデータの最低店
            .mintTenpo_E = CInt(gudt項目Data(C_店舗).mlngInitTo)      '送られてきたデータの最高店
            .mintTenpo_Max = gudt検索条件.intTenpo_Max      'DB登録最大店舗
            .gobjcommDB.mbln起動終了No_Log = True               '起動No、終了Noは記録しない

            ' ShowDialog blocks until the form closes, so every field read below holds the form's
            ' final state.
            .ShowDialog()
            '*** 本部戻りの場合は処理無し
            If .mblnOutFlag = True Then

                ' The strings are built fresh on each call, so the previous selection never
                ' carries over.
                strWork1 = ""
                strWork2 = ""

                '--------------------------------------------------
                '選択された店番/店名を文字列に格納して本部に戻す
                '--------------------------------------------------
                gudt検索条件.intTenpo_Sel = 0                               '個別選択ON数をクリア
                ' The upper bound comes from the form after the dialog closes. If mintTenpo_Max is
                ' 0, the loop does not run and the results are two empty strings and a count of 0.
                For i = 0 To (.mintTenpo_Max - 1)
                    If .mudtTENPO_SET(i).blnTSEL = True Then                '変数に格納(選択されている時)
                        ' A comma goes in only once an entry already exists. Selecting stores 3
                        ' and 12 with names "A " and "B" gives "3,12" and "A,B".
                        If strWork1 <> "" Then
                            strWork1 &= ","
                            strWork2 &= ","
                        End If
                        ' "####0" prints the number with no leading zeros and at least one digit,
                        ' so 0 gives "0" and 12 gives "12".
                        strWork1 &= Format(.mudtTENPO_SET(i).intCd, "####0")
                        ' Trim drops leading and trailing blanks from the name, so padding does
                        ' not end up inside the joined list.
                        strWork2 &= .mudtTENPO_SET(i).strTNM.Trim
                        gudt検索条件.intTenpo_Sel += 1
                    End If
                Next i

                '--------------------------------------------------
                '選択された店番/店名を本部に戻す
                '--------------------------------------------------
                gudt検索条件.strTENPO_CD = strWork1                         '本部へ選択された店CDを戻す
                gudt検索条件.strTENPO_NM = strWork2                         '本部へ選択された店名を戻す
                ' The value saved here is passed into the form again through mintTenpo_Max on the
                ' next call.
                gudt検索条件.intTenpo_Max = .mintTenpo_Max                  'DB登録最大店舗の退避
            End If
        End With

    End Sub
#End Region

#Region "未使用"
    '************************************************************************************************
    '   処理概要    : 「店選択画面1」クラスをオブジェクト化し、画面を表示
    '   　　　　　  : 
    '   関数名      : Sub店舗１自由選択
    '   引数        : 
    '   戻り値      : なし
    '   機能説明    : 
    '   備考        : なし
    '************************************************************************************************
    Public Sub Sub店舗１自由選択()

    End Sub
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Every member is a String, so an instance only carries text values.
    ''' </summary>
    Public Structure XmlData

        Public Xml名称 As String            ' 帳票ID名称 "※Xmlデータ"から、Xml名称に紐づく項目名を取り出すのに使用する
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String        '2018/06/01 1799対応 追加
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String            '2018/09/18 RSV2 1841 追加
        Public Xmlレポート As String        '2018/10/19 RSV2 追加
        Public Xmlレジ As String            '2018/12/18 2055対応 追加


        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String

        '・年月日１～５
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xml年月日５ As String
        Public Xml店舗１ As String
        Public Xmlテンダー As String        '2018/12/17 追加

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        '--↓ 2016/01/30 追加 ↓-----------------------
        Public Xmlプリンター As String
        '--↑ 2016/01/30 追加 ↑-----------------------
    End Structure

#End Region

#Region "構造体定義"
    ''' <summary>
    ''' Besides intSSDATE, the decimals come in groups named by the prefixes SIR, IDO, URI, ZAI,
    ''' LOS, BHZ and BLS. Each group has KOSU, DKEI and UKEI members, and SIR, IDO and URI also have
    ''' BH and KIKAN variants.
    ''' </summary>
    Private Structure udtEditData_Def
        Public intSSDATE As Integer

        Public decSIR_KOSU As Decimal
        Public decSIR_DKEI As Decimal
        Public decSIR_UKEI As Decimal
        Public decSIR_BH_KOSU As Decimal
        Public decSIR_BH_DKEI As Decimal
        Public decSIR_BH_UKEI As Decimal
        Public decSIR_KIKAN_KOSU As Decimal
        Public decSIR_KIKAN_DKEI As Decimal
        Public decSIR_KIKAN_UKEI As Decimal
        Public decIDO_KOSU As Decimal
        Public decIDO_DKEI As Decimal
        Public decIDO_UKEI As Decimal
        Public decIDO_BH_KOSU As Decimal
        Public decIDO_BH_DKEI As Decimal
        Public decIDO_BH_UKEI As Decimal
        Public decIDO_KIKAN_KOSU As Decimal
        Public decIDO_KIKAN_DKEI As Decimal
        Public decIDO_KIKAN_UKEI As Decimal
        Public decURI_KOSU As Decimal
        Public decURI_DKEI As Decimal
        Public decURI_UKEI As Decimal
        Public decURI_BH_KOSU As Decimal
        Public decURI_BH_DKEI As Decimal
        Public decURI_BH_UKEI As Decimal
        Public decURI_KIKAN_KOSU As Decimal
        Public decURI_KIKAN_DKEI As Decimal
        Public decURI_KIKAN_UKEI As Decimal
        ''' <summary>
        ''' URKEI appears only here, so the URI KIKAN group has four members, not three.
        ''' </summary>
        Public decURI_KIKAN_URKEI As Decimal
        Public decZAI_KOSU As Decimal
        Public decZAI_DKEI As Decimal
        Public decZAI_UKEI As Decimal
        Public decLOS_KOSU As Decimal
        Public decLOS_DKEI As Decimal
        Public decLOS_UKEI As Decimal
        Public decBHZ_KOSU As Decimal
        Public decBHZ_DKEI As Decimal
        Public decBHZ_UKEI As Decimal
        Public decBLS_KOSU As Decimal
        Public decBLS_DKEI As Decimal
        Public decBLS_UKEI As Decimal
    End Structure
#End Region

End Class
