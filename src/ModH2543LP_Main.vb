' Holds the global state that the program's forms and master-lookup objects share, and sets it up
' at startup. fncStartMain must run first. It points every master class and helper form at the one
' connection and common-DB object in gobjCommDB, copies the XML startup settings into the
' gintIni/gstrIni fields, loads the system master (startup fails if that read fails) and then
' reads a series of optional name-master settings into flags. subMainDataTable_Set builds
' gdtbMain, whose key and columns depend on gudt検索条件.bln商品コード単位, so the search conditions must be
' filled in before it is called. The name helpers reuse the shared master objects and overwrite
' their key fields on each call.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.Common
Imports Oracle.DataAccess.Client
Imports System.Data
Imports clsCommDB
Imports clsTENPO
Imports clsBUMON
Imports clsHINBAN
Imports clsSYOHN
Imports clsSNAME
Imports clsSYSTM
Imports clsTANTO
Imports clsTAXMF
Imports cls共通
Imports frmMASTER_GET
Imports Frmプリント範囲
Imports Frm店舗選択
Imports FrmMT2_SYOHN_GET

Module ModH2543LP_Main

    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "H2543LP"

    ''' <summary>
    ''' These fields are filled from the XML startup settings inside fncStartMain. Until it runs
    ''' they hold zero, False or Nothing.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
    ''' <summary>
    ''' Read from name-master entry 999/40 at startup and then copied into
    ''' gobjSyohn.mintSyohnTenpoLock, so both hold the same value.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer

    ''' <summary>
    ''' These three flags start False and become True only when their name-master entry (999/49,
    ''' 999/50, 999/52) exists with a positive VALUE1.
    ''' </summary>
    Public gblnColorNameType As Boolean
    Public gblnSizeNameType As Boolean
    Public gblnSenmonten As Boolean

    ''' <summary>
    ''' Set True only when name-master entry 999/97 exists with a positive VALUE1.
    ''' </summary>
    Public gblnBumonZkubnNot2 As Boolean

    Public Const C_MAX_項目 As Integer = 99
    Public Const C_MAX_Fkey As Integer = 24
    Public Const C_SIZE_INIT As Integer = 5
    Public Const C_本部店舗 As Integer = 99999
    ''' <summary>
    ''' In VB.NET a declaration list with a single As clause gives every listed variable that type,
    ''' so all three are Integer.
    ''' </summary>
    Public gintTAXKUBN, gintTAXCOMP, gintReadMax As Integer
    Public gint期首 As Integer

    Public gint締日 As Integer

    Public gint端数処理 As Integer
    Public gint発注区分 As Integer
    Public gint発注方法 As Integer

    Public gintPrintType As Integer

    Public gintIni発仕分配 As Integer
    Public gintIni伝票変更Pass As Integer
    Public gintIni伝票削除Pass As Integer
    Public gintIni下代表示 As Integer
    Public gstrIniプリンター As String
    Public gintIni合計検証 As Integer
    Public gintIni複数実行 As Integer
    Public gintIni履歴実行 As Integer
    Public gintIniMATE As Integer

    Public gstrAPL_PATH As String
    ''' <summary>
    ''' Captured once in fncStartMain, right after pfcGetSysdate, so they record the start moment
    ''' and are not refreshed later.
    ''' </summary>
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer


    ''' <summary>
    ''' Replaced with a new table each time subMainDataTable_Set runs.
    ''' </summary>
    Public gdtbMain As DataTable
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintSwitchMakerSiire As Integer

    ''' <summary>
    ''' This connection object is separate from gobjCommDB.mcnnMate. fncStartMain hands the latter
    ''' to the master objects and forms, not this one.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' One common-DB instance is shared. The master objects and forms below receive it and its
    ''' connection in fncStartMain.
    ''' </summary>
    Public gobjCommDB As New mclsCommDB
    Public gobjTenpo As New mclsTENPO
    Public gobjBumon As New mclsBUMON
    Public gobjHinban As New mclsHINBAN
    Public gobjSyohn As New mclsSYOHN
    Public gobjSNAME As New mclsSNAME
    Public gobjSystm As New mclsSYSTM
    Public gobjTanto As New mclsTANTO
    Public gobjTaxmf As New mclsTAXMF
    Public gobjPassWord As New mFrmPassWord
    Public gobj日付管理 As New mCls日付管理
    Public gobj共通TAX As New mclsTAX
    Public gobj共通JAN As New mClsＪＡＮ管理
    Public gobj共通4Out5in As New mcls4Out5in
    Public gFrmMs_Get As New mfrmMASTER_GET

    Public gFrmプリント範囲 As New mFrmプリント範囲
    Public gFrm店舗選択 As New mFrm店舗選択
    Public gFrmMT2_Syohn_Get As New mFrmMT2_SYOHN_GET
    Public gdtbPrint As DataTable = Nothing
    Public gblnFlgGuidMsg残す As Boolean = False 'true:残す　false:残さない

    ''' <summary>
    ''' These initial values stay in effect if fncStartMain exits early after a failed system-master
    ''' read. Otherwise fncStartMain resets each one to the same default just before its lookup.
    ''' </summary>
    Public gint値引端数処理 As Integer = 0
    Public gblnUse As Boolean = True
    Public gblnDiffSiire As Boolean = True
    Public gblnInAllTenpo As Boolean = False
    Public gintS_DateMode As Integer = 0
    Public gintRound原価 As Integer = 0
    Public gintRound売価 As Integer = 0

    ''' <summary>
    ''' Each B colour is a paler partner of the F colour with the same suffix, with every channel at
    ''' least 190. For example, 表示 is (40,255,40) and its partner is (190,255,190).
    ''' </summary>
    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)

    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)

    Public gcntFP As New cntFkeyPanel.cntFkeyPanel

    ''' <summary>
    ''' Search conditions shared across the program. The udtBUMON_SET and udtGROUP_SET arrays are
    ''' Nothing until assigned. Copying the structure copies its scalar fields, but both copies then
    ''' refer to the same arrays.
    ''' </summary>
    Public Structure gudt検索条件Def
        Public strTENPO_CD As String
        Public strTENPO_NM As String
        Public intTenpo_Max As Integer
        Public intTenpo_Sel As Integer
        Public strBUMON_CD As String
        Public strBUMON_NM As String
        Public intBumon_Max As Integer
        Public intBumon_Sel As Integer
        Public intGroup_Max As Integer
        Public udtBUMON_SET() As mFrm品番選択.B_Data
        Public udtGROUP_SET() As mFrm品番選択.G_Data
        Public strMAKER_CD As String
        Public strMAKER_NM As String
        Public intmaker_Max As Integer
        Public intmaker_Sel As Integer
        Public strHINBAN_CD As String
        Public strHINBAN_NM As String
        Public intHinban_Max As Integer
        Public intHinban_Sel As Integer
        Public int売上期間 As Integer
        Public bln商品コード単位 As Boolean
        Public bln品番単位 As Boolean
        ''' <summary>
        ''' A new structure holds 0 here, which is すべて, so the default selection covers every row.
        ''' </summary>
        Public int出力対象 As enm出力対象
        Public intSelect_F As Integer
        Public intSelect_T As Integer
        Public intDate0_F As Integer
        Public intDate0_T As Integer
        Public intDate1_F As Integer
        Public intDate1_T As Integer
        Public intDate2_F As Integer
        Public intDate2_T As Integer
        Public intDate3_F As Integer
        Public intDate3_T As Integer
        Public strTENPO As String
        Public strHINBAN As String
        Public strZKUBN As String
        Public strSYOHN As String
    End Structure

    Public Enum enm出力対象
        すべて = 0
        在庫あり = 1
        在庫なし = 2
    End Enum

    ''' <summary>
    ''' subMainDataTable_Set reads bln商品コード単位 from this variable to decide the table layout.
    ''' </summary>
    Public gudt検索条件 As gudt検索条件Def

    Public blnFirstSyori As Boolean
    ''' <summary>
    ''' A second, distinct instance of the same class as gobj日付管理. The two do not share state
    ''' through this module.
    ''' </summary>
    Public g日付管理 As New mCls日付管理

    Public intMainDTB_Count As Integer

    Public blnSyoriGo As Boolean = False

    Public gdecKYAKU As Decimal
    Public gdecKOSU As Decimal
    Public gdecKINGAKU As Decimal

    ''' <summary>
    ''' Returns True unless the system-master read fails. The result is set to True at the start, so
    ''' every other path returns True, including failed optional lookups.
    ''' </summary>
    Public Function fncStartMain() As Boolean

        fncStartMain = True

        ' These assignments come first so that gobjSystm and gobjSNAME already hold the shared
        ' connection and common-DB object when they are queried further down.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gFrm店舗選択.mcnnMate = gobjCommDB.mcnnMate
        gFrmMT2_Syohn_Get.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjTaxmf.mobjcommDB = gobjCommDB

        ' The forms expose the common-DB object under different member names (mobjCmn, gobjCommDB,
        ' gobjcommDB), but the same instance goes to each.
        gFrmMs_Get.mobjCmn = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gFrm店舗選択.gobjcommDB = gobjCommDB
        gFrmMT2_Syohn_Get.mobjCmn = gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are read immediately below.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' CInt, CLng and CBool convert each setting. A value that cannot be converted throws, and
        ' nothing here catches it, so startup stops at that setting.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni合計検証 = CInt(gobjCommDB.Xml初期設定.Xml合計検証)
        gintIni複数実行 = CInt(gobjCommDB.Xml初期設定.Xml複数実行)
        gintIni履歴実行 = CInt(gobjCommDB.Xml初期設定.Xml履歴実行)
        gintIniMATE = CInt(gobjCommDB.Xml初期設定.XmlMATE)

        gintIni発仕分配 = CInt(gobjCommDB.Xml初期設定.Xml発仕分配)
        gintIni伝票変更Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票変更Pass)
        gintIni伝票削除Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票削除Pass)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        ' Slot 0 is cleared and keyed by company before the fetch. This is the only mandatory
        ' read. On failure the user is told and the function returns False, which skips all later
        ' name-master reads and leaves those flags at their declared initial values.
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社

            If .fncシステム_get = True Then
                gint端数処理 = .mudtSYSTM(0).mintHASU
                ' This line refers to gobjSystm explicitly inside the With block, but it is the
                ' same object as the leading-dot references.
                gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
                gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
            Else
                MsgBox("システムマスター情報の取得に失敗しました。強制終了します。")
                fncStartMain = False
                Exit Function
            End If
        End With

        ' Each block below keys slot 0 by company, main 999 and a sub number, then resets its
        ' target to a default before fetching. A missing entry therefore leaves the default. Here
        ' only a VALUE1 above zero changes the flag: 0 or a negative value keeps gblnUse True, and
        ' 1 makes it False.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 23
            gblnUse = True
            If .fncその他名_get() = True Then
                If 0 < .mudtSNAME(0).mdecVALUE1 Then
                    gblnUse = False
                End If
            End If
        End With

        ' Entry 999/24 uses the same rule as 999/23: default True, and a positive VALUE1 turns it
        ' False.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 24
            gblnDiffSiire = True
            If .fncその他名_get() = True Then
                If 0 < .mudtSNAME(0).mdecVALUE1 Then
                    gblnDiffSiire = False
                End If
            End If
        End With

        ' Entry 999/27 uses the opposite sense: default False, and a positive VALUE1 turns it
        ' True.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 27
            gblnInAllTenpo = False
            If .fncその他名_get() = True Then
                If 0 < .mudtSNAME(0).mdecVALUE1 Then
                    gblnInAllTenpo = True
                End If
            End If
        End With

        ' The numeric value is copied here rather than tested. Assigning the Decimal to an Integer
        ' rounds to the nearest even integer on ties, so 2.5 becomes 2 and 3.5 becomes 4.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            gintSyohnTenpoLock = 0
            If .fncその他名_get() = True Then
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' The copy happens after the lookup, so gobjSyohn receives 0 when entry 999/40 is absent.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 49
            gblnColorNameType = False
            ' Because And does not short-circuit, VALUE1 is read even when the fetch fails. The
            ' condition is True only when the fetch succeeded and VALUE1 is positive.
            If .fncその他名_get() = True And 0 < .mudtSNAME(0).mdecVALUE1 Then
                gblnColorNameType = True
            End If
        End With

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 50
            gblnSizeNameType = False
            If .fncその他名_get() = True And 0 < .mudtSNAME(0).mdecVALUE1 Then
                gblnSizeNameType = True
            End If
        End With

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 52
            gblnSenmonten = False
            If .fncその他名_get() = True And 0 < .mudtSNAME(0).mdecVALUE1 Then
                gblnSenmonten = True
            End If
        End With

        ' Entries 999/65 and 999/68 supply numeric settings. Each stays at 0 when its entry is
        ' absent.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 65
            gint値引端数処理 = 0
            If .fncその他名_get() = True Then
                gint値引端数処理 = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 68
            gintS_DateMode = 0
            If .fncその他名_get() = True Then
                gintS_DateMode = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 97
            gblnBumonZkubnNot2 = False
            If .fncその他名_get() = True And 0 < .mudtSNAME(0).mdecVALUE1 Then
                gblnBumonZkubnNot2 = True
            End If
        End With

        ' One entry, 999/302, supplies both rounding settings, VALUE1 for 原価 and VALUE2 for 売価.
        ' Both reset to 0 first, so a missing entry zeroes both.
        gintRound原価 = 0
        gintRound売価 = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 302
            If .fncその他名_get() = True Then
                gintRound原価 = .mudtSNAME(0).mdecVALUE1
                gintRound売価 = .mudtSNAME(0).mdecVALUE2
            End If
        End With

        ' Stays 0 unless entry 999/330 exists, in which case its VALUE1 is copied as an Integer.
        gintSwitchMakerSiire = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 330
            If .fncその他名_get() = True Then
                gintSwitchMakerSiire = .mudtSNAME(0).mdecVALUE1
            End If
        End With

    End Function

    ''' <summary>
    ''' Builds a fresh, empty table and assigns it to gdtbMain, so rows in any previous table are no
    ''' longer reachable through gdtbMain. Its layout is fixed by bln商品コード単位 at the moment of the
    ''' call.
    ''' </summary>
    Public Sub subMainDataTable_Set()

        gdtbMain = New DataTable
        ' The table was just created, so Clear has no rows to remove here.
        gdtbMain.Clear()

        Dim dcKey() As DataColumn
        Dim intKey As Integer

        With gdtbMain
            intKey = 0
            ' intKey first serves as the array's upper bound. A value of 2 gives three key slots
            ' (HINBAN, JAN, TENPO) and 1 gives two (HINBAN, TENPO). It is then reset to 0 and
            ' reused as the fill index, so the final increment always lands on the upper bound.
            If gudt検索条件.bln商品コード単位 = True Then
                intKey = 2
            Else
                intKey = 1
            End If
            ReDim dcKey(intKey)

            intKey = 0
            dcKey(intKey) = .Columns.Add("HINBAN", GetType(String))
            .Columns("HINBAN").DefaultValue = ""
            If gudt検索条件.bln商品コード単位 = True Then
                intKey += 1
                dcKey(intKey) = .Columns.Add("JAN", GetType(Long))
                .Columns("JAN").DefaultValue = 0
            End If
            intKey += 1
            dcKey(intKey) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            ' The primary key is composite. Adding a second row with the same HINBAN, JAN (when
            ' present) and TENPO raises a ConstraintException, and Rows.Find needs key values in
            ' this column order.
            .PrimaryKey = dcKey

            .Columns.Add("HINBAN_NM", GetType(String))
            .Columns("HINBAN_NM").DefaultValue = ""
            ' JAN_NM, COLOR and SSIZE exist only in product-code mode. Code that reads them must
            ' check the same flag, or the column lookup fails.
            If gudt検索条件.bln商品コード単位 = True Then
                .Columns.Add("JAN_NM", GetType(String))
                .Columns("JAN_NM").DefaultValue = ""
                .Columns.Add("COLOR", GetType(String))
                .Columns("COLOR").DefaultValue = ""
                .Columns.Add("SSIZE", GetType(String))
                .Columns("SSIZE").DefaultValue = ""
            End If
            .Columns.Add("TENPO_NM", GetType(String))
            .Columns("TENPO_NM").DefaultValue = ""
            .Columns.Add("SSDATE", GetType(Integer))
            .Columns("SSDATE").DefaultValue = 0

            ' The SIR, IDO and URI groups each have KOSU, DKEI and UKEI columns plus BH_ and
            ' KIKAN_ variants. The zero defaults mean new rows from NewRow start with zero totals
            ' and can be accumulated without DBNull checks.
            .Columns.Add("SIR_KOSU", GetType(Decimal))
            .Columns("SIR_KOSU").DefaultValue = 0
            .Columns.Add("SIR_DKEI", GetType(Decimal))
            .Columns("SIR_DKEI").DefaultValue = 0
            .Columns.Add("SIR_UKEI", GetType(Decimal))
            .Columns("SIR_UKEI").DefaultValue = 0
            .Columns.Add("SIR_BH_KOSU", GetType(Decimal))
            .Columns("SIR_BH_KOSU").DefaultValue = 0
            .Columns.Add("SIR_BH_DKEI", GetType(Decimal))
            .Columns("SIR_BH_DKEI").DefaultValue = 0
            .Columns.Add("SIR_BH_UKEI", GetType(Decimal))
            .Columns("SIR_BH_UKEI").DefaultValue = 0
            .Columns.Add("SIR_KIKAN_KOSU", GetType(Decimal))
            .Columns("SIR_KIKAN_KOSU").DefaultValue = 0
            .Columns.Add("SIR_KIKAN_DKEI", GetType(Decimal))
            .Columns("SIR_KIKAN_DKEI").DefaultValue = 0
            .Columns.Add("SIR_KIKAN_UKEI", GetType(Decimal))
            .Columns("SIR_KIKAN_UKEI").DefaultValue = 0

            .Columns.Add("IDO_KOSU", GetType(Decimal))
            .Columns("IDO_KOSU").DefaultValue = 0
            .Columns.Add("IDO_DKEI", GetType(Decimal))
            .Columns("IDO_DKEI").DefaultValue = 0
            .Columns.Add("IDO_UKEI", GetType(Decimal))
            .Columns("IDO_UKEI").DefaultValue = 0
            .Columns.Add("IDO_BH_KOSU", GetType(Decimal))
            .Columns("IDO_BH_KOSU").DefaultValue = 0
            .Columns.Add("IDO_BH_DKEI", GetType(Decimal))
            .Columns("IDO_BH_DKEI").DefaultValue = 0
            .Columns.Add("IDO_BH_UKEI", GetType(Decimal))
            .Columns("IDO_BH_UKEI").DefaultValue = 0
            .Columns.Add("IDO_KIKAN_KOSU", GetType(Decimal))
            .Columns("IDO_KIKAN_KOSU").DefaultValue = 0
            .Columns.Add("IDO_KIKAN_DKEI", GetType(Decimal))
            .Columns("IDO_KIKAN_DKEI").DefaultValue = 0
            .Columns.Add("IDO_KIKAN_UKEI", GetType(Decimal))
            .Columns("IDO_KIKAN_UKEI").DefaultValue = 0

            .Columns.Add("URI_KOSU", GetType(Decimal))
            .Columns("URI_KOSU").DefaultValue = 0
            .Columns.Add("URI_DKEI", GetType(Decimal))
            .Columns("URI_DKEI").DefaultValue = 0
            .Columns.Add("URI_UKEI", GetType(Decimal))
            .Columns("URI_UKEI").DefaultValue = 0
            .Columns.Add("URI_BH_KOSU", GetType(Decimal))
            .Columns("URI_BH_KOSU").DefaultValue = 0
            .Columns.Add("URI_BH_DKEI", GetType(Decimal))
            .Columns("URI_BH_DKEI").DefaultValue = 0
            .Columns.Add("URI_BH_UKEI", GetType(Decimal))
            .Columns("URI_BH_UKEI").DefaultValue = 0
            .Columns.Add("URI_KIKAN_KOSU", GetType(Decimal))
            .Columns("URI_KIKAN_KOSU").DefaultValue = 0
            .Columns.Add("URI_KIKAN_DKEI", GetType(Decimal))
            .Columns("URI_KIKAN_DKEI").DefaultValue = 0
            .Columns.Add("URI_KIKAN_UKEI", GetType(Decimal))
            .Columns("URI_KIKAN_UKEI").DefaultValue = 0
            ' URI_KIKAN_URKEI has no counterpart in the SIR or IDO groups.
            .Columns.Add("URI_KIKAN_URKEI", GetType(Decimal))
            .Columns("URI_KIKAN_URKEI").DefaultValue = 0

            ' ZAI and BHZ hold only the three base columns, with no BH_ or KIKAN_ variants.
            .Columns.Add("ZAI_KOSU", GetType(Decimal))
            .Columns("ZAI_KOSU").DefaultValue = 0
            .Columns.Add("ZAI_DKEI", GetType(Decimal))
            .Columns("ZAI_DKEI").DefaultValue = 0
            .Columns.Add("ZAI_UKEI", GetType(Decimal))
            .Columns("ZAI_UKEI").DefaultValue = 0

            .Columns.Add("BHZ_KOSU", GetType(Decimal))
            .Columns("BHZ_KOSU").DefaultValue = 0
            .Columns.Add("BHZ_DKEI", GetType(Decimal))
            .Columns("BHZ_DKEI").DefaultValue = 0
            .Columns.Add("BHZ_UKEI", GetType(Decimal))
            .Columns("BHZ_UKEI").DefaultValue = 0

            .Columns.Add("DELETE_FLAG", GetType(Integer))
            .Columns("DELETE_FLAG").DefaultValue = 0
        End With

    End Sub

    ''' <summary>
    ''' Keys the shared gobjTenpo by company and code and checks it. On success it returns the store
    ''' name. Otherwise it returns the first line of message 87, or an empty string if that message
    ''' also cannot be read. Each call overwrites gobjTenpo's key and result fields.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        Dim blnRet As Boolean
        Dim strNm As String = ""

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .mintCD = intCd
            blnRet = .fncTENPO_Check()
            If blnRet = True Then
                strNm = .mstrTENPO_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strNm = .mstrMsg_1
                    End If
                End With
            End If
        End With

        Return strNm
    End Function

    ''' <summary>
    ''' Follows the same lookup pattern as the store helper, using gobjTanto and a Long code, with
    ''' the same message-87 fallback and empty-string last resort.
    ''' </summary>
    Public Function gFnc担当名称取得(ByVal lngCd As Long) As String
        Dim blnRet As Boolean
        Dim strNm As String = ""

        With gobjTanto
            .mintKAISYA = gintIni会社
            .mlngCD = lngCd
            blnRet = .fncTANTO_Check()
            If blnRet = True Then
                strNm = .mstrTANTO_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strNm = .mstrMsg_1
                    End If
                End With
            End If
        End With

        Return strNm
    End Function

    ''' <summary>
    ''' Follows the same pattern using gobjHinban.Fnc品番_Check_2. It overwrites mstrHINBAN on the
    ''' shared object.
    ''' </summary>
    Public Function gFnc品番名称取得(ByVal strHinban As String) As String
        Dim blnRet As Boolean
        Dim strNm As String = ""

        With gobjHinban
            .mintKAISYA = gintIni会社
            .mstrHINBAN = strHinban
            blnRet = .Fnc品番_Check_2()
            If blnRet = True Then
                strNm = .mstrHINBAN_NM
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strNm = .mstrMsg_1
                    End If
                End With
            End If
        End With

        Return strNm
    End Function

    ''' <summary>
    ''' Looks up name-master main 8 with the colour code as sub. Unlike the other helpers it has no
    ''' message fallback, so an unknown code returns an empty string. It reuses slot 0 of gobjSNAME,
    ''' which fncStartMain also writes.
    ''' </summary>
    Public Function gFncカラー名称取得(ByVal intCOLOR As Integer) As String
        Dim strNm As String = ""

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 8
            .mudtSNAME(0).mlngSUB = intCOLOR
            If .fncその他名_get() = True Then
                strNm = .mudtSNAME(0).mstrNM
            End If
        End With

        Return strNm
    End Function


#Region "共通スタンダードモジュール"
    ''' <summary>
    ''' These function-key numbers all lie within 1 to C_MAX_Fkey (24).
    ''' </summary>
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17


    ''' <summary>
    ''' Declared with upper bound 5, so it has six elements, indexes 0 through 5.
    ''' </summary>
    Public gudtCommandData(5) As mFrmプリント範囲.Command項目

    ''' <summary>
    ''' This module's own item structure. gudt項目Data below uses the type of the same name from
    ''' mFrmプリント範囲, not this one.
    ''' </summary>
    Public Structure 項目
        Public strName As String    '名称
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String
        Public strMemo1 As String
        Public strMemo2 As String
    End Structure

    Public Structure 帳票ヘッダー項目

        Public mstrHeaderNm1 As String  '会社名称
        Public mstrHeaderNm2 As String  '条件等
        Public mstrHeaderNm3 As String  '条件等
        Public mstrHeaderNm4 As String  '条件等
        Public mstrHeaderNm5 As String  '１段目
        Public mstrHeaderNm6 As String  '２段目
        Public mstrHeaderNm7 As String  '３段目
        Public mstrHeaderNm8 As String  '４段目
        Public mstrHeaderNm9 As String  '５段目
        Public mstrHeaderNm10 As String  '６段目
        Public mstrHeaderNm11 As String  '７段目
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' Has five elements, indexes 0 to 4, so C_ヘッダー1 to C_ヘッダー4 each address one slot and index 0
    ''' is left over.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目


    ''' <summary>
    ''' The bounds match their constants: indexes 0 to 2 cover C_チェック1 and C_チェック2, and indexes 0 to
    ''' 3 cover C_ラジオ1 to C_ラジオ3.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As mFrmプリント範囲.チェックボックス項目
    ''' <summary>
    ''' Has 29 slots, indexes 0 to 28, so C_店舗 through C_テンダー (1 to 28) each address one element.
    ''' C_担当者変更 (91) and the Free codes lie outside these bounds.
    ''' </summary>
    Public gudt項目Data(28) As mFrmプリント範囲.項目

    Public Const C_店舗 As Integer = 1
    Public Const C_年月 As Integer = 2
    Public Const C_日付 As Integer = 3
    Public Const C_大分 As Integer = 4
    Public Const C_分類 As Integer = 5
    Public Const C_部門 As Integer = 6
    Public Const C_仕入先 As Integer = 7
    Public Const C_メーカー As Integer = 8
    Public Const C_商品 As Integer = 9
    Public Const C_得意先 As Integer = 10
    Public Const C_担当者 As Integer = 11
    Public Const C_担当者変更 As Integer = 91
    Public Const C_クラス As Integer = 12
    Public Const C_委託 As Integer = 13
    Public Const C_レポート As Integer = 14
    Public Const C_レジ As Integer = 15
    Public Const C_品番 As Integer = 16
    Public Const C_カラー As Integer = 17
    Public Const C_サイズ As Integer = 18
    Public Const C_季節 As Integer = 19
    Public Const C_年月日 As Integer = 20
    Public Const C_年月日２ As Integer = 21
    Public Const C_年月日３ As Integer = 22
    Public Const C_年月日４ As Integer = 23
    Public Const C_年月日５ As Integer = 24
    Public Const C_カラー名称 As Integer = 25
    Public Const C_サイズ名称 As Integer = 26
    Public Const C_店舗１ As Integer = 27
    Public Const C_テンダー As Integer = 28

    ''' <summary>
    ''' Each item n has a from code 2n−1 and a to code 2n. For example, C_品番 = 16 gives C_品番F = 31
    ''' and C_品番T = 32. Renumbering an item means keeping this pairing.
    ''' </summary>
    Public Const C_店舗F As Integer = 1
    Public Const C_年月F As Integer = 3
    Public Const C_日付F As Integer = 5
    Public Const C_大分F As Integer = 7
    Public Const C_分類F As Integer = 9
    Public Const C_部門F As Integer = 11
    Public Const C_仕入先F As Integer = 13
    Public Const C_メーカーF As Integer = 15
    Public Const C_商品F As Integer = 17
    Public Const C_得意先F As Integer = 19
    Public Const C_担当者F As Integer = 21
    Public Const C_クラスF As Integer = 23
    Public Const C_委託F As Integer = 25
    Public Const C_レポートF As Integer = 27
    Public Const C_レジF As Integer = 29
    Public Const C_品番F As Integer = 31
    Public Const C_カラーF As Integer = 33
    Public Const C_サイズF As Integer = 35
    Public Const C_季節F As Integer = 37
    Public Const C_年月日F As Integer = 39
    Public Const C_年月日２F As Integer = 41
    Public Const C_年月日３F As Integer = 43
    Public Const C_年月日４F As Integer = 45
    Public Const C_年月日５F As Integer = 47
    Public Const C_カラー名称F As Integer = 49
    Public Const C_サイズ名称F As Integer = 51
    Public Const C_店舗１F As Integer = 53
    Public Const C_テンダーF As Integer = 55

    Public Const C_店舗T As Integer = 2
    Public Const C_年月T As Integer = 4
    Public Const C_日付T As Integer = 6
    Public Const C_大分T As Integer = 8
    Public Const C_分類T As Integer = 10
    Public Const C_部門T As Integer = 12
    Public Const C_仕入先T As Integer = 14
    Public Const C_メーカーT As Integer = 16
    Public Const C_商品T As Integer = 18
    Public Const C_得意先T As Integer = 20
    Public Const C_担当者T As Integer = 22
    Public Const C_クラスT As Integer = 24
    Public Const C_委託T As Integer = 26
    Public Const C_レポートT As Integer = 28
    Public Const C_レジT As Integer = 30
    Public Const C_品番T As Integer = 32
    Public Const C_カラーT As Integer = 34
    Public Const C_サイズT As Integer = 36
    Public Const C_季節T As Integer = 38
    Public Const C_年月日T As Integer = 40
    Public Const C_年月日２T As Integer = 42
    Public Const C_年月日３T As Integer = 44
    Public Const C_年月日４T As Integer = 46
    Public Const C_年月日５T As Integer = 48
    Public Const C_カラー名称T As Integer = 50
    Public Const C_サイズ名称T As Integer = 52
    Public Const C_店舗１T As Integer = 54
    Public Const C_テンダーT As Integer = 56

    ''' <summary>
    ''' The Free codes use a separate range starting at 101, clear of the 1 to 56 from/to codes.
    ''' </summary>
    Public Const C_店舗Free As Integer = 101
    Public Const C_部門Free As Integer = 102
    Public Const C_仕入先Free As Integer = 103
    Public Const C_メーカーFree As Integer = 104
    Public Const C_季節Free As Integer = 105
    Public Const C_店舗１Free As Integer = 106

    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2

    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2
    Public Const C_ラジオ3 As Integer = 3

    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4

    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1


    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public gHeaderTitle As String

    Public gintRbnFlag As Integer

    Public gstrPrinterNm As String
    Public gHandle As IntPtr

    Public Structure FromToData
        Public strFrom As String
        Public strTo As String
    End Structure
#End Region


End Module
