Option Strict Off
Option Explicit On

Imports Oracle.DataAccess.Client

Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region "メソッド"
    ''' <summary>
    ''' 対象データ取得( gdtbMainに読込 )
    ''' </summary>
    ''' <returns>True  ：処理正常
    '''          False ：処理異常</returns>
    Private Function fnc対象データ取得() As Boolean

        ' The command is disposed on both exit paths after it is created: in the Catch when
        ' ExecuteReader fails, and in the Finally once loading has been attempted.
        Dim ocmdSQL As New OracleCommand
        Dim odtrRead As OracleDataReader
        Dim strSQL As String = ""

        '================================================================================
        'SQL文
        '================================================================================

        strSQL = ""
        ' The statement opens with a WITH clause that declares jan_list, jan_bhn_list and zen_tana
        ' once, so any subquery appended later in this statement can refer to them by name. Each
        ' CTE body must come back wrapped in parentheses. Every CTE after the first starts with a
        ' comma, and the last one has no trailing comma because the main SELECT follows directly.
        strSQL &= "WITH              " & vbCrLf
        strSQL &= "    jan_list AS " & vbCrLf
        strSQL &= fncSQL_jan_list() & vbCrLf
        strSQL &= "  , jan_bhn_list AS " & vbCrLf
        strSQL &= fncSQL_jan_bhn_list() & vbCrLf
        strSQL &= "  , zen_tana AS " & vbCrLf
        strSQL &= strSQL_zen_tana() & vbCrLf

        ' Two layouts of the same report. With bln商品コード単位 set, there is one row per product code
        ' (JAN) per store, and the aggregates join on JAN as well as HINBAN. Otherwise there is
        ' one row per HINBAN per store, the JAN, product name, color and size columns are absent,
        ' and jm is not joined. Both branches repeat the SSDATE and aggregate columns, so a change
        ' to one must be made to the other.
        If gudt検索条件.bln商品コード単位 Then

            ' The whole result is wrapped as X so that the WHERE appended after the closing
            ' parenthesis can filter on SUM_ZAI_KOSU. An analytic SUM cannot be referenced in the
            ' WHERE of the query level that computes it.
            strSQL &= "SELECT X.* FROM (                                                        " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "-- 最終結果 (商品コード別)                                                " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            ' This optimizer hint asks Oracle for hash joins to the listed aliases; unquoted
            ' aliases are case-insensitive, so the upper-case names match the lower-case aliases
            ' below. Each fragment ends in vbCrLf, which also ends its trailing -- comment.
            ' Dropping a vbCrLf would comment out the SQL that follows it.
            strSQL &= "SELECT /*+ USE_HASH(JM,HM,TM,SIR,IDO,URI,ZAI,BHZ) */                      " & vbCrLf
            strSQL &= "           lst.HINBAN            AS  HINBAN           -- 品番             " & vbCrLf
            strSQL &= "         , hm.HINBAN_NM          AS  HINBAN_NM        -- 品名             " & vbCrLf
            strSQL &= "         , lst.JAN               AS  JAN              -- 商品コード       " & vbCrLf
            strSQL &= "         , jm.JAN_NM             AS  JAN_NM           -- 商品名           " & vbCrLf
            strSQL &= "         , jm.COLOR              AS  COLOR            -- カラー           " & vbCrLf
            strSQL &= "         , jm.SSIZE              AS  SSIZE            -- サイズ           " & vbCrLf
            strSQL &= "         , lst.TENPO             AS  TENPO            -- 店舗コード       " & vbCrLf
            strSQL &= "         , NVL(tm.NM,' ')        AS  TENPO_NM         -- 店舗名           " & vbCrLf
            ' The first-placement date is the earliest of the list's SSDATE and the MIN_SDATE of
            ' each of the five aggregates. A missing aggregate gives NULL through the outer join,
            ' and NVL turns it into 99999999 so LEAST ignores it. When lst.SSDATE is 0 it is left
            ' out of LEAST, since 0 would always win. If all five aggregates are missing, the
            ' sentinel survives and is mapped back to 0. Example: SSDATE 0, sir 210, uri 180,
            ' others missing gives LEAST(210, 99999999, 180, 99999999, 99999999) = 180.
            strSQL &= "         , CASE WHEN lst.SSDATE = 0 THEN                                  " & vbCrLf                                 'lst.SSDATEが0なら後続項目のMIN値で取得する
            strSQL &= "                CASE WHEN LEAST(NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) = 99999999 THEN 0                                 " & vbCrLf '日付がヒットしない場合は0としleastを取得するとき0を拾ってしまうため99999999に置き換え
            strSQL &= "                     ELSE LEAST(NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) END                                 " & vbCrLf '仕入, 移動, 売上, 在庫の日付の最小を取得し、SSDATEに入れることで後続処理のSSDATE参照箇所に影響が出ないようにする
            ' With a non-zero lst.SSDATE, the stored date also takes part, so an earlier movement
            ' date still overrides it: SSDATE 200 and uri 180 gives 180.
            strSQL &= "                ELSE LEAST(lst.SSDATE, NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) END                                 " & vbCrLf
            strSQL &= "         AS  SSDATE           -- 初回投入日       " & vbCrLf
            ' The aggregate columns pass through unchanged. Where an aggregate has no row for the
            ' key, they come back NULL, not 0.
            strSQL &= "         , sir.KOSU              AS  SIR_KOSU         -- 仕入枚数         " & vbCrLf
            strSQL &= "         , sir.DKEI              AS  SIR_DKEI         -- 仕入原価         " & vbCrLf
            strSQL &= "         , sir.UKEI              AS  SIR_UKEI         -- 仕入売価         " & vbCrLf
            strSQL &= "         , sir.BH_KOSU           AS  SIR_BH_KOSU      -- 仕入売変枚数     " & vbCrLf
            strSQL &= "         , sir.BH_DKEI           AS  SIR_BH_DKEI      -- 仕入売変原価     " & vbCrLf
            strSQL &= "         , sir.BH_UKEI           AS  SIR_BH_UKEI      -- 仕入売変売価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_KOSU        AS  SIR_KIKAN_KOSU   -- 仕入期間枚数     " & vbCrLf
            strSQL &= "         , sir.KIKAN_DKEI        AS  SIR_KIKAN_DKEI   -- 仕入期間原価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_UKEI        AS  SIR_KIKAN_UKEI   -- 仕入期間売価     " & vbCrLf
            strSQL &= "         , ido.KOSU              AS  IDO_KOSU         -- 移動枚数         " & vbCrLf
            strSQL &= "         , ido.DKEI              AS  IDO_DKEI         -- 移動原価         " & vbCrLf
            strSQL &= "         , ido.UKEI              AS  IDO_UKEI         -- 移動売価         " & vbCrLf
            strSQL &= "         , ido.BH_KOSU           AS  IDO_BH_KOSU      -- 移動売変枚数     " & vbCrLf
            strSQL &= "         , ido.BH_DKEI           AS  IDO_BH_DKEI      -- 移動売変原価     " & vbCrLf
            strSQL &= "         , ido.BH_UKEI           AS  IDO_BH_UKEI      -- 移動売変売価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_KOSU        AS  IDO_KIKAN_KOSU   -- 移動期間枚数     " & vbCrLf
            strSQL &= "         , ido.KIKAN_DKEI        AS  IDO_KIKAN_DKEI   -- 移動期間原価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_UKEI        AS  IDO_KIKAN_UKEI   -- 移動期間売価     " & vbCrLf
            strSQL &= "         , uri.KOSU              AS  URI_KOSU         -- 売上枚数         " & vbCrLf
            strSQL &= "         , uri.DKEI              AS  URI_DKEI         -- 売上原価         " & vbCrLf
            strSQL &= "         , uri.UKEI              AS  URI_UKEI         -- 売上売価         " & vbCrLf
            strSQL &= "         , uri.BH_KOSU           AS  URI_BH_KOSU      -- 売上売変枚数     " & vbCrLf
            strSQL &= "         , uri.BH_DKEI           AS  URI_BH_DKEI      -- 売上売変原価     " & vbCrLf
            strSQL &= "         , uri.BH_UKEI           AS  URI_BH_UKEI      -- 売上売変売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_KOSU        AS  URI_KIKAN_KOSU   -- 売上期間枚数     " & vbCrLf
            strSQL &= "         , uri.KIKAN_DKEI        AS  URI_KIKAN_DKEI   -- 売上期間原価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_UKEI        AS  URI_KIKAN_UKEI   -- 売上期間売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_URKEI       AS  URI_KIKAN_URKEI  -- 売上期間売上     " & vbCrLf
            strSQL &= "         , zai.KOSU              AS  ZAI_KOSU         -- 在庫枚数         " & vbCrLf
            strSQL &= "         , zai.DKEI              AS  ZAI_DKEI         -- 在庫原価         " & vbCrLf
            strSQL &= "         , zai.UKEI              AS  ZAI_UKEI         -- 在庫売価         " & vbCrLf
            strSQL &= "         , bhz.KOSU              AS  BHZ_KOSU         -- 売変在庫枚数     " & vbCrLf
            strSQL &= "         , bhz.DKEI              AS  BHZ_DKEI         -- 売変在庫原価     " & vbCrLf
            strSQL &= "         , bhz.UKEI              AS  BHZ_UKEI         -- 売変在庫売価     " & vbCrLf
            ' This is an analytic total of stock over every store row with the same HINBAN and
            ' JAN, repeated on each of those rows; NVL makes it 0 when no row has a zai match.
            ' Example: stock of 5 at store 1 and no zai row at store 2 gives 5 on both rows, so
            ' the WHERE below keeps or drops the product as a whole, not store by store. Stock of
            ' 3 and -3 sums to 0 and counts as no stock.
            strSQL &= "         , NVL(SUM(ZAI.KOSU) OVER(PARTITION BY LST.HINBAN,LST.JAN), 0) AS SUM_ZAI_KOSU -- 集計単位毎の在庫枚数  " & vbCrLf
            strSQL &= "  FROM                                                                    " & vbCrLf
            ' lst decides the row set, because every LEFT OUTER JOIN below only adds columns. A
            ' product and store pair with no purchases, transfers, sales or stock still appears,
            ' with NULL aggregates.
            strSQL &= "           " & fncSQL_full_jan_list() & " lst    -- 対象商品リスト        " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' In this branch each aggregate joins on company, store, HINBAN and JAN. The JAN key
            ' stops one product's figures from attaching to another product with the same HINBAN.
            strSQL &= "           " & strSQL_sir_sum() & " sir          -- 仕入集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      sir.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  sir.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  sir.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  sir.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_ido_sum() & " ido          -- 移動集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      ido.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  ido.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  ido.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  ido.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_uri_sum() & " uri          -- 売上集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  uri.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  uri.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  uri.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_zai_sum() & " zai          -- 在庫集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      zai.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  zai.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  zai.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  zai.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_bhn_zai_sum() & " bhz      -- 売変在庫集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      bhz.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  bhz.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  bhz.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  bhz.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' hm and jm are grouped to one row per HINBAN and per JAN, so these joins cannot
            ' duplicate list rows. Each call embeds its own full copy of the per-store name
            ' subquery.
            strSQL &= "           " & fncSQL_hin_nm() & "  hm           -- 品名リスト            " & vbCrLf
            strSQL &= "               ON ( hm.HINBAN = lst.HINBAN )                              " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & fncSQL_jan_nm() & "  jm           -- 商品名リスト          " & vbCrLf
            strSQL &= "               ON ( jm.JAN = lst.JAN )                                    " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' The store master is joined on company and store code. A store missing from TENPO
            ' yields a TENPO_NM of a single space through the NVL above.
            strSQL &= "           TENPO    tm                           -- 店舗マスタ            " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      tm.KAISYA    = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  tm.CD        = lst.TENPO                            " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "  ) X                                                                    " & vbCrLf

            ' Only the two listed choices add a WHERE; any other value of int出力対象 leaves the
            ' result unfiltered.
            Select Case gudt検索条件.int出力対象
                Case enm出力対象.在庫あり
                    strSQL &= "  WHERE X.SUM_ZAI_KOSU <> 0                                              " & vbCrLf
                Case enm出力対象.在庫なし
                    strSQL &= "  WHERE X.SUM_ZAI_KOSU = 0                                               " & vbCrLf
            End Select

            ' ORDER BY uses the column aliases of X. It is appended after the optional WHERE so
            ' the clauses stay in valid order.
            strSQL &= "  ORDER BY HINBAN, JAN, TENPO                                             " & vbCrLf

        Else

            ' This branch has the same shape as the JAN branch, but with JAN, product name, color
            ' and size dropped and jm not joined, giving one row per HINBAN per store.
            strSQL &= "SELECT X.* FROM (                                                        " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "-- 最終結果 (品番別)                                                      " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            ' jm is absent from this hint because it is not joined in this branch.
            strSQL &= "SELECT /*+ USE_HASH(HM,TM,SIR,IDO,URI,ZAI,BHZ) */                      " & vbCrLf
            strSQL &= "           lst.HINBAN            AS  HINBAN           -- 品番             " & vbCrLf
            strSQL &= "         , hm.HINBAN_NM          AS  HINBAN_NM        -- 品名             " & vbCrLf
            strSQL &= "         , lst.TENPO             AS  TENPO            -- 店舗コード       " & vbCrLf
            strSQL &= "         , NVL(tm.NM,' ')        AS  TENPO_NM         -- 店舗名           " & vbCrLf
            ' SSDATE is derived exactly as in the JAN branch, with the same sentinel handling.
            strSQL &= "         , CASE WHEN lst.SSDATE = 0 THEN                                  " & vbCrLf                                 'lst.SSDATEが0なら後続項目のMIN値で取得する
            strSQL &= "                CASE WHEN LEAST(NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) = 99999999 THEN 0                                 " & vbCrLf '日付がヒットしない場合は0としleastを取得するとき0を拾ってしまうため99999999に置き換え
            strSQL &= "                     ELSE LEAST(NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) END                                 " & vbCrLf '仕入, 移動, 売上, 在庫の日付の最小を取得し、SSDATEに入れることで後続処理のSSDATE参照箇所に影響が出ないようにする
            strSQL &= "                ELSE LEAST(lst.SSDATE, NVL(sir.MIN_SDATE, 99999999), NVL(ido.MIN_SDATE, 99999999), NVL(uri.MIN_SDATE, 99999999), NVL(zai.MIN_SDATE, 99999999), NVL(bhz.MIN_SDATE, 99999999)) END                                 " & vbCrLf
            strSQL &= "         AS  SSDATE           -- 初回投入日       " & vbCrLf
            strSQL &= "         , sir.KOSU              AS  SIR_KOSU         -- 仕入枚数         " & vbCrLf
            strSQL &= "         , sir.DKEI              AS  SIR_DKEI         -- 仕入原価         " & vbCrLf
            strSQL &= "         , sir.UKEI              AS  SIR_UKEI         -- 仕入売価         " & vbCrLf
            strSQL &= "         , sir.BH_KOSU           AS  SIR_BH_KOSU      -- 仕入売変枚数     " & vbCrLf
            strSQL &= "         , sir.BH_DKEI           AS  SIR_BH_DKEI      -- 仕入売変原価     " & vbCrLf
            strSQL &= "         , sir.BH_UKEI           AS  SIR_BH_UKEI      -- 仕入売変売価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_KOSU        AS  SIR_KIKAN_KOSU   -- 仕入期間枚数     " & vbCrLf
            strSQL &= "         , sir.KIKAN_DKEI        AS  SIR_KIKAN_DKEI   -- 仕入期間原価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_UKEI        AS  SIR_KIKAN_UKEI   -- 仕入期間売価     " & vbCrLf
            strSQL &= "         , ido.KOSU              AS  IDO_KOSU         -- 移動枚数         " & vbCrLf
            strSQL &= "         , ido.DKEI              AS  IDO_DKEI         -- 移動原価         " & vbCrLf
            strSQL &= "         , ido.UKEI              AS  IDO_UKEI         -- 移動売価         " & vbCrLf
            strSQL &= "         , ido.BH_KOSU           AS  IDO_BH_KOSU      -- 移動売変枚数     " & vbCrLf
            strSQL &= "         , ido.BH_DKEI           AS  IDO_BH_DKEI      -- 移動売変原価     " & vbCrLf
            strSQL &= "         , ido.BH_UKEI           AS  IDO_BH_UKEI      -- 移動売変売価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_KOSU        AS  IDO_KIKAN_KOSU   -- 移動期間枚数     " & vbCrLf
            strSQL &= "         , ido.KIKAN_DKEI        AS  IDO_KIKAN_DKEI   -- 移動期間原価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_UKEI        AS  IDO_KIKAN_UKEI   -- 移動期間売価     " & vbCrLf
            strSQL &= "         , uri.KOSU              AS  URI_KOSU         -- 売上枚数         " & vbCrLf
            strSQL &= "         , uri.DKEI              AS  URI_DKEI         -- 売上原価         " & vbCrLf
            strSQL &= "         , uri.UKEI              AS  URI_UKEI         -- 売上売価         " & vbCrLf
            strSQL &= "         , uri.BH_KOSU           AS  URI_BH_KOSU      -- 売上売変枚数     " & vbCrLf
            strSQL &= "         , uri.BH_DKEI           AS  URI_BH_DKEI      -- 売上売変原価     " & vbCrLf
            strSQL &= "         , uri.BH_UKEI           AS  URI_BH_UKEI      -- 売上売変売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_KOSU        AS  URI_KIKAN_KOSU   -- 売上期間枚数     " & vbCrLf
            strSQL &= "         , uri.KIKAN_DKEI        AS  URI_KIKAN_DKEI   -- 売上期間原価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_UKEI        AS  URI_KIKAN_UKEI   -- 売上期間売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_URKEI       AS  URI_KIKAN_URKEI  -- 売上期間売上     " & vbCrLf
            strSQL &= "         , zai.KOSU              AS  ZAI_KOSU         -- 在庫枚数         " & vbCrLf
            strSQL &= "         , zai.DKEI              AS  ZAI_DKEI         -- 在庫原価         " & vbCrLf
            strSQL &= "         , zai.UKEI              AS  ZAI_UKEI         -- 在庫売価         " & vbCrLf
            strSQL &= "         , bhz.KOSU              AS  BHZ_KOSU         -- 売変在庫枚数     " & vbCrLf
            strSQL &= "         , bhz.DKEI              AS  BHZ_DKEI         -- 売変在庫原価     " & vbCrLf
            strSQL &= "         , bhz.UKEI              AS  BHZ_UKEI         -- 売変在庫売価     " & vbCrLf
            ' Here the stock total is partitioned by HINBAN only, so the stock filter keeps or
            ' drops every store row of a HINBAN together.
            strSQL &= "         , NVL(SUM(ZAI.KOSU) OVER(PARTITION BY LST.HINBAN), 0) AS SUM_ZAI_KOSU -- 集計単位毎の在庫枚数  " & vbCrLf
            strSQL &= "  FROM                                                                    " & vbCrLf
            ' The list comes from fncSQL_full_hin_list, and the aggregates below join without JAN.
            ' Any aggregate returning more than one row per company, store and HINBAN would repeat
            ' the list row.
            strSQL &= "           " & fncSQL_full_hin_list() & " lst    -- 対象商品リスト        " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_sir_sum() & " sir          -- 仕入集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      sir.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  sir.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  sir.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_ido_sum() & " ido          -- 移動集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      ido.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  ido.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  ido.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_uri_sum() & " uri          -- 売上集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  uri.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  uri.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_zai_sum() & " zai          -- 在庫集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      zai.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  zai.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  zai.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_bhn_zai_sum() & " bhz      -- 売変在庫集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      bhz.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  bhz.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  bhz.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & fncSQL_hin_nm() & "  hm           -- 品名リスト            " & vbCrLf
            strSQL &= "               ON ( hm.HINBAN = lst.HINBAN )                              " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           TENPO    tm                           -- 店舗マスタ            " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      tm.KAISYA    = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  tm.CD        = lst.TENPO                            " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "  ) X                                                                    " & vbCrLf

            ' This is the same stock filter as the JAN branch, applied to the HINBAN-level total.
            Select Case gudt検索条件.int出力対象
                Case enm出力対象.在庫あり
                    strSQL &= "  WHERE X.SUM_ZAI_KOSU <> 0                                              " & vbCrLf
                Case enm出力対象.在庫なし
                    strSQL &= "  WHERE X.SUM_ZAI_KOSU = 0                                               " & vbCrLf
            End Select

            ' The ordering drops JAN because this layout has no JAN column.
            strSQL &= "  ORDER BY HINBAN, TENPO                                          " & vbCrLf

        End If

        'ログ
        gobjCommDB.psbログ出力("SQL, " & strSQL)

        'データリーダーを取得
        Try
            ' The command runs on the shared connection gobjCommDB.mcnnMate, which must already be
            ' open, since ExecuteReader throws on a closed connection. This method neither opens
            ' nor closes it.
            With ocmdSQL
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With

            ' Only a failure here is caught. The error is logged with a fixed message and the
            ' program id, the command is disposed, and False is returned before gdtbMain is
            ' touched.
            odtrRead = ocmdSQL.ExecuteReader()

        Catch objException As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, ",データ検索SQL 異常終了", Nothing)
            ocmdSQL.Dispose()
            Return False
        End Try

        '================================================================================
        '集計ワークへ書き込み
        '================================================================================
        Try
            ' subMainDataTable_Set runs before Load, so whatever it does to gdtbMain happens
            ' before the rows arrive. This Try has no Catch. An exception from either call still
            ' reaches the caller, but the Finally closes the reader and disposes the command
            ' first.
            subMainDataTable_Set()
            ' OverwriteChanges makes incoming values replace both the current and original
            ' versions of any row that matches by primary key. Unmatched rows are added, and the
            ' loaded rows end in the Unchanged state.
            gdtbMain.Load(odtrRead, LoadOption.OverwriteChanges)
            odtrRead.Close()
        Finally
            ' odtrRead is always assigned by this point, because the path where ExecuteReader
            ' fails has already returned.
            If Not odtrRead Is Nothing Then
                odtrRead.Close()
            End If
            ocmdSQL.Dispose()
        End Try

        '================================================================================
        '対象データがない場合、メッセージ
        '================================================================================
        If gdtbMain.Rows.Count = 0 Then
            ' An empty result shows a message and returns False, so False can mean either a SQL
            ' error or no data. In the empty case gdtbMain is left loaded but with no rows.
            MessageBox.Show("対象データが存在しません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' True means the query ran and gdtbMain holds at least one row.
        Return True

    End Function

    ''' <summary>
    ''' 商品名リスト(会社, 店舗, 商品コード, 商品名, 品番, 品名, カラー, サイズ)
    ''' </summary>
    Private Function fncSQL_jan_all_name() As String

        ' Builds a parenthesized inline view, without an alias, of one row per selected store and
        ' product, carrying the names, HINBAN, color and size. Callers append the alias ja right
        ' after the closing parenthesis.
        Dim strSQL As String = ""

        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象商品の店舗, 商品コード, 商品名, 品番, 品名, カラー, サイズ              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   tm.KAISYA               AS  KAISYA       -- 会社コード      " & vbCrLf
        strSQL &= "                 , tm.CD                   AS  TENPO        -- 店舗コード      " & vbCrLf
        strSQL &= "                 , sm.CD                   AS  JAN          -- 商品コード      " & vbCrLf
        strSQL &= "                 , NVL(sm.NM,' ')          AS  JAN_NM       -- 商品名          " & vbCrLf
        strSQL &= "                 , NVL(sm.HINBAN,' ')      AS  HINBAN       -- 品番            " & vbCrLf
        strSQL &= "                 , NVL(sm.NM,' ')          AS  HINBAN_NM    -- 品名            " & vbCrLf

        ' Color and size each come either straight from a SYOHN column or from an SNAME lookup.
        ' The same flag is tested in the SELECT, the FROM list and the WHERE, and all three must
        ' agree or the SQL refers to an alias that was never declared.
        If gblnColorNameType Then
            strSQL &= "             , NVL(sm.COLOR,' ')       AS  COLOR        -- カラー          " & vbCrLf
        Else
            strSQL &= "             , NVL(sn1.NM,' ')         AS  COLOR        -- カラー          " & vbCrLf
        End If

        If gblnSizeNameType Then
            strSQL &= "             , NVL(sm.SSIZE,' ')       AS  SSIZE        -- サイズ          " & vbCrLf
        Else
            strSQL &= "             , NVL(sn2.NM,' ')         AS  SSIZE        -- サイズ          " & vbCrLf
        End If

        ' The tables use comma-join style, and optional tables are added with a leading comma
        ' after SYOHN, so TENPO and SYOHN must stay first.
        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &= "                   TENPO  tm                                                   " & vbCrLf
        strSQL &= "                 , SYOHN  sm                                                   " & vbCrLf

        If gblnBumonZkubnNot2 Then
            strSQL &= "             , BUMON  bm                                                   " & vbCrLf
        End If

        If gblnColorNameType = False Then
            strSQL &= "             , SNAME  sn1                                                  " & vbCrLf
        End If

        If gblnSizeNameType = False Then
            strSQL &= "             , SNAME  sn2                                                  " & vbCrLf
        End If

        strSQL &= "          WHERE                                                                " & vbCrLf
        ' The first condition has no AND, so every later optional condition can start with one.
        ' The company code is concatenated into the text as a literal.
        strSQL &= "                   tm.KAISYA   =  " & gintIni会社 & vbCrLf

        ' A non-zero intTenpo_Sel limits stores to strTENPO_CD. That value is inserted verbatim
        ' inside IN ( ), so it must already be a non-empty, comma-separated list of SQL values.
        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "            AND    sm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
        ' Product code 0 is excluded from the list.
        strSQL &= "            AND    sm.CD       <> 0                                            " & vbCrLf

        ' With gintSyohnTenpoLock 0, products are matched to their own store. Otherwise only
        ' products whose TENPO is 0 are read, and each is paired with every selected store.
        ' Example: three selected stores and one TENPO-0 product give three rows.
        If gintSyohnTenpoLock = 0 Then
            strSQL &= "        AND    sm.TENPO    =  tm.CD                                        " & vbCrLf
        Else
            strSQL &= "        AND    sm.TENPO    =  0                                            " & vbCrLf
        End If

        ' HINBAN is compared upper-cased, so the values in strHINBAN_CD must be upper case to
        ' match. Like the store list, it is inserted verbatim.
        If gudt検索条件.intHinban_Sel <> 0 Then
            strSQL &= "        AND  UPPER(sm.HINBAN) IN (" & gudt検索条件.strHINBAN_CD & ")" & vbCrLf
        End If

        ' When the flag is set, BUMON is an inner join. Products whose BUMON has no department row
        ' are dropped, and departments with ZKUBN 2 are excluded. A NULL ZKUBN counts as 0 and is
        ' kept.
        If gblnBumonZkubnNot2 Then
            strSQL &= "        AND    bm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
            strSQL &= "        AND    bm.CD       =  sm.BUMON                                     " & vbCrLf
            strSQL &= "        AND    NVL(bm.ZKUBN,0) <> 2                                        " & vbCrLf
        End If

        ' This is an Oracle (+) outer join. Every predicate on sn1, including SUB <> 0, carries
        ' (+), so it limits the match instead of removing products. A COLONO of 0, or one with no
        ' SNAME row, gives NULL, which shows as a single space.
        If gblnColorNameType = False Then
            strSQL &= "        AND    sn1.KAISYA(+) =   sm.KAISYA                                 " & vbCrLf
            strSQL &= "        AND    sn1.MAIN(+)   =   8                                         " & vbCrLf
            strSQL &= "        AND    sn1.SUB(+)    =   sm.COLONO                                 " & vbCrLf
            strSQL &= "        AND    sn1.SUB(+)    <>  0                                         " & vbCrLf
        End If

        ' The size name uses the same lookup with its own alias and MAIN value, so the two SNAME
        ' joins stay independent.
        If gblnSizeNameType = False Then
            strSQL &= "        AND    sn2.KAISYA(+) =   sm.KAISYA                                 " & vbCrLf
            strSQL &= "        AND    sn2.MAIN(+)   =   6                                         " & vbCrLf
            strSQL &= "        AND    sn2.SUB(+)    =   sm.SIZENO                                 " & vbCrLf
            strSQL &= "        AND    sn2.SUB(+)    <>  0                                         " & vbCrLf
        End If

        ' The closing parenthesis is followed by spaces, so the alias a caller appends directly
        ' after it stays separated.
        strSQL &= ")  "

        Return strSQL

    End Function

    ''' <summary>
    ''' 商品名リスト(商品コード, 商品名, カラー, サイズ)
    ''' </summary>
    Private Function fncSQL_jan_nm() As String

        ' Collapses the per-store name view to one row per JAN, so the outer LEFT JOIN on JAN adds
        ' at most one match. Where stores hold different values, MAX picks the greatest: names A
        ' at one store and B at another give B.
        Dim strSQL As String = ""

        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 商品名リスト                                                                " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   ja.JAN                  AS  JAN          -- 商品コード      " & vbCrLf
        strSQL &= "                 , MAX(ja.JAN_NM)          AS  JAN_NM       -- 商品名          " & vbCrLf
        strSQL &= "                 , MAX(ja.COLOR)           AS  COLOR        -- カラー          " & vbCrLf
        strSQL &= "                 , MAX(ja.SSIZE)           AS  SSIZE        -- サイズ          " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        ' The inner view's closing parenthesis followed by ja gives it its alias. Every call
        ' builds and embeds a fresh copy of that view.
        strSQL &= fncSQL_jan_all_name() & "ja" & vbCrLf
        strSQL &= "          GROUP BY ja.JAN                                                      " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function
    ''' <summary>
    ''' 品名リスト
    ''' </summary>
    ''' <returns>品名リスト文字列</returns>
    Private Function fncSQL_hin_nm() As String

        ' Performs the same reduction keyed on HINBAN, giving one HINBAN_NM per HINBAN for the hm
        ' join in both report layouts. Products with no HINBAN all fall into the single-space
        ' group produced by the NVL.
        Dim strSQL As String = ""

        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 品名リスト                                                                  " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   ja.HINBAN               AS  HINBAN       -- 品番            " & vbCrLf
        strSQL &= "                 , MAX(ja.HINBAN_NM)       AS  HINBAN_NM    -- 品名            " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &= fncSQL_jan_all_name() & "ja" & vbCrLf
        strSQL &= "          GROUP BY ja.HINBAN                                                   " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function

    ''' <summary>
    ''' jan_list 一時表
    ''' </summary>
    Private Function fncSQL_jan_list() As String

        ' Builds the body of the jan_list CTE: one row per selected store and product code, with
        ' its HINBAN and SYOHN first-placement date. Its store, HINBAN, product-code, store-lock
        ' and department filters repeat those in fncSQL_jan_all_name, so both must change together
        ' to cover the same products.
        Dim strSQL As String = ""

        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象店舗, 対象商品                                                          " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   tm.KAISYA               AS  KAISYA       -- 会社コード      " & vbCrLf
        strSQL &= "                 , tm.CD                   AS  TENPO        -- 店舗コード      " & vbCrLf
        strSQL &= "                 , sm.CD                   AS  JAN          -- 商品コード      " & vbCrLf
        ' Both 0 and NULL come out as NULL, so readers of jan_list see a single no-date value.
        ' Example: SSDATE 0 becomes NULL, and 150 stays 150.
        strSQL &= "                 , CASE WHEN NVL(sm.SSDATE,0) = 0                              " & vbCrLf
        strSQL &= "                        THEN NULL                                              " & vbCrLf
        strSQL &= "                        ELSE sm.SSDATE                                         " & vbCrLf
        strSQL &= "                   END                     AS  SSDATE       -- 初回投入日      " & vbCrLf
        ' A missing HINBAN becomes a single space, the same NVL as in fncSQL_jan_all_name, so
        ' HINBAN values from the two views line up.
        strSQL &= "                 , NVL(sm.HINBAN,' ')      AS  HINBAN       -- 品番            " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &= "                   TENPO  tm                                                   " & vbCrLf
        strSQL &= "                 , SYOHN  sm                                                   " & vbCrLf

        ' No SNAME table is joined here, because this view selects no color or size names.
        If gblnBumonZkubnNot2 Then
            strSQL &= "             , BUMON  bm                                                   " & vbCrLf
        End If

        strSQL &= "          WHERE                                                                " & vbCrLf
        strSQL &= "                   tm.KAISYA   =  " & gintIni会社 & vbCrLf

        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "            AND    sm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
        strSQL &= "            AND    sm.CD       <> 0                                            " & vbCrLf

        ' The store-lock rule is the same as in fncSQL_jan_all_name: either per-store products, or
        ' TENPO-0 products paired with every selected store.
        If gintSyohnTenpoLock = 0 Then
            strSQL &= "        AND    sm.TENPO    =  tm.CD                                        " & vbCrLf
        Else
            strSQL &= "        AND    sm.TENPO    =  0                                            " & vbCrLf
        End If

        If gudt検索条件.intHinban_Sel <> 0 Then
            strSQL &= "        AND  UPPER(sm.HINBAN) IN (" & gudt検索条件.strHINBAN_CD & ")" & vbCrLf
        End If

        If gblnBumonZkubnNot2 Then
            strSQL &= "        AND    bm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
            strSQL &= "        AND    bm.CD       =  sm.BUMON                                     " & vbCrLf
            strSQL &= "        AND    NVL(bm.ZKUBN,0) <> 2                                        " & vbCrLf
        End If

        ' The text is returned in parentheses so fnc対象データ取得 can place it straight after jan_list
        ' AS.
        strSQL &= ")  "

        Return strSQL

    End Function

#End Region
End Class
