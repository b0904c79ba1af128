' Loads this form's screen definition from an XML file and spreads it into the shared item, check
' box, radio button, report header and command tables. subXml_画面定義_Read picks the file path and
' deserializes the file into mXml画面定義 with the shared serializer. When no file exists,
' subXML_NoFile fills every row with built-in defaults and writes them out as the new file. Either
' way, subXml_to_項目Data then splits each comma-separated row and passes it, with a slot index, to
' the converter for its kind. mXml画面定義, the global gudt tables and mstrXml画面定義_File are shared by
' these steps, so the read must set the path before the default write uses it.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Oracle.DataAccess.Client

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl店舗 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The captions 在庫あり, 在庫なし and すべて in the default Xmlラジオ1 row match these three buttons.
    ''' </summary>
    Friend WithEvents rbn_在庫なし As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_在庫あり As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_すべて As System.Windows.Forms.RadioButton
    Friend WithEvents lbl出力対象 As System.Windows.Forms.Label

    Private mblnDBOpen As Boolean
    'Xml関連-----------------------------------
    ''' <summary>
    ''' The resolved path of the definition file. Both the read and the default write use it.
    ''' </summary>
    Private mstrXml画面定義_File As String               '保存ファイル名
    'Xml関連-----------------------------------
    '個別ｻﾌﾞシステムに依存しない共通宣言(変更不要の場合はModPGflsへ記述)　個別システム毎に記述
    Private mblnChk_Cancel As Boolean  '共通処理で使用(共通処理　:　HeadDetailまたはLineButtonPairCheck_LostFocus内でCancel=Trueとした時
    'のCancel判断に使用)
    Private mblnERR_On As Boolean  '画面にてエラー発生時に使用(個別処理) 未使用
    Private mblnFlgUpKey As Boolean       '共通処理で使用(共通処理　:　HeadDetailまたはLineButtonPairCheck_LostFocus内で上矢印キー
    '入力時にどのキーが押されたかの判断に使用)

    'Fキーは共通処理なので変更不要
    '個別ｻﾌﾞｼｽﾃﾑに依存しない共通宣言(変更不要の場合はModPGflsへ記述)　個別システム毎に記述

    '個別ｻﾌﾞシステムに依存する共通宣言　それ以外は変更不要だがCommand関連のみ(+ｲﾒｰｼﾞ)個別システム毎に変更する
    Private mstrCommand As String   'ｻﾌﾞｼｽﾃﾑ毎に使用Command種類が異なるので変更必要なし
    Private mstrCd As String        'ｺｰﾄﾞ (個別ｻﾌｼｽﾃﾑで該当なし)
    Private mstrNm As String        '名称
    Private mintHeaderBackColor As Color 'ヘッダー部のBackColor
    '個別ｻﾌﾞシステムに依存する共通宣言　それ以外は変更不要だがCommand関連のみ個別システム毎に変更する

    Private mudtAllTenpo As udtEditData_Def
    Private mudtAllTotal As udtEditData_Def
    Private mudtTenpoTotal() As udtEditData_Def

    ''' <summary>
    ''' When gintSYS_TYPE is 1, the system directory is tried first and the application path is the
    ''' fallback. Any other type uses only the application path. The chosen path stays in
    ''' mstrXml画面定義_File, and subXML_NoFile writes to that same path.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        With gobjCommDB
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    ' This fallback means that when the file is missing from both places, the
                    ' defaults are written under the application path, not the system directory.
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        If System.IO.File.Exists(mstrXml画面定義_File) Then
            'ﾌｧｲﾙが存在した場合
            Dim objFileStream As New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try

                '逆ｼﾘｱﾗｲｽﾞ(XMLを元にｵﾌﾞｼﾞｪｸﾄを復元)
                mXml画面定義 = CType(serializer.Deserialize(objFileStream), XmlData)
                ' The stream is closed before conversion, so the file handle is released before
                ' the item tables are built.
                objFileStream.Close()
                subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    ' The message text comes from FncGET_MSG with codes 90,90 and is shown only
                    ' when that call returns True. The stream and the form are closed whether or
                    ' not it is shown.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                    End If
                End With
                objFileStream.Close()
                Me.Close()
            End Try
        Else
            'ﾌｧｲﾙが存在しない場合
            subXML_NoFile()
            ' The defaults are written to disk and then converted straight from memory; the new
            ' file is only read on the next load.
            subXml_to_項目Data()
        End If

    End Sub
    ''' <summary>
    ''' Fills every definition row with a built-in default and saves the result, so later loads find
    ''' a file to read and can change values there rather than in code.
    ''' </summary>
    Private Sub subXML_NoFile()

        'ﾌｧｲﾙが存在しない場合に標準出力するﾃﾞｰﾀ名を"Dummy,"とし、標準出力時は"Dummy,"を
        '削除する事によりXMLの入力と標準の区別がは必要なし。
        'チェックボックスの0番目は使用可能数を保存する

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,WelvolorMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        '---------------------------------------------------------------
        'コントロールデータの初期値設定を行う　（使用する場合、アプリケーションに合わせ行う必要あり）
        '---------------------------------------------------------------
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,商品消化率ＣＳＶ出力                                       ,                  ,"
        ' Split on commas, this row gives index 0 "Dummy", 1 the caption 店舗: padded with spaces, 2
        ' Flag 0010, 3 Key 001, then PosX 220 and PosY 124. Later it gives InitFrom 0 to InitTo
        ' 99999 and a WelvolorMaxByte of 5, the five digits of 99999 matching the ０－９９９９９ range in
        ' the memo.
        mXml画面定義.Xml店舗 = "Dummy,店舗:          ,0010,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        ' 年月 and 日付 share PosX 220 and PosY 174 in these defaults.
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,002,0220,0174,0000,0000,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,売上期間*:     ,0001,003,0220,0174,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,売上期間を設定してください。                               ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0204,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0204,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門:          ,0010,006,0220,0254,0005,0001,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先:      ,0010,007,0220,0304,0006,0001,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー:  ,0010,008,0220,0354,0007,0001,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        ' The product row allows up to 13 digits: InitTo 9999999999999 holds 13 nines and
        ' WelvolorMaxByte is 0000000013.
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,009,0220,0210,0000,0000,0101,00000,0000,商品                  ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,顧客*:       ,0000,010,0220,0210,0000,0000,0022,00000,0000,得意先                ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,バイヤー*:   ,0001,011,0220,0300,0000,0000,0014,00000,0000,担当者                ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス:      ,0010,012,0220,0410,0000,0000,0023,00000,0000,クラス                ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託 :         ,0000,013,0220,0350,0000,0000,0999,00000,0000,委託                  ,000000001,0000000000000,0000099999999,0000000008,00000000,委託区分を設定してください。　０ｏｒ１                     ,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,ﾚﾎﾟｰﾄｺｰﾄﾞ: ,0010,014,0220,0380,0000,0000,0999,00000,0000,レポート              ,000000001,0000000000000,0000000009999,0000000004,00000000,レポート番号を設定してください。　０－９９９９             ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,開始週:        ,0001,015,0220,0410,0000,0000,0999,00000,0001,レジ番号              ,000000001,0000000000000,0000000000001,0000000001,00000001,開始週を設定してください。　１－９９９                     ,                  ,"
        ' Unlike the numeric rows, the range bounds here are text (blank to "zzzzzzzzzzzzzzz").
        ' The 15 characters of the upper bound match the WelvolorMaxByte of 15.
        mXml画面定義.Xml品番 = "Dummy,品番:          ,0010,016,0220,0404,0008,0001,0030,00000,0000,品番番号              ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。                                   ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*:     ,0000,017,0220,0220,0000,0000,1391,00000,0000,カラー                ,000000001,0000000000000,0000000009999,0000000003,00000001,カラー番号を設定してください。                             ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*:     ,0000,018,0220,0270,0000,0000,1392,00000,0000,サイズ                ,000000001,0000000000000,0000000009999,0000000003,00000001,サイズ番号を設定してください。                             ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン:      ,0010,019,0220,0320,0000,0000,1393,00000,0000,シーズン              ,000000001,0000000000000,0000000009999,0000000001,00000001,シーズン番号を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,初回投入日*: ,0001,020,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000001,投入期間を設定してください。                               ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,021,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,022,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,023,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,024,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml店舗１ = "Dummy,店舗１*:     ,0000,027,0220,0210,0000,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0000,028,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"
        ' Check box rows use a different layout from the item rows. Each has a leading marker, a
        ' count field, a caption and four numbers, then eight groups of four fields (a value, two
        ' numbers and a caption) for box1 to box8.
        mXml画面定義.Xmlチェック1 = "Dummy,0,ChkBox1     ,220,480,590,062    ,0,152,024,box1    ,0,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7    ,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,ChkBox2     ,220,520,590,062    ,0,152,024,box1    ,0,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7    ,0,588,014,box8,"
        ' Radio rows share the check box layout. Here the marker is "  Use  " rather than "Dummy",
        ' and the first three groups carry the output-target captions while the remaining groups
        ' keep placeholder btn names.
        mXml画面定義.Xmlラジオ1 = "  Use  ,1,出力対象:   ,180,500,700,062    ,2,100,024,在庫あり,1,250,024,在庫なし,1,400,024,すべて  ,0,550,024,btn4    ,0,588,024,btn5    ,0,588,024,btn6    ,0,588,014,btn7    ,0,588,014,btn8,"
        mXml画面定義.Xmlラジオ2 = "  Use  ,1,出力単位:   ,010,100,200,300    ,2,040,040,商品コード別  ,1,040,080,品番別      ,0,040,120,btn3    ,0,040,160,btn4    ,0,040,200,btn5    ,0,040,240,btn6    ,0,588,014,btn7    ,0,588,014,btn8,"
        mXml画面定義.Xmlラジオ3 = "  Dummy,0,Radio3      ,820,360,180,250    ,0,040,030,btn1    ,0,040,055,btn2    ,0,040,080,btn3    ,0,040,105,btn4    ,0,040,130,btn5    ,0,040,155,btn6    ,0,040,180,btn7    ,0,040,205,btn8,"
        ' Report header rows start with CSV at index 0, which the header converter skips. It reads
        ' indices 1 to 30, so each row needs at least 31 fields, and the trailing commas pad the
        ' unused columns with empty names.
        mXml画面定義.Xml帳票ヘッダーA = "CSV,品番,品名,ｶﾗｰ,ｻｲｽﾞ,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "CSV,初回投入日,投入枚数,売上枚数,ﾌﾟﾛﾊﾟｰ消化率,消化率,在庫枚数,消化日数,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "CSV,合計数,合計売価,合計原価,合計粗利,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "CSV,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' The printer row is a plain value, not a comma list; subXml_to_項目Data copies it unchanged
        ' into gstrPrinterNm.
        mXml画面定義.Xmlプリンター = ""

        'ｼﾘｱﾗｲｽﾞ(XMLファイル書込)
        Dim writingFileStream As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(writingFileStream, mXml画面定義)
        writingFileStream.Close()

    End Sub

    ''' <summary>
    ''' Each row is split on commas and handed, with a slot index, to the converter for its kind.
    ''' The split keeps the leading marker at index 0, and because most rows end in a comma, it also
    ''' yields an empty last element.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        ' This is set directly before the title row is converted; the title's default row holds
        ' 0999 in its Home column.
        gudt項目Data(ctl_lbl_Dat.タイトル).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, ctl_lbl_Dat.タイトル)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.店舗)

        strData = Split(mXml画面定義.Xml年月, ",")
        ' Slots are chosen by enum, not by matching names: the Xml年月 row fills the 開始年月 slot.
        sub各項目定義変換処理(strData, ctl_txt_Dat.開始年月)

        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.日付)

        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.大分類)

        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.分類)

        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.部門)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.仕入先)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.メーカー)

        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.商品)

        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.得意先)

        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.担当者)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.クラス)

        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.委託)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.レポート)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.レジ)

        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.品番)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.カラー)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.サイズ)

        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.季節)

        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.年月日)

        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.年月日２)

        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.年月日３)

        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.年月日４)

        strData = Split(mXml画面定義.Xml年月日５, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.年月日５)

        strData = Split(mXml画面定義.Xml店舗１, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.店舗１)

        strData = Split(mXml画面定義.Xmlテンダー, ",")
        sub各項目定義変換処理(strData, ctl_txt_Dat.テンダー)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check rows 1 and 2 feed the 集計 and テンポラリ区分 slots, and radio row 3 below feeds 集計対象.
        subチェックボックス定義変換処理(strData, ctl_chk_Dat.集計)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, ctl_chk_Dat.テンポラリ区分)


        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, ctl_rdo_Dat.出力対象)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, ctl_rdo_Dat.出力単位)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, ctl_rdo_Dat.集計対象)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, eHeader.ヘッダーA)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, eHeader.ヘッダーB)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, eHeader.ヘッダーC)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, eHeader.ヘッダーD)

        ' The printer name is taken as the whole string, with no split.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Command captions come from mstrCommand rather than from the XML, so they are never saved
        ' in the definition file.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)


    End Sub


    '取得データを各項目定義の該当位置へ移動
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim i As Integer
        ' Values are mapped by position into CMD1 to CMD5. For example, "A,B" sets CMD1 to "A" and
        ' CMD2 to "B" and leaves CMD3 to CMD5 untouched. Values past the fifth are ignored, and a
        ' trailing comma gives the next command an empty string.
        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(eCommand.CMD1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(eCommand.CMD2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(eCommand.CMD3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(eCommand.CMD4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(eCommand.CMD5).mstrConnand = strData(4)

            End Select
        Next i

    End Sub

    '取得データを各項目定義の該当位置へ移動
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' intI picks the header block, ヘッダーA to ヘッダーD. Index 0, the CSV marker, is skipped, and
        ' fields 1 to 30 map to HeaderNm1 to HeaderNm30. A row with fewer than 31 fields raises
        ' IndexOutOfRangeException, and fields beyond index 30 are ignored.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub


End Class
