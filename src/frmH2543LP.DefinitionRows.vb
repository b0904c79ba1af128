' Converts definition-file rows, already split into string arrays, into three shared arrays at the
' slot intI the caller passes: checkbox group definitions, radio group definitions and per-item
' definitions. Every converter reads fixed column positions and never reads strData(0). Numeric
' columns go through CInt, CLng or CBool, so a blank or non-numeric column raises a conversion
' error instead of taking a default. Both group converters share one layout: seven group columns,
' then eight rows of four columns. They differ only in how the initial checked state is chosen:
' the checkbox version marks every row whose flag is 2, the radio version only the first.
Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。

    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '定義ファイルから取得した内容を、構造体に変換する
        '③空いている構造体（チェックボックス定義）に設定（引数（戻り値）で返す）
        With gudtチェックボックス項目Data(intI)
            '区分(3)
            .mintFlag = CInt(strData(1))
            'グループボックス名称(4)
            .mstrGbxNm = strData(2)
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの座標X(5)
            .mintLocationX = CInt(strData(3))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの座標Y(6)
            .mintLocationY = CInt(strData(4))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの幅(7)
            .mintSizeWidth = CInt(strData(5))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの高さ(7)
            .mintSizeHeight = CInt(strData(6))

            'ﾁｪｯｸﾎﾞｯｸｽ１使うフラグ(9)
            .mblnchkNm1Flag = CBool(strData(7))
            'ﾁｪｯｸﾎﾞｯｸｽ１表示位置X（10）
            .mintchkNm1_X = CInt(strData(8))
            'ﾁｪｯｸﾎﾞｯｸｽ１表示位置Y（11）
            .mintchkNm1_Y = CInt(strData(9))
            'ﾁｪｯｸﾎﾞｯｸｽ１名称（12）
            .mstrchkNm1 = strData(10).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ２使うフラグ(13)
            .mblnchkNm2Flag = CBool(strData(11))
            'ﾁｪｯｸﾎﾞｯｸｽ２表示位置X（14）
            .mintchkNm2_X = CInt(strData(12))
            'ﾁｪｯｸﾎﾞｯｸｽ２表示位置Y（15）
            .mintchkNm2_Y = CInt(strData(13))
            'ﾁｪｯｸﾎﾞｯｸｽ２名称（16）
            .mstrchkNm2 = strData(14).Trim

            '↓応急対応(iniファイルになかったため)
            'ﾁｪｯｸﾎﾞｯｸｽ３使うフラグ(17)
            .mblnchkNm3Flag = CBool(strData(15))
            'ﾁｪｯｸﾎﾞｯｸｽ３表示位置X（18）
            .mintchkNm3_X = CInt(strData(16))
            'ﾁｪｯｸﾎﾞｯｸｽ３表示位置Y（19）
            .mintchkNm3_Y = CInt(strData(17))
            'ﾁｪｯｸﾎﾞｯｸｽ３名称（20）
            .mstrchkNm3 = strData(18).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ４使うフラグ(21)
            .mblnchkNm4Flag = CBool(strData(19))
            'ﾁｪｯｸﾎﾞｯｸｽ４表示位置X（22）
            .mintchkNm4_X = CInt(strData(20))
            'ﾁｪｯｸﾎﾞｯｸｽ４表示位置Y（23）
            .mintchkNm4_Y = CInt(strData(21))
            'ﾁｪｯｸﾎﾞｯｸｽ４名称（24）
            .mstrchkNm4 = strData(22).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ５使うフラグ(25)
            .mblnchkNm5Flag = CBool(strData(23))
            'ﾁｪｯｸﾎﾞｯｸｽ５表示位置X（26）
            .mintchkNm5_X = CInt(strData(24))
            'ﾁｪｯｸﾎﾞｯｸｽ５表示位置Y（27）
            .mintchkNm5_Y = CInt(strData(25))
            'ﾁｪｯｸﾎﾞｯｸｽ５名称（28）
            .mstrchkNm5 = strData(26).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ６使うフラグ(29)
            .mblnchkNm6Flag = CBool(strData(27))
            'ﾁｪｯｸﾎﾞｯｸｽ６表示位置X（30）
            .mintchkNm6_X = CInt(strData(28))
            'ﾁｪｯｸﾎﾞｯｸｽ６表示位置Y（31）
            .mintchkNm6_Y = CInt(strData(29))
            'ﾁｪｯｸﾎﾞｯｸｽ６名称（32）
            .mstrchkNm6 = strData(30).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ７使うフラグ(33)
            .mblnchkNm7Flag = CBool(strData(31))
            'ﾁｪｯｸﾎﾞｯｸｽ７表示位置X（34）
            .mintchkNm7_X = CInt(strData(32))
            'ﾁｪｯｸﾎﾞｯｸｽ７表示位置Y（35）
            .mintchkNm7_Y = CInt(strData(33))
            'ﾁｪｯｸﾎﾞｯｸｽ７名称（36）
            .mstrchkNm7 = strData(34).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ８使うフラグ(37)
            .mblnchkNm8Flag = CBool(strData(35))
            'ﾁｪｯｸﾎﾞｯｸｽ８表示位置X（38）
            .mintchkNm8_X = CInt(strData(36))
            'ﾁｪｯｸﾎﾞｯｸｽ８表示位置Y（39）
            .mintchkNm8_Y = CInt(strData(37))
            'ﾁｪｯｸﾎﾞｯｸｽ８名称（40）
            .mstrchkNm8 = strData(38).Trim

            'チェックボックス初期状態（ｸﾞﾙｰﾌﾟﾎﾞｯｸｽ内にﾁｪｯｸｸﾞﾙｰﾌﾟが存在するため）
            If CInt(strData(7)) = 2 Then
                '１行目にチェックボックスがある場合
                .mblnchkNm1_Chk = True
            End If
            ' The checks are separate If blocks, not an ElseIf chain, so several rows can start
            ' checked: with strData(7) = "2" and strData(11) = "2", both mblnchkNm1_Chk and
            ' mblnchkNm2_Chk become True. A flag of 2 also converts through CBool to True, so a
            ' row marked 2 is both used and checked, while 1 gives a used but unchecked row. These
            ' blocks only ever assign True; a row whose flag is not 2 keeps whatever _Chk value
            ' the entry already held.
            If CInt(strData(11)) = 2 Then
                '２行目にチェックボックスがある場合
                .mblnchkNm2_Chk = True
            End If
            ' Row n's flag sits at index 7 + 4 × (n − 1); for row 3 that gives 7 + 8 = 15, the
            ' same column already read into mblnchkNm3Flag above.
            If CInt(strData(15)) = 2 Then
                '３行目にチェックボックスがある場合
                .mblnchkNm3_Chk = True
            End If
            ' Flag columns step by four because each row occupies four columns in order: use flag,
            ' X, Y and name.
            If CInt(strData(19)) = 2 Then
                '４行目にチェックボックスがある場合
                .mblnchkNm4_Chk = True
            End If
            If CInt(strData(23)) = 2 Then
                '５行目にチェックボックスがある場合
                .mblnchkNm5_Chk = True
            End If
            If CInt(strData(27)) = 2 Then
                '６行目にチェックボックスがある場合
                .mblnchkNm6_Chk = True
            End If
            If CInt(strData(31)) = 2 Then
                '７行目にチェックボックスがある場合
                .mblnchkNm7_Chk = True
            End If
            ' Row 8 reads index 35, and its name at index 38 is the highest column used, so
            ' strData needs at least 39 elements. A shorter row raises IndexOutOfRangeException
            ' during the assignments above, before these checks run, leaving the entry partly
            ' filled.
            If CInt(strData(35)) = 2 Then
                '８行目にチェックボックスがある場合
                .mblnchkNm8_Chk = True
            End If

        End With

    End Sub

    ''' <summary>
    ''' ラジオボックス定義設定
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '定義ファイルから取得した内容を、構造体に変換する
        '③空いている構造体（チェックボックス定義）に設定（引数（戻り値）で返す）
        With gudtラジオボックス項目Data(intI)
            '区分(3)
            .mintFlag = CInt(strData(1))
            'グループボックス名称(4)
            .mstrGbxNm = strData(2)
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの座標X(5)
            .mintLocationX = CInt(strData(3))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの座標Y(6)
            .mintLocationY = CInt(strData(4))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの幅(7)
            .mintSizeWidth = CInt(strData(5))
            'ｸﾞﾙｰﾌﾟﾎﾞｯｸｽｺﾝﾄﾛｰﾙの高さ(7)
            .mintSizeHeight = CInt(strData(6))

            'ﾁｪｯｸﾎﾞｯｸｽ１使うフラグ(9)
            .mblnchkNm1Flag = CBool(strData(7))
            'ﾁｪｯｸﾎﾞｯｸｽ１表示位置X（10）
            .mintchkNm1_X = CInt(strData(8))
            'ﾁｪｯｸﾎﾞｯｸｽ１表示位置Y（11）
            .mintchkNm1_Y = CInt(strData(9))
            'ﾁｪｯｸﾎﾞｯｸｽ１名称（12）
            .mstrchkNm1 = strData(10).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ２使うフラグ(13)
            .mblnchkNm2Flag = CBool(strData(11))
            'ﾁｪｯｸﾎﾞｯｸｽ２表示位置X（14）
            .mintchkNm2_X = CInt(strData(12))
            'ﾁｪｯｸﾎﾞｯｸｽ２表示位置Y（15）
            .mintchkNm2_Y = CInt(strData(13))
            'ﾁｪｯｸﾎﾞｯｸｽ２名称（16）
            .mstrchkNm2 = strData(14).Trim

            '↓応急対応(iniファイルになかったため)
            'ﾁｪｯｸﾎﾞｯｸｽ３使うフラグ(17)
            .mblnchkNm3Flag = CBool(strData(15))
            'ﾁｪｯｸﾎﾞｯｸｽ３表示位置X（18）
            .mintchkNm3_X = CInt(strData(16))
            'ﾁｪｯｸﾎﾞｯｸｽ３表示位置Y（19）
            .mintchkNm3_Y = CInt(strData(17))
            'ﾁｪｯｸﾎﾞｯｸｽ３名称（20）
            .mstrchkNm3 = strData(18).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ４使うフラグ(21)
            .mblnchkNm4Flag = CBool(strData(19))
            'ﾁｪｯｸﾎﾞｯｸｽ４表示位置X（22）
            .mintchkNm4_X = CInt(strData(20))
            'ﾁｪｯｸﾎﾞｯｸｽ４表示位置Y（23）
            .mintchkNm4_Y = CInt(strData(21))
            'ﾁｪｯｸﾎﾞｯｸｽ４名称（24）
            .mstrchkNm4 = strData(22).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ５使うフラグ(25)
            .mblnchkNm5Flag = CBool(strData(23))
            'ﾁｪｯｸﾎﾞｯｸｽ５表示位置X（26）
            .mintchkNm5_X = CInt(strData(24))
            'ﾁｪｯｸﾎﾞｯｸｽ５表示位置Y（27）
            .mintchkNm5_Y = CInt(strData(25))
            'ﾁｪｯｸﾎﾞｯｸｽ５名称（28）
            .mstrchkNm5 = strData(26).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ６使うフラグ(29)
            .mblnchkNm6Flag = CBool(strData(27))
            'ﾁｪｯｸﾎﾞｯｸｽ６表示位置X（30）
            .mintchkNm6_X = CInt(strData(28))
            'ﾁｪｯｸﾎﾞｯｸｽ６表示位置Y（31）
            .mintchkNm6_Y = CInt(strData(29))
            'ﾁｪｯｸﾎﾞｯｸｽ６名称（32）
            .mstrchkNm6 = strData(30).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ７使うフラグ(33)
            .mblnchkNm7Flag = CBool(strData(31))
            'ﾁｪｯｸﾎﾞｯｸｽ７表示位置X（34）
            .mintchkNm7_X = CInt(strData(32))
            'ﾁｪｯｸﾎﾞｯｸｽ７表示位置Y（35）
            .mintchkNm7_Y = CInt(strData(33))
            'ﾁｪｯｸﾎﾞｯｸｽ７名称（36）
            .mstrchkNm7 = strData(34).Trim

            'ﾁｪｯｸﾎﾞｯｸｽ８使うフラグ(37)
            .mblnchkNm8Flag = CBool(strData(35))
            'ﾁｪｯｸﾎﾞｯｸｽ８表示位置X（38）
            .mintchkNm8_X = CInt(strData(36))
            'ﾁｪｯｸﾎﾞｯｸｽ８表示位置Y（39）
            .mintchkNm8_Y = CInt(strData(37))
            'ﾁｪｯｸﾎﾞｯｸｽ８名称（40）
            .mstrchkNm8 = strData(38).Trim

            'チェックボックス初期状態（ｸﾞﾙｰﾌﾟﾎﾞｯｸｽ内にﾁｪｯｸｸﾞﾙｰﾌﾟが存在するため）
            If CInt(strData(7)) = 2 Then
                '１行目にチェックボックスがある場合
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                '２行目にチェックボックスがある場合
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                '３行目にチェックボックスがある場合
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                '４行目にチェックボックスがある場合
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                '５行目にチェックボックスがある場合
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                '６行目にチェックボックスがある場合
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                '７行目にチェックボックスがある場合
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                '８行目にチェックボックスがある場合
                .mblnchkNm8_Chk = True
            End If

        End With

    End Sub

    ''' <summary>
    ''' Fills gudt項目Data(intI) from one item row, reading columns 1 through 18, so strData needs at
    ''' least 19 elements. The kind in column 2 is stored before the later branch reads .mintFlag,
    ''' so that order must stay. Columns 1, 11, 17 and 18 are copied as untrimmed text, unlike the
    ''' group converters' name columns.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '定義ファイルから取得した内容を、構造体に変換する
        '①空いている構造体に設定（引数（戻り値）で返す）
        With gudt項目Data(intI)
            '名称(3)
            .mstrName = strData(1)
            '区分(4)
            .mintFlag = CInt(strData(2))
            '設定キー、コントロール判別(5)
            .mintKey = CInt(strData(3))
            '座標X(8)
            .mintPosX = CInt(strData(4))
            '座標Y(9)
            .mintPosY = CInt(strData(5))
            'タブインデックス(10)
            .mintIndex = CInt(strData(6))
            '移動許可(11)
            .mintTabStop = CInt(strData(7))
            'ホームドクター(12)
            .mintHome = CInt(strData(8))
            '移動順(13)
            .mintOrder = CInt(strData(9))
            '補足説明有り(14)
            .mintNoteFlag = CInt(strData(10))
            '補足説明内容(15)
            .mstrNoteContents = strData(11)
            'テキストに抽出フラグ(19)
            If .mintFlag = 1 Then
                '区分が「文字入力域」のとき「テキストに抽出」フラグが有効
                .mintToTxtFlag = CInt(strData(12))
            Else
                ' Any kind other than 1 stores 0 and ignores column 12 entirely. For example, kind
                ' 2 with strData(12) = "1" still yields mintToTxtFlag = 0, and column 12 is not
                ' converted at all, so it may hold non-numeric text for those kinds.
                .mintToTxtFlag = 0
            End If
            '初期値（自）(16)
            '初期値（至）(17)
            '文字項目でも数字として扱えるものは数字に変換
            If intI = C_品番 Then
                ' The branch keys on the array slot, not on the item kind. Slot C_品番 alone keeps its
                ' default range as text and leaves the Long range fields unset. An item moved to
                ' another slot would have its values go through CLng.
                .mstrInitFrom = strData(13)
                ' Only the upper bound is trimmed; the lower bound keeps any surrounding spaces
                ' from the row.
                .mstrInitTo = strData(14).Trim
            Else
                ' Every other slot needs both columns to be numeric. A blank or text value makes
                ' CLng throw, and a value such as "0010" becomes 10, losing its leading zeros. The
                ' text fields mstrInitFrom and mstrInitTo are not assigned for these slots.
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            '入力最大バイト数(18)
            .mintNnsMaxByte = CInt(strData(15))
            'データ複写時フラグ(19)
            .mintCopyFlag = CInt(strData(16))
            'メモ（１）
            .mstrMemo1 = strData(17)
            'メモ（２）
            .mstrMemo2 = strData(18)
        End With

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is the designer's container and can be Nothing when the form holds nothing
        ' that needs it. The check also skips this branch when disposing is False, the finalizer
        ' path, where managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base Form releases its own resources, including its window
        ' handle.
        MyBase.Dispose(disposing)
    End Sub

End Class
