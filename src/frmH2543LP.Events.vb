' Runs a Windows Forms screen that gathers a sales period, store and item number selections and
' two radio choices (output unit and output target), then writes data to a CSV file. Load starts
' the shared gobjCommDB layer, opens or borrows the database connection, reads the screen
' definition and sets ASP mode from the clsCommDB.dll version. Shown then resets the controls and
' focuses the period box. The flags in mblnFkeyUse are copied into CntFP, whose events drive every
' function key; the run key validates input, fetches data and calls subＣＳＶ書出処理, which writes a
' heading line before the item rows. mblnChk_Cancel is raised around changes made in code so that
' input checks are skipped, and FormClosed saves settings, closes the connection only if this form
' opened it, and releases the shared objects.
Imports System.Xml.Serialization           'XMLファイル取込のため
Imports System.IO                               'XMLファイル取込のため
Imports System.Text

Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

    Public WithEvents btn選択_店舗 As System.Windows.Forms.Button

    'XML
    Private mstr画面定義_File As String = "\INI\H2543LP_商品消化率CSV出力.xml"
    ''' <summary>
    ''' Shift_JIS encoding, held once for the form so it can be reused rather than looked up each
    ''' time.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' Serializer bound to the XmlData type, the same type as mXml画面定義, so it can read the screen
    ''' definition file into that object.
    ''' </summary>
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Enable flags indexed by the C_F constants. subFkey_Function copies only entries 1 to
    ''' C_MAX_Fkey into CntFP, so a change here is not seen on screen until that routine runs.
    ''' </summary>
    Private mblnFkeyUse(C_MAX_Fkey) As Boolean

    '9999/12/31を簡単に入力にするため------------
    Private mctrlKey(C_MAX_項目) As Control                                 'KeyPress使用の為
    '-------------------------------------------

    Private mblnDoubleAction As Boolean = False                     '2度押し禁止フラグ
    '****ASP対応 2018.06.19****
    Private mblnModeASP As Boolean = False  '運用モードを示すフラグ  'False:AS／400 Ture:Got@WEB ASPモード
    Private mintHomeFlag As Integer = 0         'ﾎｰﾑフラグの初期化
    '**************************

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub subCommand_処理()

    End Sub
    ''' <summary>
    ''' Writes the staff code (five digits), staff level and last CSV folder back into the initial
    ''' settings before psb共通終了 runs. The folder is the one subＣＳＶ書出処理 saved after a successful
    ''' export.
    ''' </summary>
    Private Sub frmH2543LP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '[************ = psb共通終了 ** Start ****************************] 
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        Call gobjCommDB.psb共通終了()
        ' mblnDBOpen is True only when Load opened the connection itself. A connection borrowed
        ' from elsewhere is left open for its owner.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
        '[************ = psb共通終了 ** End ****************************] 

        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjHinban = Nothing
        gobjSyohn = Nothing
        gobjSNAME = Nothing
        gobjSystm = Nothing
        gobjTanto = Nothing
        gobjTaxmf = Nothing
        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing
        gFrm店舗選択 = Nothing
        gFrmMT2_Syohn_Get = Nothing
        gobjPassWord = Nothing
        gobj日付管理 = Nothing
        gobj共通TAX = Nothing
        gobj共通JAN = Nothing
        gobj共通4Out5in = Nothing

    End Sub

    Private Sub frmH2543LP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' If common start-up fails, End stops the whole process at once, so no later step of Load
        ' runs and FormClosed is not raised.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
            End
        End If

        ' A closed shared connection is opened through gobjCommDB, and this form records that it
        ' owns it. An already open one is handed to gobjCommDB instead and marked as not owned.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        If fncStartMain() = False Then
            End
        End If

        mstrCommand = Command()      '2018.06.19

        ' The screen definition must be read before its title slot in gudt項目Data is used for the header
        ' title.
        subXml_画面定義_Read()
        gHeaderTitle = gudt項目Data(ctl_lbl_Dat.タイトル).mstrMemo1.TrimEnd()
        Call subInit_HeadPanel()
        subInit_FuncPanel(mblnFkeyUse)
        Call subInit_Form()

        mblnModeASP = False
        ' The dots in the DLL's product version are removed and the remaining digits are read as
        ' one number. ASP mode needs that number to be at least 2050 and gintSYS_TYPE to equal 1;
        ' every other case stays in AS/400 mode.
        Dim バージョン情報 As FileVersionInfo = FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")  'コンパイル情報を取得
        If Val(バージョン情報.ProductVersion.Replace(".", "")) >= 2050.0 Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                mblnModeASP = True
            End If
        End If
        ' Only AS/400 mode shows the printer label, filled from the printer name in the screen
        ' definition. ASP mode hides both printer labels.
        If mblnModeASP = False Then
            lblPrinter.Text = fncCheckPrinter(mXml画面定義.Xmlプリンター.Trim)

        Else
            lblPrinter.Visible = False
            lblPrnTitle.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The order matters: sub画面初期化 leaves mblnChk_Cancel False, it is cleared again here, and only
    ''' after the repaint is focus put on the key field.
    ''' </summary>
    Private Sub frmH2543LP_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call CntHP.mcntHP_Disp()  'フォーム出現時のヘッダーのモード表示
        Call subFkey_Function()
        Call sub画面初期化()
        mblnChk_Cancel = False
        Refresh()
        Call subSetFocus_KeyControl()   'KEY項目のﾌｫｰｶｽ設定

    End Sub

    ''' <summary>
    ''' Pushes every enable flag into the function panel, then redraws it in display mode 1, the
    ''' same mode KeyUp restores after Shift.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intFor As Integer
        For intFor = 1 To C_MAX_Fkey
            CntFP.mcntFPintF_FUNC(intFor) = mblnFkeyUse(intFor)
        Next
        Call CntFP.cntsubFP_Disp(1)
    End Sub

    Private Sub sub画面初期化()

        ' Sets the enable flags first and then calls subFkey_Function, because the panel only
        ' takes the flags when that call runs. Print, PDF, CSV and staff stay off, and run, end
        ' and clear stay on.
        mblnChk_Cancel = True  'fnc検索条件チェック内の処理を行わないようにする
        Call subInit_Control()
        mblnFkeyUse(C_F終了) = True
        mblnFkeyUse(C_F中止) = True 'クリア
        mblnFkeyUse(C_F印刷) = False
        mblnFkeyUse(C_F即印刷) = False
        mblnFkeyUse(C_FＰＤＦ) = False
        mblnFkeyUse(C_FＣＳＶ) = False
        mblnFkeyUse(C_F実行) = True
        mblnFkeyUse(C_F担当) = False
        mblnFkeyUse(C_F設定) = If(mblnModeASP, False, True)     '運用モードがAS/400の場合、プラスボタンをONにする。
        Call subFkey_Function()
        mblnChk_Cancel = False

    End Sub

    Private Sub subInit_Control()
        Dim intFor As Integer

        ' A fresh condition record drops any earlier store and item number selections, so the
        ' count labels below are reset to match.
        gudt検索条件 = New gudt検索条件Def

        ' Only C_日付, C_店舗 and C_品番 act here; the other values of the loop do nothing.
        For intFor = 1 To C_MAX_項目
            With Me
                mblnChk_Cancel = True
                Select Case intFor
                    Case Is = C_日付
                        ' The date is formatted as yyyyMMdd and read as a number; dividing by 100
                        ' and truncating drops the day, and times 100 plus 1 makes the day 01. The
                        ' result is reformatted as yyyy/MM/dd, so the box always opens on the
                        ' first day of the current month.
                        .txt売上期間.Text = Format(CDate(Format(Int(CInt(Format(Today, "yyyyMMdd")) / 100) * 100 + 1, "0000/00/00")), "yyyy/MM/dd")  '当月1日

                    Case Is = C_店舗
                        gudt検索条件.strTENPO_CD = ""
                        gudt検索条件.strTENPO_NM = ""
                        .lbl選択件数_店舗.Text = "0件"

                    Case Is = C_品番
                        gudt検索条件.strHINBAN_CD = ""
                        gudt検索条件.strHINBAN_NM = ""
                        .lbl選択件数_品番.Text = "0件"

                End Select
            End With
        Next

        ' The radio buttons take their defaults from the screen definition's check flags, not from
        ' the last run.
        With Me

            '商品コード/品番
            .rbn_商品コード.Checked = gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mblnchkNm1_Chk
            .rbn_品番.Checked = gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mblnchkNm2_Chk
            '出力対象
            .rbn_在庫あり.Checked = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mblnchkNm1_Chk
            .rbn_在庫なし.Checked = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mblnchkNm2_Chk
            .rbn_すべて.Checked = gudtラジオボックス項目Data(ctl_rdo_Dat.出力対象).mblnchkNm3_Chk

        End With

        mblnChk_Cancel = False

    End Sub

    Private Sub subSetFocus_KeyControl()
        '-------------------------------------------------------------------------------
        ' 機能      : 初期表示時移動先
        ' 引数      :
        ' 戻り値    : 
        ' 機能説明  : KEY項目のフォーカス設定
        ' 備考      :
        '-------------------------------------------------------------------------------

        mblnChk_Cancel = True
        ' The flag is raised around Focus so that moving focus here does not trigger the input
        ' checks of the control being left.
        txt売上期間.Focus()                  'KEY項目にフォーカスセット
        mblnChk_Cancel = False

    End Sub

    Private Sub frmH2543LP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 through F24 are consecutive key codes, so F1 maps to 1 and F12 to 12, the numbers the
        ' C_F constants use.
        Select Case e.KeyCode

            Case Keys.ShiftKey                      'Shift(NumericUpDown値増加)
                Call CntFP.cntsubFP_Disp(2)

            Case (Keys.F1) To (Keys.F24)            'Fn.1～Fn.24    
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

            Case Keys.Up                            ' ↑

                'ポップアップ起動中は移動しない
                If Me.ActiveControl IsNot btn選択_店舗 Then
                    mblnFlgUpKey = True
                    Call Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                End If
                mblnFlgUpKey = False

            Case Keys.Down                          ' ↓
                ' Down moves forward from any control except the item number button.
                If Me.ActiveControl IsNot btn選択_品番 Then
                    Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If

            Case Keys.PageUp                        'PageUp

            Case Keys.PageDown                      'PageDown

        End Select

    End Sub

    Private Sub frmH2543LP_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.ShiftKey                      'Shift(NumericUpDown値減少)
                Call CntFP.cntsubFP_Disp(1)
        End Select

    End Sub

    ''' <summary>
    ''' Releasing the mouse (e False) turns the checks back on. Pressing end, clear or staff turns
    ''' off the exit check and sets the cancel flag, so a half-typed field cannot block those keys.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
        If e = False Then
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        ElseIf C_F終了 = intI Or C_F中止 = intI Or C_F担当 = intI Then
            NnsTextBox.NnsTextBox.NnsExitCheckSh = False
            mblnChk_Cancel = True
        End If

    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        '-------------------------------------------------------------------------------
        ' 機能      : cntFkey_Down処理
        ' 引数      : ファンクションキー番号
        ' 戻り値    : 
        ' 機能説明  : 各ファンクションキー押下時の処理
        ' 備考      :
        '-------------------------------------------------------------------------------
        Select Case e
            Case C_F終了
                '終了 
                Me.Close()
            Case C_F中止
                ' クリア
                Call sub画面初期化()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                Call subSetFocus_KeyControl()                   'KEY項目にフォーカスセット

            Case C_F実行
                '実行

                If mblnDoubleAction Then Exit Sub       '2度押し禁止

                ' Validation runs before the flag is set, so a failed check leaves the run key
                ' usable at once. The flag is cleared only after the export and the message reset
                ' finish.
                If fnc検索条件チェック() = False Then Exit Sub     '検索条件入力チェック
                mblnDoubleAction = True

                Me.Cursor = Cursors.WaitCursor  'ビジー表示
                CntFP.mcntFPstrMsg = "実行中です。"
                CntFP.cntsubFP_Disp(5)
                Me.Refresh()
                ' The CSV step runs only when data retrieval reports success; the cursor, message
                ' and focus are restored either way.
                If fnc対象データ取得() Then
                    'ＣＳＶ書出
                    subＣＳＶ書出処理()
                End If
                Me.Cursor = Cursors.Default     'ビジー表示 解除
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                Call subSetFocus_KeyControl()                   'KEY項目にフォーカスセット
                mblnDoubleAction = False

            Case C_F設定
                '設定イベント
                Dim frm As frmH2543LP_設定 = New frmH2543LP_設定()
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing

                Call CntFP.cntsubFP_Disp(1)
                Call subSetFocus_KeyControl()                   'KEY項目にフォーカスセット

        End Select

    End Sub

    ''' <summary>
    ''' Each control's Tag indexes gudt項目Data to pick its guide text. gblnFlgGuidMsg残す is a one-time
    ''' flag: it keeps the current message for a single focus change and is then cleared.
    ''' </summary>
    Private Sub HeaderControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txt売上期間.GotFocus, btn選択_品番.GotFocus, btn選択_店舗.GotFocus
        If gblnFlgGuidMsg残す Then                  'メッセージを残す場合
            gblnFlgGuidMsg残す = False
        Else
            CntFP.mcntFPstrMsg = gudt項目Data(DirectCast(sender, Control).Tag).mstrMemo1
            CntFP.cntsubFP_Disp(5)
        End If

    End Sub

    Private Sub rbn出力単位_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rbn_品番.GotFocus, rbn_商品コード.GotFocus

        If gblnFlgGuidMsg残す Then                  'メッセージを残す場合
            gblnFlgGuidMsg残す = False
        Else
            ' Replace removes every colon from the group box name, so a name ending in a colon
            ' shows only the bare name followed by the request to select it.
            CntFP.mcntFPstrMsg = Replace(gudtラジオボックス項目Data(ctl_rdo_Dat.出力単位).mstrGbxNm.Trim, ":", "", 1) & "を選択してください。"      'メッセージ設定
            CntFP.cntsubFP_Disp(5)
        End If

    End Sub

    ''' <summary>
    ''' Enter on either output unit button moves forward like Tab.
    ''' </summary>
    Private Sub rbn_商品コード_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles rbn_商品コード.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub rbn_品番_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles rbn_品番.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub lbl売上期間_Click(sender As Object, e As EventArgs) Handles lbl売上期間.Click
        Call subShowCalendar(txt売上期間)
    End Sub

    Private Sub txt売上期間_KeyDown(sender As Object, e As KeyEventArgs) Handles txt売上期間.KeyDown
        If e.KeyCode = Keys.Home Then
            ' Home in the period box opens the same calendar as clicking its label.
            Call subShowCalendar(sender)
        End If
    End Sub

    Private Sub btn選択_Click(sender As Object, e As EventArgs) Handles btn選択_店舗.Click, btn選択_品番.Click
        ' Tag C_店舗 is the store button and Tag C_品番 the item number button, the same numbers handled in
        ' subInit_Control. After the item choice, focus goes to F12 so that Enter runs the export.
        Select Case CInt(DirectCast(sender, Control).Tag)
            Case C_店舗
                Call Sub店舗自由選択()
                ' The count label shows how many stores were chosen, with 件 appended, for example
                ' 3件.
                lbl選択件数_店舗.Text = gudt検索条件.intTenpo_Sel.ToString & "件"
                Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

            Case C_品番
                Call Sub品番自由選択()
                lbl選択件数_品番.Text = gudt検索条件.intHinban_Sel.ToString & "件"
                CntFP.btn12.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' pfcCSV_Write_Main shows the save dialog and sets a status. 0 writes the heading and then the
    ''' items, 1 and any unknown code report a write failure (with different message numbers), and 2
    ''' reports a cancel. The folder is saved only after both writes succeed.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim strFileName As String               'CSVファイル名称
        Dim intWriteStatus As Integer           'CSVファイル書出状態

        With gobjCommDB
            '処理中です
            If .FncGET_MSG(26, 26) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)

        'ファイル名・タイトル設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 reopens the folder last used. Any other value uses the configured CSV
        ' folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast           '指定フォルダに保存の場合
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH               'CSV書出フォルダ
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"          'ダイアログに表示するファイルの種類
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"                          'ファイルタイプチェック用
        Call gobjCommDB.pfcCSV_Write_Main()                                             'SaveFileでファイル取得＆チェック
        strFileName = gobjCommDB.mstrCSV_Write_File_Name
        intWriteStatus = gobjCommDB.mintCSV_Write_Status

        Select Case intWriteStatus
            Case (0)
                If fncCSV_Write_Head() Then                 'ヘッダー書込
                    If fncCSV_Write_Item() Then             'データ一覧表書込
                        With gobjCommDB
                            'ファイル出力処理
                            'ファイルを出力しました。
                            If .FncGET_MSG(27, 27) Then
                                CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If

                        End With
                        CntFP.cntsubFP_Disp(5)

                        'フォルダー選択保持
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If

            Case (1)
                'ファイルに書込めません
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case (2)
                'キャンセルされました。
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case Else
                'ファイルに書込めません
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

        End Select
    End Sub

    ''' <summary>
    ''' Writes a single line, the cleaned title followed by the program ID in brackets and a CRLF.
    ''' The second argument is False here and True in fncCSV_Write_Title. On failure a message box
    ''' appears and False stops subＣＳＶ書出処理 before the item rows.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strHeadData As String = ""  'ヘッダー出力データ

        strHeadData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        'タイトル書込
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHeadData) Then
            '書込み成功
            fncCSV_Write_Head = True
        Else
            '書込み失敗
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function


    ''' <summary>
    ''' Builds four header rows from gudt帳票ヘッダー項目Data and sends them in one write. A CRLF goes
    ''' before every row after the first, so nothing trails the last row. Rows 1 and 2 carry nine
    ''' columns and row 3 carries eight. Row 4 starts with a comma, leaving its first column empty
    ''' before names 2 to 6.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim intItemCnt As Integer

        Dim strItemData As String = ""  '項目名出力データ 
        For intItemCnt = C_ヘッダー1 To C_ヘッダー4
            With gudt帳票ヘッダー項目Data(intItemCnt)
                If intItemCnt <> C_ヘッダー1 Then strItemData &= vbCrLf
                Select Case intItemCnt
                    Case Is = C_ヘッダー1
                        strItemData &= .mstrHeaderNm1.Trim & "," & .mstrHeaderNm2.Trim & "," & .mstrHeaderNm3.Trim & "," & .mstrHeaderNm4.Trim _
                              & "," & .mstrHeaderNm5.Trim & "," & .mstrHeaderNm6.Trim & "," & .mstrHeaderNm7.Trim & "," & .mstrHeaderNm8.Trim _
                              & "," & .mstrHeaderNm9.Trim

                    Case Is = C_ヘッダー2
                        strItemData &= .mstrHeaderNm1.Trim & "," & .mstrHeaderNm2.Trim & "," & .mstrHeaderNm3.Trim & "," & .mstrHeaderNm4.Trim _
                              & "," & .mstrHeaderNm5.Trim & "," & .mstrHeaderNm6.Trim & "," & .mstrHeaderNm7.Trim & "," & .mstrHeaderNm8.Trim _
                              & "," & .mstrHeaderNm9.Trim

                    Case Is = C_ヘッダー3
                        strItemData &= .mstrHeaderNm1.Trim & "," & .mstrHeaderNm2.Trim & "," & .mstrHeaderNm3.Trim & "," & .mstrHeaderNm4.Trim _
                              & "," & .mstrHeaderNm5.Trim & "," & .mstrHeaderNm6.Trim & "," & .mstrHeaderNm7.Trim & "," & .mstrHeaderNm8.Trim

                    Case Is = C_ヘッダー4
                        strItemData &= "," & .mstrHeaderNm2.Trim & "," & .mstrHeaderNm3.Trim & "," & .mstrHeaderNm4.Trim & "," & .mstrHeaderNm5.Trim _
                              & "," & .mstrHeaderNm6.Trim

                End Select
            End With
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItemData) Then
            '書込み成功
            Return True
        Else
            '書込み失敗
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function


End Class
