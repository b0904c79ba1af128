Imports System.Drawing.Printing
Imports System.IO

Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region "定義番号"
    ''' <summary>
    ''' The slots of gudt項目Data, gudtチェックボックス項目Data, gudtラジオボックス項目Data, gudt帳票ヘッダー項目Data and
    ''' gudtCommandData that each definition row is copied into; the numbers are the module's C_ constants
    ''' and the Key field of each definition row.
    ''' </summary>
    Private Enum ctl_lbl_Dat
        タイトル = 0
    End Enum

    ''' <summary>
    ''' Each member equals a shared C_ constant, so the enum name and the constant index the same
    ''' slot in gudt項目Data.
    ''' </summary>
    Private Enum ctl_txt_Dat
        店舗 = C_店舗
        開始年月 = C_年月
        日付 = C_日付
        大分類 = C_大分
        分類 = C_分類
        部門 = C_部門
        仕入先 = C_仕入先
        メーカー = C_メーカー
        商品 = C_商品
        得意先 = C_得意先
        担当者 = C_担当者
        クラス = C_クラス
        委託 = C_委託
        レポート = C_レポート
        レジ = C_レジ
        品番 = C_品番
        カラー = C_カラー
        サイズ = C_サイズ
        季節 = C_季節
        年月日 = C_年月日
        年月日２ = C_年月日２
        年月日３ = C_年月日３
        年月日４ = C_年月日４
        年月日５ = C_年月日５
        店舗１ = C_店舗１
        テンダー = C_テンダー
    End Enum

    Private Enum ctl_chk_Dat
        集計 = C_チェック1
        テンポラリ区分 = C_チェック2
    End Enum

    Private Enum ctl_rdo_Dat
        出力対象 = C_ラジオ1
        出力単位 = C_ラジオ2
        集計対象 = C_ラジオ3
    End Enum

    Private Enum eHeader
        ヘッダーA = C_ヘッダー1
        ヘッダーB = C_ヘッダー2
        ヘッダーC = C_ヘッダー3
        ヘッダーD = C_ヘッダー4
    End Enum

    Private Enum eCommand
        CMD1 = 1
        CMD2 = 2
        CMD3 = 3
        CMD4 = 4
        CMD5 = 5
    End Enum
#End Region

    '========================================================================================
    '機能      : 数値変換
    '返り値    : 入力値の'/'を除いた整数（2026/11/30 → 20261130）、数値でなければ 0
    '========================================================================================
    Private Function fncCheck_CInt(ByVal strText As String) As Integer
        Dim intValue As Integer
        ' Every "/" is removed before parsing, so "2026/11/3" gives 2026113. Empty text, letters
        ' or a value beyond the Integer range make TryParse fail, and the result is 0.
        If Integer.TryParse(Replace(strText, "/", ""), intValue) Then
            Return intValue
        End If
        Return 0
    End Function

    '========================================================================================
    '機能      : プリンター確認
    '返り値    : インストール済みならその名称、なければ既定のプリンター名（無ければ空）
    '========================================================================================
    Private Function fncCheckPrinter(ByVal strPrinter As String) As String
        ' The match is exact and case-sensitive, and surrounding blanks are not trimmed here, so
        ' callers pass a trimmed name.
        For Each strName As String In PrinterSettings.InstalledPrinters
            If strName = strPrinter Then
                Return strPrinter
            End If
        Next
        ' When no installed printer matches, the default printer's name is used. If PrinterName is
        ' Nothing, the result is an empty string.
        Return If(New PrinterSettings().PrinterName, "")
    End Function

    '========================================================================================
    '機能      : プリンター設定の保存（frmH2543LP_設定から）
    '機能説明  : 画面定義ファイルのXmlプリンターを書き換え、プリンター表示とヘッダーに反映する
    '========================================================================================
    Friend Sub subPrinter_Save(ByVal strPrinter As String)
        mXml画面定義.Xmlプリンター = strPrinter
        ' False means the file is overwritten, not appended to. The whole mXml画面定義 object is
        ' serialized in Shift_JIS, so every other definition value is written back as it is held
        ' in memory.
        Dim writingFileStream As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(writingFileStream, mXml画面定義)
        writingFileStream.Close()

        gstrPrinterNm = strPrinter
        ' The label shows the checked name, which may be the default printer. Header slot 11 and
        ' gstrPrinterNm keep the name exactly as given.
        lblPrinter.Text = fncCheckPrinter(strPrinter.Trim)
        CntHP.mcntHP_NAME(11) = strPrinter
        CntHP.mcntHP_Disp()
    End Sub

    '========================================================================================
    '機能      : カレンダー表示
    '機能説明  : 入力域の横にカレンダーを出し、選んだ日を yyyy/MM/dd で入力域に書く。Escは変更なし
    '========================================================================================
    Private Sub subShowCalendar(ByVal ctl As Control)
        ' The current text round-trips through fncCheck_CInt, e.g. "2026/11/01" becomes 20261101
        ' and then "2026/11/01". Empty or bad text gives 0, which is "0000/00/00" and not a date,
        ' so the next line falls back to Today.
        Dim strDate As String = Format(fncCheck_CInt(ctl.Text), "0000/00/00")
        Dim frmCal As New Form
        Dim calDate As New MonthCalendar

        calDate.MaxSelectionCount = 1
        calDate.SetDate(If(IsDate(strDate), CDate(strDate), Today))
        ' The handlers capture ctl and frmCal. Picking a date writes it back and closes the popup,
        ' which ends the ShowDialog below.
        AddHandler calDate.DateSelected, Sub(sender As Object, e As DateRangeEventArgs)
                                             ctl.Text = Format(e.Start, "yyyy/MM/dd")
                                             frmCal.Close()
                                         End Sub
        AddHandler calDate.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                        If e.KeyCode = Keys.Escape Then frmCal.Close()
                                    End Sub

        With frmCal
            .FormBorderStyle = FormBorderStyle.None
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.Manual
            ' The popup opens at the control's top-right corner, converted to screen coordinates
            ' because the borderless form is placed manually.
            .Location = ctl.PointToScreen(New Point(ctl.Width, 0))
            .Controls.Add(calDate)
            .ClientSize = calDate.Size
            ' ShowDialog blocks until a date is picked or Esc is pressed. Disposing the form
            ' afterwards also disposes the calendar it holds.
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub

End Class
