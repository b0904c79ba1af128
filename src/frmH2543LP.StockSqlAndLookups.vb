' Builds Oracle SQL fragments that total store stock by company, store and hinban (optionally by
' JAN), and drives the master lookup and hinban selection dialogs for this form. strSQL_zai_sum
' and strSQL_bhn_zai_sum each return a parenthesized subquery. Each one starts from a ZAITZ
' stocktake snapshot, adds SITZM and IDOTZ rows and subtracts URTZM rows over a date window.
' strSQL_bhn_zai_sum takes that window row by row from the correlated subquery built by
' strSQL_bhn_zen_tana. Both builders read gudt検索条件, so the search conditions must be set before
' the SQL is built. fnc検索ByMasterGet and subHome_Key_Down set up the shared gFrmMs_Get dialog,
' show it modally and read its output fields, while Sub品番自由選択 writes the chosen hinban codes back
' into gudt検索条件.
Imports System.Data.OleDb
Imports cntFkeyPanel86.cntFkeyPanel
Imports cntHaedPanel86.cntHeadPanel
Imports System.Windows.Forms.control
Imports Oracle.DataAccess.Client

Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region " メンバー変数の定義 "
#End Region

#Region " 関数 "

    '********************************************************************************
    '処理概要:   SQL作成 （店舗在庫の集計）
    '引　数:     なし
    '処理説明:   なし
    '   戻り値:  SQL
    '********************************************************************************
    Private Function strSQL_zai_sum() As String
        ' Returns a parenthesized subquery with columns KAISYA, TENPO, HINBAN, optional JAN, KOSU,
        ' DKEI, UKEI and MIN_SDATE. The enclosing query must supply jan_bhn_list and zen_tana.
        ' Each zen_tana row that matches a company and store joins once, so a second row for the
        ' same store would multiply that store's totals. Worked example for one JAN: ZAITZ
        ' quantity 10, SITZM 5, IDOTZ 2 and URTZM 3 give 10 + 5 + 2 - 3 = 14.
        Dim strSQL As String
        Dim strSQL_uriage_kikan As String
        ' int売上期間 is turned into text once here, so the SITZM, IDOTZ and URTZM branches all
        ' compare S_DATE against the same upper bound.
        strSQL_uriage_kikan = gudt検索条件.int売上期間
        strSQL = ""
        ' The opening parenthesis here and the closing one appended at the end make the result an
        ' inline view. When it is used in a FROM clause, the caller must append an alias.
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 在庫の集計                                                                    " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "SELECT                                                                           " & vbCrLf
        strSQL = strSQL & "           tmp.KAISYA              AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL = strSQL & "         , tmp.TENPO               AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL = strSQL & "         , tmp.HINBAN              AS  HINBAN               -- 品番              " & vbCrLf
        ' JAN is selected only in product-code mode, and the outer GROUP BY adds tmp.JAN under the
        ' same flag. If one changes without the other, a selected column falls outside the GROUP
        ' BY and Oracle rejects the statement.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "     , tmp.JAN                 AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        ' The outer sums add up the branch rows for each key. With JAN off, every JAN that maps to
        ' the same HINBAN in a store collapses into one row; for example, two JANs with 14 and 6
        ' pieces give KOSU 20.
        strSQL = strSQL & "         , SUM(tmp.KOSU)           AS  KOSU                 -- 数量              " & vbCrLf
        strSQL = strSQL & "         , SUM(tmp.DKEI)           AS  DKEI                 -- 原価              " & vbCrLf
        strSQL = strSQL & "         , SUM(tmp.UKEI)           AS  UKEI                 -- 売価              " & vbCrLf
        ' MIN_SDATE is the earliest S_DATE across all branches. Movement dates are always later
        ' than TAN_DATE, so whenever a ZAITZ snapshot row exists for the key, MIN_SDATE equals
        ' TAN_DATE.
        strSQL = strSQL & "         , MIN(tmp.MIN_SDATE)      AS  MIN_SDATE                                 " & vbCrLf
        ' Each branch returns at most one row per company, store and JAN, so the union can be
        ' regrouped at hinban level by the outer SELECT.
        strSQL = strSQL & "  FROM (                                                                         " & vbCrLf
        strSQL = strSQL & "      -- ZAITZ ------------------------------------------------------------------" & vbCrLf
        ' The USE_HASH hint only asks the Oracle optimizer to use a hash join for alias tr; it
        ' does not change which rows are returned.
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        ' Each branch groups by JAN, so MAX(ls.HINBAN) keeps one HINBAN per JAN. If jan_bhn_list
        ' lists a JAN several times for the same store, only the largest HINBAN survives, and that
        ' JAN's transaction rows are summed once per list row.
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        ' ZAITZ supplies the snapshot through its TAKOSU, TADKEI and TAUKEI columns, while the
        ' other three tables use KOSU, DKEI and UKEI. NVL turns a null amount into 0 before
        ' summing.
        strSQL = strSQL & "               , SUM(NVL(tr.TAKOSU,0))        AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.TADKEI,0))        AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.TAUKEI,0))        AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        ' The inner join to zen_tana keeps only stores that have a row there, and that row's
        ' TAN_DATE fixes both the snapshot date and the start of the movement window.
        strSQL = strSQL & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  zn.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        ' The WHERE clause tests tr columns, so a list row with no matching transaction has a null
        ' S_DATE, fails the test and drops out of this branch. A JAN therefore appears in the
        ' result only if at least one branch has a row for it.
        strSQL = strSQL & "                 LEFT OUTER JOIN ZAITZ tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        ' Only the snapshot taken on the stocktake date is read; ZAITZ rows for any other date are
        ' ignored.
        strSQL = strSQL & "        WHERE  tr.S_DATE   =  zn.TAN_DATE                                        " & vbCrLf
        ' DELDATE = 0 keeps only rows with no deletion date, and every branch of both builders
        ' applies the same test.
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- SITZM ------------------------------------------------------------------" & vbCrLf
        ' UNION ALL keeps identical rows, which the totals depend on. If SITZM and IDOTZ each gave
        ' 2 pieces with equal amounts and dates for one JAN, UNION would merge them and the stock
        ' would show 2 instead of 4.
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  zn.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN SITZM tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        ' The strict greater-than keeps movements dated on TAN_DATE itself from being added on top
        ' of that day's ZAITZ snapshot.
        strSQL = strSQL & "        WHERE  tr.S_DATE   >  zn.TAN_DATE                                        " & vbCrLf
        ' strSQL_uriage_kikan goes into the SQL as bare, unquoted text, so int売上期間 must be a number
        ' comparable with S_DATE. The IDOTZ and URTZM branches repeat the same bound and must
        ' change with it.
        strSQL = strSQL & "          AND  tr.S_DATE   <= " & strSQL_uriage_kikan & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        ' SITZM counts only KUBN 1, 2, 3, 4, 11 and 12. Each table has its own list, and both SQL
        ' builders repeat these lists branch by branch, so a change must be made in every copy.
        strSQL = strSQL & "          AND  tr.KUBN       IN (1, 2, 3, 4, 11, 12)                             " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- IDOTZ ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  zn.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN IDOTZ tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        ' IDOTZ uses the same window as SITZM, from just after TAN_DATE up to int売上期間 inclusive.
        strSQL = strSQL & "        WHERE  tr.S_DATE   >  zn.TAN_DATE                                        " & vbCrLf
        strSQL = strSQL & "          AND  tr.S_DATE   <= " & strSQL_uriage_kikan & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        ' IDOTZ accepts KUBN 1, 2, 11, 12 and 51, a different set from the SITZM branch.
        strSQL = strSQL & "          AND  tr.KUBN       IN (1, 2, 11, 12, 51)                               " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- URTZM ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        ' URTZM amounts are negated after summing, so they reduce stock in the outer SUM; for
        ' example, 3 pieces in URTZM contribute -3 to KOSU, with DKEI and UKEI negated the same
        ' way.
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))*-1       AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))*-1       AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))*-1       AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  zn.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN URTZM tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "        WHERE  tr.S_DATE   >  zn.TAN_DATE                                        " & vbCrLf
        strSQL = strSQL & "          AND  tr.S_DATE   <= " & strSQL_uriage_kikan & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        ' URTZM takes KUBN 1, 2, 11 and 12; the order inside the IN list has no effect.
        strSQL = strSQL & "          AND  tr.KUBN       IN(1, 11, 2, 12)                                    " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        ' tmp is the union of the four branches, so one JAN can contribute up to four rows before
        ' the outer grouping.
        strSQL = strSQL & "       ) tmp                                                                     " & vbCrLf
        If gudt検索条件.bln商品コード単位 = True Then
            ' HINBAN stays in the key in product-code mode as well. This splits nothing, because
            ' each branch already gives every JAN a single HINBAN via MAX.
            strSQL = strSQL & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN, tmp.JAN                        " & vbCrLf
        Else
            strSQL = strSQL & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN                                 " & vbCrLf
        End If
        ' This closes the parenthesis opened at the start. The trailing spaces let the caller
        ' append an alias or keyword directly.
        strSQL = strSQL & ")  "

        Return strSQL
    End Function

    '********************************************************************************
    '処理概要:   SQL作成 （店舗全棚卸日の特定）
    '引　数:     なし
    '処理説明:   なし
    '   戻り値:  SQL
    '********************************************************************************
    Private Function strSQL_bhn_zen_tana() As String
        ' Returns a parenthesized scalar subquery, not a standalone statement. It refers to alias
        ' ls, so it works only inside a query that has jan_bhn_list aliased as ls with KAISYA,
        ' TENPO and BHDATE. For example, stocktakes at 10 and 30 with BHDATE 20 give 10.
        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "(                                                                                " & vbCrLf
        ' MAX with no GROUP BY returns exactly one row even when nothing matches, and NVL turns
        ' that row's null into 0. The comparisons built on this subquery therefore always get a
        ' single non-null value.
        strSQL = strSQL & "        SELECT     NVL(MAX(tnr.TAN_DATE),0)   AS  TAN_DATE                       " & vbCrLf
        strSQL = strSQL & "          FROM     TANRI tnr                                                     " & vbCrLf
        strSQL = strSQL & "          WHERE    tnr.KAISYA      =  ls.KAISYA                                  " & vbCrLf
        ' TANRI holds the store code in CD, so the list row's TENPO is matched against that
        ' column.
        strSQL = strSQL & "            AND    tnr.CD          =  ls.TENPO                                   " & vbCrLf
        ' The strict less-than means a stocktake dated on BHDATE itself is never chosen; the
        ' latest one before it is used instead.
        strSQL = strSQL & "            AND    tnr.TAN_DATE    <  ls.BHDATE                                  " & vbCrLf
        strSQL = strSQL & "            AND    tnr.DELDATE     =  0                                          " & vbCrLf
        strSQL = strSQL & ")  "

        Return strSQL
    End Function

    '********************************************************************************
    '処理概要:   SQL作成 （売変日の在庫の集計）
    '引　数:     なし
    '処理説明:   なし
    '   戻り値:  SQL
    '********************************************************************************
    Private Function strSQL_bhn_zai_sum() As String
        ' Builds the same four-branch total as strSQL_zai_sum, but the window is set per list row:
        ' from that row's last stocktake before BHDATE up to BHDATE. It uses no zen_tana join and
        ' no int売上期間, so rows of jan_bhn_list can have different windows. Only jan_bhn_list,
        ' carrying BHDATE, is needed from the enclosing query.
        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 売変日の在庫の集計                                                            " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "SELECT                                                                           " & vbCrLf
        strSQL = strSQL & "           tmp.KAISYA              AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL = strSQL & "         , tmp.TENPO               AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL = strSQL & "         , tmp.HINBAN              AS  HINBAN               -- 品番              " & vbCrLf
        ' Product-code mode adds JAN here and to the final GROUP BY, exactly as in strSQL_zai_sum,
        ' and the two places must stay in step.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "     , tmp.JAN                 AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        strSQL = strSQL & "         , SUM(tmp.KOSU)           AS  KOSU                 -- 数量              " & vbCrLf
        strSQL = strSQL & "         , SUM(tmp.DKEI)           AS  DKEI                 -- 原価              " & vbCrLf
        strSQL = strSQL & "         , SUM(tmp.UKEI)           AS  UKEI                 -- 売価              " & vbCrLf
        strSQL = strSQL & "         , MIN(tmp.MIN_SDATE)      AS  MIN_SDATE                                 " & vbCrLf
        strSQL = strSQL & "  FROM (                                                                         " & vbCrLf
        strSQL = strSQL & "      -- ZAITZ ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.TAKOSU,0))        AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.TADKEI,0))        AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.TAUKEI,0))        AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        ' There is no zen_tana join here; each row's stocktake date comes from the correlated
        ' subquery inserted into the WHERE clause.
        strSQL = strSQL & "                 jan_bhn_list ls                                                 " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN ZAITZ tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        ' The comparison operator ends this line and the subquery text follows, producing
        ' tr.S_DATE = ( ... ) in the SQL.
        strSQL = strSQL & "        WHERE    tr.S_DATE   =                                                   " & vbCrLf
        ' The subquery is rebuilt and inlined in each of the four branches, correlated to each ls
        ' row. When no stocktake precedes BHDATE it yields 0, so this branch then matches only
        ' ZAITZ rows whose S_DATE is 0.
        strSQL = strSQL & strSQL_bhn_zen_tana() & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- SITZM ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls                                                 " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN SITZM tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "        WHERE    tr.S_DATE   >                                                   " & vbCrLf
        ' Movements start strictly after the row's stocktake date. With the 0 fallback, every
        ' movement dated above 0 and up to BHDATE is included.
        strSQL = strSQL & strSQL_bhn_zen_tana() & vbCrLf
        ' The upper bound is the row's own BHDATE and is inclusive, so movements dated on BHDATE
        ' are counted.
        strSQL = strSQL & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        strSQL = strSQL & "          AND  tr.KUBN       IN (1, 2, 3, 4, 11, 12)                             " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- IDOTZ ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls                                                 " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN IDOTZ tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "        WHERE    tr.S_DATE   >                                                   " & vbCrLf
        strSQL = strSQL & strSQL_bhn_zen_tana() & vbCrLf
        strSQL = strSQL & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        strSQL = strSQL & "          AND  tr.KUBN       IN (1, 2, 11, 12, 51)                               " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "      -- URTZM ------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "      UNION ALL                                                                  " & vbCrLf
        strSQL = strSQL & "      SELECT /*+ USE_HASH(TR) */                                                 " & vbCrLf
        strSQL = strSQL & "                 ls.KAISYA                    AS  KAISYA                         " & vbCrLf
        strSQL = strSQL & "               , ls.TENPO                     AS  TENPO                          " & vbCrLf
        strSQL = strSQL & "               , ls.JAN                       AS  JAN                            " & vbCrLf
        strSQL = strSQL & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbCrLf
        ' URTZM amounts are negated exactly as in strSQL_zai_sum, so they lower KOSU, DKEI and
        ' UKEI in the outer sums.
        strSQL = strSQL & "               , SUM(NVL(tr.KOSU,0))*-1       AS  KOSU                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.DKEI,0))*-1       AS  DKEI                           " & vbCrLf
        strSQL = strSQL & "               , SUM(NVL(tr.UKEI,0))*-1       AS  UKEI                           " & vbCrLf
        strSQL = strSQL & "               , MIN(tr.S_DATE)               AS  MIN_SDATE                      " & vbCrLf
        strSQL = strSQL & "        FROM                                                                     " & vbCrLf
        strSQL = strSQL & "                 jan_bhn_list ls                                                 " & vbCrLf
        strSQL = strSQL & "                 LEFT OUTER JOIN URTZM tr                                        " & vbCrLf
        strSQL = strSQL & "                 ON (                                                            " & vbCrLf
        strSQL = strSQL & "                          ls.KAISYA   =  tr.KAISYA                               " & vbCrLf
        strSQL = strSQL & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbCrLf
        strSQL = strSQL & "                     AND  ls.JAN      =  tr.JAN                                  " & vbCrLf
        strSQL = strSQL & "                 )                                                               " & vbCrLf
        strSQL = strSQL & "        WHERE    tr.S_DATE   >                                                   " & vbCrLf
        strSQL = strSQL & strSQL_bhn_zen_tana() & vbCrLf
        strSQL = strSQL & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbCrLf
        strSQL = strSQL & "          AND  tr.DELDATE  =  0                                                  " & vbCrLf
        strSQL = strSQL & "          AND  tr.KUBN       IN(1, 11, 2, 12)                                    " & vbCrLf
        strSQL = strSQL & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbCrLf
        strSQL = strSQL & "       ) tmp                                                                     " & vbCrLf
        ' The grouping mirrors strSQL_zai_sum, so for the same flag value both subqueries produce
        ' rows keyed on the same columns.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN, tmp.JAN                        " & vbCrLf
        Else
            strSQL = strSQL & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN                                 " & vbCrLf
        End If
        strSQL = strSQL & ")  "

        Return strSQL
    End Function

    '********************************************************************************
    '処理概要:     検索処理（支払先・Ｆ社・仕入先... etc）
    '引　数:     なし
    '処理説明:   なし
    '   戻り値:  VB_Result : 0=OK, -1=Error
    '********************************************************************************
    Private Function fnc検索ByMasterGet(intMaster As Integer, Optional ByVal lblNM As Label = Nothing) As Long
        ' Shows the shared gFrmMs_Get lookup for master number intMaster and returns the picked
        ' code, or -1 when the dialog closes without a selection. A negative intMaster opens the
        ' master given by its absolute value and only changes the focus handling afterwards. When
        ' lblNM is given, it receives the picked name with trailing spaces removed.
        Dim lngReturnCD As Long

        ' Both condition areas start cleared. signCondition is 0, so both flags test as off unless
        ' the Select Case below switches condition 1 on.
        Const signCondition As Integer = 0
        Const constCond_Na As String = ""
        Const constCond_Na2 As String = ""
        Const constHeight As Integer = 500
        ' -1 is what the caller receives whenever nothing is picked.
        lngReturnCD = -1

        With gFrmMs_Get
            .mblnInCond1_Flag = signCondition
            .mstrInCond1_Name = constCond_Na
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = signCondition
            .mstrInCond2_Name = constCond_Na2
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            ' The sign is stripped only for the dialog. intMaster keeps its sign for the focus
            ' decision after the dialog closes; for example, -14 opens master 14.
            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            ' The company number passed to the dialog always comes from gintIni会社.
            .mintInKaisya = gintIni会社

            '範囲入力のパターンがあれば設定する
            Select Case .mintInMaster
                ' Master 3 opens with condition 1 limited to 0 to 999, and master 5 with 0 to
                ' 9999. Every other master leaves both conditions off.
                Case 3
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                Case 5
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999
            End Select

            'Condition1 エリアが使用中の場合＝Form->Height = 500
            If .mblnInCond1_Flag Then
                ' With condition 1 on (masters 3 and 5), the dialog is set to 500 high. Otherwise
                ' Height is not touched and keeps whatever the shared dialog last had.
                .Height = constHeight
                'Condition2 エリアが使用中の場合＝Form->Height = 500 + 25
                If .mblnInCond2_Flag Then
                    .Height = constHeight + 25
                End If
            End If

        End With

        ' mblnChk_Cancel is True only while the modal dialog is open; it is cleared as soon as
        ' ShowDialog returns.
        mblnChk_Cancel = True
        gFrmMs_Get.ShowDialog()
        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag Then
                Select Case intMaster
                    ' The test uses the signed intMaster. So 5 and -14 keep focus on the current
                    ' control after a pick, while -5 and 14 advance it. SelectNextControl moves
                    ' forward through tab stops, including nested controls, and wraps at the end.
                    Case 5, -14
                    Case Else
                        Call SelectNextControl(ActiveControl, True, True, True, True)
                End Select

                ' Output fields are read only when mblnOutFlag is set. On cancel, the return value
                ' stays -1 and lblNM is left unchanged.
                lngReturnCD = .mlngOutCD

                If lblNM IsNot Nothing Then
                    lblNM.Text = .mstrOutNM.TrimEnd()
                End If
            End If
        End With

        Return lngReturnCD
    End Function

    '********************************************************************************
    '処理概要:     ホームキー or ＥＮＴＥＲキーが押された時の処理
    '  引数   :     Integer intTag     （入力）項目ＩＮＤＥＸ
    '  戻り値 :     なし
    '********************************************************************************
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        ' Runs a lookup for the item at index intTag, using that item's mintHome value as the
        ' master number. On a pick, mstrCd and mstrNm hold the result and mintHomeFlag is 1. All
        ' three are reset first, so after a cancel or a skipped type they read "" and 0.
        Dim intType As Integer
        Dim intCnt As Integer

        intType = gudt項目Data(intTag).mintHome             '== 名称区分

        mstrCd = ""
        mstrNm = ""
        mintHomeFlag = 0
        intCnt = 0

        With gFrmMs_Get
            ' Name types 4, 10, 18, 20 and 28 open no dialog. intCnt stays 0, so the whole dialog
            ' block below is skipped.
            Select Case intType
                Case 4, 10, 18, 20, 28
                    If gudt項目Data(C_店舗).mintFlag = 1 Then
                    End If
                Case Else

                    '範囲入力のパターンがあれば設定する
                    .mblnInCond1_Flag = False
                    .mstrInCond1_Name = ""
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 0

                    ' intCnt only marks that a dialog should be shown; it is only ever 0 or 1.
                    intCnt = 1
            End Select

            If intCnt = 1 Then
                .mblnInCond2_Flag = False
                .mstrInCond2_Name = ""
                .mlngInCond2_From = 0
                .mlngInCond2_To = 0
                ' Unlike fnc検索ByMasterGet, mintHome is passed as it is, with no sign handling.
                .mintInMaster = intType
                .mintInKaisya = gintIni会社

                mblnChk_Cancel = True
                If .mblnInCond1_Flag Then
                    .Height = 500
                    If .mblnInCond2_Flag Then
                        .Height = 500 + 25
                    End If
                End If

                .ShowDialog()

                ' mintHomeFlag becomes 1 for any pick. For master numbers not listed below, mstrCd
                ' and mstrNm stay empty and focus does not move.
                If .mblnOutFlag Then
                    mintHomeFlag = 1
                    Select Case .mintInMaster
                        Case 3
                            ' The # places add no padding and the final 0 makes a zero code show
                            ' as "0". So a code of 7 becomes "7" and 1234 becomes "1234" under
                            ' every mask used here.
                            mstrCd = Format(.mlngOutCD, "####0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 4
                            mstrCd = Format(.mlngOutCD, "###0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 5
                            mstrCd = Format(.mlngOutCD, "###0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 6
                            mstrCd = Format(.mlngOutCD, "###0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 7
                            mstrCd = Format(.mlngOutCD, "###0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 8
                            mstrCd = Format(.mlngOutCD, "#####0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 9
                            mstrCd = Format(.mlngOutCD, "########0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 10
                            mstrCd = Format(.mlngOutCD, "############0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 14
                            mstrCd = Format(.mlngOutCD, "####0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case 23
                            mstrCd = Format(.mlngOutCD, "###0")
                            mstrNm = gFrmMs_Get.mstrOutNM

                            Call SelectNextControl(ActiveControl, True, True, True, True)
                        Case Else
                            '範囲入力のパターンあれば設定
                    End Select
                Else
                    ' When the dialog is cancelled for item index 0, subFkey_Function is called.
                    ' For any other index, a cancel just leaves the reset values.
                    If intTag = 0 Then
                        Call subFkey_Function()
                    End If
                End If
            End If
        End With
    End Sub

    '********************************************************************************
    '処理概要:     品番自由選択
    '引数　　:     なし
    '********************************************************************************
    Public Sub Sub品番自由選択()
        ' Opens mFrm品番選択 seeded from gudt検索条件. On OK, it writes the selected hinban codes, their
        ' names and the dialog's selection arrays back; on cancel, gudt検索条件 is left unchanged.
        Dim intCntA As Integer

        '1:DROPDOWN 10:商品 11:品番
        If gudt項目Data(C_品番).mintFlag <> 10 And gudt項目Data(C_品番).mintFlag <> 11 Then
            Exit Sub
        End If

        Dim frmSel As New mFrm品番選択
        With frmSel
            ' Asterisks and colons are removed from the item caption before it is passed in; for
            ' example, "*品番:" becomes "品番".
            .mstr名称 = Replace(Replace(gudt項目Data(C_品番).mstrName, "*", ""), ":", "")
            ' The dialog's bumon-named fields carry the hinban count and set. After OK, the same
            ' fields are read back into intHinban_Max and udtBUMON_SET.
            .mintBumon_Max = gudt検索条件.intHinban_Max
            .mintGroup_Max = gudt検索条件.intGroup_Max
            .mudtBUMON_SET = gudt検索条件.udtBUMON_SET
            .mudtGROUP_SET = gudt検索条件.udtGROUP_SET
            ' Maker and bumon filter lists are passed only when their selection counts are
            ' nonzero; otherwise an empty string is sent.
            If gudt検索条件.intmaker_Sel <> 0 Then
                .mstrMakerList = gudt検索条件.strMAKER_CD
            Else
                .mstrMakerList = ""
            End If
            If gudt検索条件.intBumon_Sel <> 0 Then
                .mstrBumonList = gudt検索条件.strBUMON_CD
            Else
                .mstrBumonList = ""
            End If

            .ShowDialog()

            If .mblnOutFlag = True Then
                Dim strSQLWhere As String
                Dim strWork As String

                ' intHinban_Sel restarts at 0 and is recounted below, so afterwards it equals the
                ' number of selected entries.
                strSQLWhere = ""
                strWork = ""
                gudt検索条件.intHinban_Sel = 0

                ' Walks entries 0 to mintBumon_Max - 1. With mintBumon_Max 0 the body never runs,
                ' and both strings stay empty.
                For intCntA = 0 To .mintBumon_Max - 1
                    If .mudtBUMON_SET(intCntA).blnBSEL = True Then
                        ' A comma goes before every entry except the first. Codes ab and CD give
                        ' 'AB','CD', a shape that fits an SQL IN list, and names are joined the
                        ' same way without quotes.
                        If strSQLWhere <> "" Then
                            strSQLWhere = strSQLWhere & ","
                            strWork = strWork & ","
                        End If
                        ' Codes are upper-cased but not trimmed, while names are trimmed, so any
                        ' spaces inside strCd end up inside the quotes.
                        strSQLWhere = strSQLWhere & "'" & .mudtBUMON_SET(intCntA).strCd.ToUpper & "'"
                        strWork = strWork & .mudtBUMON_SET(intCntA).strBNM.Trim
                        gudt検索条件.intHinban_Sel = gudt検索条件.intHinban_Sel + 1
                    End If
                Next

                ' When nothing was selected, strHINBAN_CD and strHINBAN_NM are empty and
                ' intHinban_Sel is 0.
                gudt検索条件.strHINBAN_CD = strSQLWhere
                gudt検索条件.strHINBAN_NM = strWork
                gudt検索条件.intHinban_Max = .mintBumon_Max
                gudt検索条件.intGroup_Max = .mintGroup_Max
                ' The selection arrays are stored back, so the next call seeds the dialog with the
                ' same choices.
                gudt検索条件.udtBUMON_SET = .mudtBUMON_SET
                gudt検索条件.udtGROUP_SET = .mudtGROUP_SET
            End If
        End With
    End Sub

#End Region

End Class
