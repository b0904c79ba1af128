' Builds Oracle SQL text as plain strings, each wrapped in parentheses so it can be spliced into a
' larger statement as a subquery. fncSQL_jan_bhn_list works out, for each company, store and JAN
' from jan_list, the HINBAN, first-input date, period end and markdown date; those columns match
' what the other fragments read from a source named jan_bhn_list. The two full-list functions pair
' every selected store with every product or HINBAN and attach a first-input date. The three sum
' functions total purchase, transfer and sales rows against jan_bhn_list, and strSQL_zen_tana
' finds each store's latest stocktake. All of them read gudt検索条件 and gintIni会社 at call time, so
' those must be set before any text is built.
Partial Public Class frmH2543LP
    Inherits System.Windows.Forms.Form

#Region "SQL文生成関数"

    ''' <summary>
    ''' 対象店舗、対象商品、初回投入日、売上期間、値下げ日のリストを取得する関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function fncSQL_jan_bhn_list() As String

        ' Built by repeated concatenation, and each piece ends with vbCrLf. That line break
        ' matters because the embedded -- comments in the SQL run to the end of the line; without
        ' it, the text after each comment would be commented out too.
        Dim strSQL As String = ""

        ' The int売上期間 value is converted to text once and spliced in as a literal in two places:
        ' as TODATE on every row, and as the fallback markdown date when no markdown record
        ' exists.
        Dim strSQL_uriage_kikan As String = gudt検索条件.int売上期間

        ' The opening parenthesis here and the closing one at the end make the returned text a
        ' parenthesized SELECT with no alias.
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 対象店舗, 対象商品, 初回投入日, 売上期間, 値下げ日                            " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        ' MATERIALIZE is an Oracle hint asking for this subquery to be computed once into a
        ' temporary result; it applies when the text is used as a WITH subquery.
        strSQL = strSQL & "SELECT     /*+ MATERIALIZE */                                                    " & vbCrLf
        strSQL = strSQL & "           jl.KAISYA               AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL = strSQL & "         , jl.TENPO                AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL = strSQL & "         , jl.JAN                  AS  JAN          -- 商品コード                " & vbCrLf
        strSQL = strSQL & "         , jl.HINBAN               AS  HINBAN       -- 品番                      " & vbCrLf
        ' FMDATE takes the same first-input date as SSDATE, so each row's period starts at that
        ' product's own first input.
        strSQL = strSQL & "         , tmp2.SSDATE             AS  FMDATE       -- 売上期間開始日            " & vbCrLf
        ' Every row gets the same end value, and the sum fragments compare transaction dates
        ' against it.
        strSQL = strSQL & "         , " & strSQL_uriage_kikan & "       AS  TODATE       -- 売上期間終了日            " & vbCrLf
        strSQL = strSQL & "         , tmp2.SSDATE             AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL = strSQL & "         , tmp2.BHDATE             AS  BHDATE       -- 値下げ日                  " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        ' jan_list and the grouped tmp2 are joined with a comma; the WHERE clause at the end
        ' supplies all four join keys.
        strSQL = strSQL & "         jan_list jl                                                             " & vbCrLf
        strSQL = strSQL & "         ,                                                                       " & vbCrLf
        strSQL = strSQL & "           (                                                                     " & vbCrLf
        strSQL = strSQL & "            SELECT                                                               " & vbCrLf
        strSQL = strSQL & "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        strSQL = strSQL & "                     , tmp1.TENPO              AS  TENPO        -- 店舗コード    " & vbCrLf
        strSQL = strSQL & "                     , tmp1.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf
        strSQL = strSQL & "                     , tmp1.JAN                AS  JAN          -- 商品コード    " & vbCrLf
        ' After the inner MIN over jan_list, SSDATE is still null when every jan_list row for the
        ' key had a null SSDATE. This CASE turns that into 0, so later NVL and MIN logic always
        ' sees a number.
        strSQL = strSQL & "                     , CASE WHEN MIN(tmp1.SSDATE) IS NULL                        " & vbCrLf
        strSQL = strSQL & "                            THEN 0                                               " & vbCrLf
        strSQL = strSQL & "                            ELSE MIN(tmp1.SSDATE)                                " & vbCrLf
        strSQL = strSQL & "                       END                     AS  SSDATE       -- 初回投入日    " & vbCrLf
        ' Each tmp1 key already holds one row, so this MIN passes BHDATE through unchanged. HINBAN
        ' is added to the outer grouping only to carry it to the final join.
        strSQL = strSQL & "                     , MIN(tmp1.BHDATE)        AS  BHDATE       -- 値下げ日      " & vbCrLf
        strSQL = strSQL & "              FROM                                                               " & vbCrLf
        strSQL = strSQL & "                      (                                                                        " & vbCrLf
        strSQL = strSQL & "                       SELECT                                                                  " & vbCrLf
        strSQL = strSQL & "                                  jl.KAISYA               AS  KAISYA       -- 会社コード       " & vbCrLf
        strSQL = strSQL & "                                , jl.TENPO                AS  TENPO        -- 店舗コード       " & vbCrLf
        strSQL = strSQL & "                                , jl.JAN                  AS  JAN          -- 商品コード       " & vbCrLf
        ' The inner grouping is by company, store and JAN only. If jan_list holds several HINBAN
        ' values for one JAN, the largest one is kept, and only jan_list rows with that HINBAN
        ' match at the final join.
        strSQL = strSQL & "                                , MAX(jl.HINBAN)          AS  HINBAN       -- 品番             " & vbCrLf
        strSQL = strSQL & "                                , MIN(jl.SSDATE)          AS  SSDATE       -- 初回投入日       " & vbCrLf
        ' Because of the LEFT OUTER JOIN, a JAN with no live markdown record has bh.KAISYA null,
        ' and the period end is used instead; MIN then picks the earliest markdown date when there
        ' are several. Example: records at 40 and 55 give 40, while no record and a period end of
        ' 80 give 80. That makes the proper-price sums later equal to the period sums.
        strSQL = strSQL & "                                , MIN(CASE WHEN bh.KAISYA IS NULL                              " & vbCrLf
        strSQL = strSQL & "                                           THEN " & strSQL_uriage_kikan & vbCrLf
        strSQL = strSQL & "                                           ELSE bh.SDATE                                       " & vbCrLf
        strSQL = strSQL & "                                      END                                                      " & vbCrLf
        strSQL = strSQL & "                                  )                       AS  BHDATE       -- 値下げ日         " & vbCrLf
        strSQL = strSQL & "                         FROM                                                                  " & vbCrLf
        strSQL = strSQL & "         jan_list jl                                                             " & vbCrLf
        ' The outer join keeps every jan_list row. Putting DELDATE = 0 inside ON rather than in
        ' WHERE drops deleted markdown records without dropping the product.
        strSQL = strSQL & "                                  LEFT OUTER JOIN BAISJ_M2 bh                                  " & vbCrLf
        strSQL = strSQL & "                                  ON (                                                         " & vbCrLf
        strSQL = strSQL & "                                         bh.KAISYA   =  jl.KAISYA                              " & vbCrLf
        strSQL = strSQL & "                                    AND  bh.TENPO    =  jl.TENPO                               " & vbCrLf
        strSQL = strSQL & "                                    AND  bh.JAN      =  jl.JAN                                 " & vbCrLf
        strSQL = strSQL & "                                    AND  bh.DELDATE = 0                                        " & vbCrLf
        strSQL = strSQL & "                                  )                                                            " & vbCrLf
        ' This yields one row per company, store and JAN, collapsing repeated jan_list rows for
        ' that key.
        strSQL = strSQL & "                         GROUP BY jl.KAISYA, jl.TENPO, jl.JAN                                  " & vbCrLf
        strSQL = strSQL & "                      )  tmp1                                                                  " & vbCrLf
        strSQL = strSQL & "              GROUP BY tmp1.KAISYA, tmp1.TENPO, tmp1.HINBAN, tmp1.JAN                      " & vbCrLf
        strSQL = strSQL & "           ) tmp2                                                                " & vbCrLf
        strSQL = strSQL & "  WHERE                                                                          " & vbCrLf
        ' Joining back to jan_list gives one output row per matching jan_list row, so a key listed
        ' twice in jan_list with the same HINBAN appears twice here as well.
        strSQL = strSQL & "           jl.KAISYA    =  tmp2.KAISYA                                           " & vbCrLf
        strSQL = strSQL & "    AND    jl.TENPO     =  tmp2.TENPO                                            " & vbCrLf
        strSQL = strSQL & "    AND    jl.HINBAN    =  tmp2.HINBAN                                           " & vbCrLf
        strSQL = strSQL & "    AND    jl.JAN       =  tmp2.JAN                                              " & vbCrLf
        strSQL = strSQL & ")  "

        Return strSQL

    End Function

    ''' <summary>
    ''' 対象店舗と対象商品のFULL OUTER JOINリストを取得する関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function fncSQL_full_jan_list() As String

        ' Same concatenation pattern, each line ending in vbCrLf so the embedded -- comments stay
        ' on their own line.
        Dim strSQL As String = ""

        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 対象店舗と対象商品のFULL OUTER JOINリスト                                     " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "SELECT                                                                           " & vbCrLf
        strSQL = strSQL & "           tmp3.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL = strSQL & "         , tmp3.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL = strSQL & "         , tmp3.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        strSQL = strSQL & "         , tmp3.JAN                AS  JAN          -- 商品コード                " & vbCrLf
        ' Store and product pairs with no matching jan_bhn_list row come through the outer join
        ' with a null SSDATE, which NVL reports as 0.
        strSQL = strSQL & "         , NVL(tmp4.SSDATE,0)      AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        strSQL = strSQL & "           (                                                                     " & vbCrLf
        strSQL = strSQL & "            SELECT                                                               " & vbCrLf
        strSQL = strSQL & "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        ' The TENPO master column CD is renamed TENPO so the join keys below line up with
        ' jan_bhn_list.
        strSQL = strSQL & "                     , tmp1.CD                 AS  TENPO        -- 店舗コード    " & vbCrLf
        strSQL = strSQL & "                     , tmp2.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf
        strSQL = strSQL & "                     , tmp2.JAN                AS  JAN          -- 商品コード    " & vbCrLf
        ' tmp1 and tmp2 are listed with a comma and no join condition, so every selected store is
        ' paired with every product. For example, 3 stores and 4 HINBAN/JAN pairs give 12 rows,
        ' whether or not a store ever carried the product.
        strSQL = strSQL & "              FROM     (                                                         " & vbCrLf
        strSQL = strSQL & "                        SELECT     tm.KAISYA                                     " & vbCrLf
        strSQL = strSQL & "                                 , tm.CD                                         " & vbCrLf
        strSQL = strSQL & "                          FROM     TENPO tm                                      " & vbCrLf
        ' The company filter always applies, with gintIni会社 spliced in as literal text.
        strSQL = strSQL & "                          WHERE    tm.KAISYA   =  " & gintIni会社 & "" & vbCrLf
        ' A nonzero intTenpo_Sel adds a store filter. strTENPO_CD is placed verbatim inside IN (
        ' ), so it must already be a SQL list of store codes such as 101,102. With 0, every store
        ' of the company is kept.
        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL = strSQL & "                        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If
        strSQL = strSQL & "                       ) tmp1                                                    " & vbCrLf
        strSQL = strSQL & "                     , (                                                         " & vbCrLf
        strSQL = strSQL & "                        SELECT     jl.HINBAN                                     " & vbCrLf
        strSQL = strSQL & "                                 , jl.JAN                                        " & vbCrLf
        strSQL = strSQL & "                          FROM                                                   " & vbCrLf
        strSQL = strSQL & "                             jan_list jl                                         " & vbCrLf
        ' Grouping makes each HINBAN/JAN pair appear once, however many stores list it in
        ' jan_list.
        strSQL = strSQL & "                          GROUP BY jl.HINBAN, jl.JAN                             " & vbCrLf
        strSQL = strSQL & "                       ) tmp2                                                    " & vbCrLf
        strSQL = strSQL & "           ) tmp3                                                                " & vbCrLf
        strSQL = strSQL & ",                                                                                " & vbCrLf
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "SELECT     ls.KAISYA               AS  KAISYA                                    " & vbCrLf
        strSQL = strSQL & "         , ls.TENPO                AS  TENPO                                     " & vbCrLf
        strSQL = strSQL & "         , ls.HINBAN               AS  HINBAN                                    " & vbCrLf
        strSQL = strSQL & "         , ls.JAN                  AS  JAN                                       " & vbCrLf
        strSQL = strSQL & "         , ls.SSDATE               AS  SSDATE                                    " & vbCrLf
        ' Reads from the source named jan_bhn_list, whose SSDATE is already 0 where no first-input
        ' date was found.
        strSQL = strSQL & "  FROM     jan_bhn_list ls                                                       " & vbCrLf
        strSQL = strSQL & ") tmp4                                                                           " & vbCrLf
        ' The Oracle (+) marks tmp4 as the optional side, so no tmp3 row is lost. All four
        ' conditions must carry (+); a single plain condition would reject the null rows and turn
        ' this into an inner join.
        strSQL = strSQL & "  WHERE    tmp3.KAISYA = tmp4.KAISYA(+)                                          " & vbCrLf
        strSQL = strSQL & "    AND    tmp3.TENPO  = tmp4.TENPO(+)                                           " & vbCrLf
        strSQL = strSQL & "    AND    tmp3.HINBAN = tmp4.HINBAN(+)                                          " & vbCrLf
        strSQL = strSQL & "    AND    tmp3.JAN    = tmp4.JAN(+)                                             " & vbCrLf
        strSQL = strSQL & ")  "

        Return strSQL


    End Function

    ''' <summary>
    ''' 対象店舗と対象品番のFULL OUTER JOINリストを取得する関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function fncSQL_full_hin_list() As String

        Dim strSQL As String = ""

        ' Same parenthesized layout as the JAN-level list, but the product side is HINBAN only.
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 対象店舗と対象品番のFULL OUTER JOINリスト                                     " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "SELECT                                                                           " & vbCrLf
        strSQL = strSQL & "           tmp3.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL = strSQL & "         , tmp3.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL = strSQL & "         , tmp3.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        ' Here SSDATE is the earliest first-input date across all JANs of that HINBAN at that
        ' store, or 0 where the store has none.
        strSQL = strSQL & "         , NVL(tmp4.SSDATE,0)      AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        strSQL = strSQL & "           (                                                                     " & vbCrLf
        strSQL = strSQL & "            SELECT                                                               " & vbCrLf
        strSQL = strSQL & "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        strSQL = strSQL & "                     , tmp1.CD                 AS  TENPO        -- 店舗コード    " & vbCrLf
        strSQL = strSQL & "                     , tmp2.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf
        strSQL = strSQL & "              FROM     (                                                         " & vbCrLf
        strSQL = strSQL & "                        SELECT     tm.KAISYA                                     " & vbCrLf
        strSQL = strSQL & "                                 , tm.CD                                         " & vbCrLf
        strSQL = strSQL & "                          FROM     TENPO tm                                      " & vbCrLf
        strSQL = strSQL & "                          WHERE    tm.KAISYA   =  " & gintIni会社 & "" & vbCrLf
        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL = strSQL & "                        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If
        strSQL = strSQL & "                       ) tmp1                                                    " & vbCrLf
        strSQL = strSQL & "                     , (                                                         " & vbCrLf
        ' Only HINBAN is kept, so several JANs under one HINBAN give a single product row. For
        ' example, 3 stores and 2 HINBAN give 6 rows.
        strSQL = strSQL & "                        SELECT     jl.HINBAN                                     " & vbCrLf
        strSQL = strSQL & "                          FROM                                                   " & vbCrLf
        strSQL = strSQL & "                             jan_list jl                                         " & vbCrLf
        strSQL = strSQL & "                          GROUP BY jl.HINBAN                                     " & vbCrLf
        strSQL = strSQL & "                       ) tmp2                                                    " & vbCrLf
        strSQL = strSQL & "           ) tmp3                                                                " & vbCrLf
        strSQL = strSQL & ",                                                                                " & vbCrLf
        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "SELECT     ls.KAISYA               AS  KAISYA                                    " & vbCrLf
        strSQL = strSQL & "         , ls.TENPO                AS  TENPO                                     " & vbCrLf
        strSQL = strSQL & "         , ls.HINBAN               AS  HINBAN                                    " & vbCrLf
        ' MIN also counts the 0 that jan_bhn_list uses for a missing first-input date. If a
        ' HINBAN's JANs at a store have SSDATE 30 and 0, the result is 0, not 30.
        strSQL = strSQL & "         , MIN(ls.SSDATE)          AS  SSDATE                                    " & vbCrLf
        strSQL = strSQL & "  FROM     jan_bhn_list ls                                                       " & vbCrLf
        ' Grouping brings tmp4 to one row per store and HINBAN, so the outer join cannot multiply
        ' tmp3 rows.
        strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                        " & vbCrLf
        strSQL = strSQL & ") tmp4                                                                           " & vbCrLf
        ' All three conditions carry (+), so each store/HINBAN row from tmp3 survives with or
        ' without a match.
        strSQL = strSQL & "  WHERE    tmp3.KAISYA = tmp4.KAISYA(+)                                          " & vbCrLf
        strSQL = strSQL & "    AND    tmp3.TENPO  = tmp4.TENPO(+)                                           " & vbCrLf
        strSQL = strSQL & "    AND    tmp3.HINBAN = tmp4.HINBAN(+)                                          " & vbCrLf
        strSQL = strSQL & ")  "

        Return strSQL


    End Function

#End Region

#Region "集計SQL文生成関数"

    ''' <summary>
    ''' 仕入の集計を行う関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function strSQL_sir_sum() As String

        Dim strSQL As String = ""

        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 仕入の集計                                                                    " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        ' USE_HASH asks Oracle for a hash join with the transaction table. The hint's TR matches
        ' the lowercase alias tr because unquoted Oracle identifiers are not case-sensitive.
        strSQL = strSQL & "SELECT /*+ USE_HASH(TR) */                                       " & vbCrLf
        strSQL = strSQL & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL = strSQL & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL = strSQL & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbCrLf
        ' When bln商品コード単位 is True, JAN is selected here and the GROUP BY below adds it too. The
        ' two If blocks must stay in step, because Oracle rejects a selected column that is
        ' missing from GROUP BY.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        ' The INNER JOIN keeps only keys with at least one qualifying transaction, so a store and
        ' product with none gets no row here rather than zeros. NVL only covers null amounts on
        ' rows that exist.
        strSQL = strSQL & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 投入数            " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 投入原価          " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 投入売価          " & vbCrLf
        ' This is the earliest date among the counted rows, all of which are on or before TODATE.
        strSQL = strSQL & "         , MIN(tr.S_DATE)          AS  MIN_SDATE            -- 初回処理日         " & vbCrLf
        ' Proper-price totals count only rows dated on or before the row's own BHDATE. Example:
        ' with BHDATE 50 and TODATE 80, rows at 30 (5 units) and 60 (2 units) give KOSU 7 and
        ' BH_KOSU 5. In HINBAN mode, each JAN is split at its own markdown date before its totals
        ' are added in.
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  BH_KOSU    -- プロパー投入数   " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  BH_DKEI    -- プロパー投入原価 " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  BH_UKEI    -- プロパー投入売価 " & vbCrLf
        ' The WHERE clause already limits rows to S_DATE <= TODATE, so these KIKAN_ totals come
        ' out equal to KOSU, DKEI and UKEI above.
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  KIKAN_KOSU -- 期間投入数       " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  KIKAN_DKEI -- 期間投入原価     " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  KIKAN_UKEI -- 期間投入売価     " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        ' Transactions match on company, store and JAN. HINBAN comes from jan_bhn_list, so in
        ' HINBAN mode all JANs of one HINBAN are summed together.
        strSQL = strSQL & "           jan_bhn_list ls INNER JOIN SITZM tr                              " & vbCrLf
        strSQL = strSQL & "           ON (                                                                  " & vbCrLf
        strSQL = strSQL & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbCrLf
        strSQL = strSQL & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbCrLf
        strSQL = strSQL & "               AND  ls.JAN      =  tr.JAN                                        " & vbCrLf
        strSQL = strSQL & "           )                                                                     " & vbCrLf
        strSQL = strSQL & "  WHERE                                                                          " & vbCrLf
        ' Only an upper bound is applied. FMDATE is not used, so qualifying rows from before the
        ' first-input date also count.
        strSQL = strSQL & "           tr.S_DATE   <=  ls.TODATE                                             " & vbCrLf
        ' Each of the three sum fragments keeps its own KUBN list; a row with any other code is
        ' left out of every total.
        strSQL = strSQL & "    AND    tr.KUBN     IN (1, 2, 3, 4, 11, 12)                                   " & vbCrLf
        ' Rows with a nonzero DELDATE are excluded from every column, including MIN_SDATE.
        strSQL = strSQL & "    AND    tr.DELDATE  =  0                                                      " & vbCrLf
        ' This must match the JAN choice in the SELECT list above.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbCrLf
        Else
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbCrLf
        End If
        strSQL = strSQL & ")  "

        Return strSQL

    End Function

    ''' <summary>
    ''' 移動の集計を行う関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function strSQL_ido_sum() As String

        Dim strSQL As String = ""

        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 移動の集計                                                                    " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        ' Same layout and aliases as the purchase totals, but read from IDOTZ, so the column names
        ' of the three sum results line up.
        strSQL = strSQL & "SELECT /*+ USE_HASH(TR) */                                       " & vbCrLf
        strSQL = strSQL & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL = strSQL & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL = strSQL & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbCrLf
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        ' The same INNER JOIN rule applies: keys without transfer rows produce no row at all.
        strSQL = strSQL & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 投入数            " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 投入原価          " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 投入売価          " & vbCrLf
        strSQL = strSQL & "         , MIN(tr.S_DATE)          AS  MIN_SDATE            -- 初回処理日         " & vbCrLf
        ' These split at the row's BHDATE exactly as in the purchase totals, on or before counting
        ' as proper-price.
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  BH_KOSU    -- プロパー投入数   " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  BH_DKEI    -- プロパー投入原価 " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  BH_UKEI    -- プロパー投入売価 " & vbCrLf
        ' With the date filter below, these equal the plain KOSU, DKEI and UKEI totals.
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  KIKAN_KOSU -- 期間投入数       " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  KIKAN_DKEI -- 期間投入原価     " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  KIKAN_UKEI -- 期間投入売価     " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        strSQL = strSQL & "           jan_bhn_list ls INNER JOIN IDOTZ tr                              " & vbCrLf
        strSQL = strSQL & "           ON (                                                                  " & vbCrLf
        strSQL = strSQL & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbCrLf
        strSQL = strSQL & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbCrLf
        strSQL = strSQL & "               AND  ls.JAN      =  tr.JAN                                        " & vbCrLf
        strSQL = strSQL & "           )                                                                     " & vbCrLf
        strSQL = strSQL & "  WHERE                                                                          " & vbCrLf
        strSQL = strSQL & "           tr.S_DATE   <= ls.TODATE                                              " & vbCrLf
        ' Transfer rows use their own KUBN set, which differs from the purchase and sales sets.
        strSQL = strSQL & "    AND    tr.KUBN     IN (1, 2, 11, 12, 51)                                     " & vbCrLf
        strSQL = strSQL & "    AND    tr.DELDATE  =  0                                                      " & vbCrLf
        ' JAN grouping again follows bln商品コード単位 and must agree with the SELECT block above.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbCrLf
        Else
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbCrLf
        End If
        strSQL = strSQL & ")  "

        Return strSQL

    End Function

    ''' <summary>
    ''' 売上の集計を行う関数
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function strSQL_uri_sum() As String

        Dim strSQL As String = ""

        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 売上の集計                                                                    " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        ' These sales totals come from URTZM and share the purchase and transfer layout, plus one
        ' extra column at the end.
        strSQL = strSQL & "SELECT /*+ USE_HASH(TR) */                                       " & vbCrLf
        strSQL = strSQL & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL = strSQL & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL = strSQL & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbCrLf
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        ' Keys with no qualifying sales rows get no row, so a product that never sold at a store
        ' is absent rather than zero.
        strSQL = strSQL & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 売上数            " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 売上原価          " & vbCrLf
        strSQL = strSQL & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 売上売価          " & vbCrLf
        strSQL = strSQL & "         , MIN(tr.S_DATE)          AS  MIN_SDATE            -- 初回処理日         " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.KOSU,0)  ELSE 0 END) AS  BH_KOSU     -- プロパー売上数   " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.DKEI,0)  ELSE 0 END) AS  BH_DKEI     -- プロパー売上原価 " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.BHDATE THEN NVL(tr.UKEI,0)  ELSE 0 END) AS  BH_UKEI     -- プロパー売上売価 " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.KOSU,0)  ELSE 0 END) AS  KIKAN_KOSU  -- 期間売上数       " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.DKEI,0)  ELSE 0 END) AS  KIKAN_DKEI  -- 期間売上原価     " & vbCrLf
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.UKEI,0)  ELSE 0 END) AS  KIKAN_UKEI  -- 期間売上売価     " & vbCrLf
        ' KIKAN_URKEI is the only amount with no plain-sum twin. Like the other KIKAN_ columns, it
        ' covers every row the WHERE clause keeps.
        strSQL = strSQL & "         , SUM(CASE WHEN tr.S_DATE <= ls.TODATE THEN NVL(tr.URKEI,0) ELSE 0 END) AS  KIKAN_URKEI -- 期間売上金額     " & vbCrLf
        strSQL = strSQL & "  FROM                                                                           " & vbCrLf
        strSQL = strSQL & "           jan_bhn_list ls INNER JOIN URTZM tr                              " & vbCrLf
        strSQL = strSQL & "           ON (                                                                  " & vbCrLf
        strSQL = strSQL & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbCrLf
        strSQL = strSQL & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbCrLf
        strSQL = strSQL & "               AND  ls.JAN      =  tr.JAN                                        " & vbCrLf
        strSQL = strSQL & "           )                                                                     " & vbCrLf
        strSQL = strSQL & "  WHERE                                                                          " & vbCrLf
        ' As in the other sum fragments, no lower date bound is applied.
        strSQL = strSQL & "           tr.S_DATE   <= ls.TODATE                                              " & vbCrLf
        strSQL = strSQL & "    AND    tr.KUBN     IN(1, 11, 2, 12)                                          " & vbCrLf
        strSQL = strSQL & "    AND    tr.DELDATE  =  0                                                      " & vbCrLf
        ' The GROUP BY choice must match the conditional JAN column in the SELECT list.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbCrLf
        Else
            strSQL = strSQL & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbCrLf
        End If

        strSQL = strSQL & ")  "

        Return strSQL

    End Function
    ''' <summary>
    ''' Finds, for each selected store of the company, the latest stocktake date strictly before the
    ''' int売上期間 value. Example: records at 10, 40 and 90 with a value of 80 give 40. A record at
    ''' exactly 80 is not counted, and a store with no usable record gives 0.
    ''' </summary>
    Private Function strSQL_zen_tana() As String

        Dim strSQL As String = ""

        strSQL = strSQL & "(                                                                                " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf
        strSQL = strSQL & "-- 前回棚卸日                                                                    " & vbCrLf
        strSQL = strSQL & "---------------------------------------------------------------------------------" & vbCrLf

        ' MATERIALIZE again asks Oracle to compute this once when it is used as a WITH subquery.
        strSQL = strSQL & "        SELECT     /*+ MATERIALIZE */                                            " & vbCrLf
        strSQL = strSQL & "                   tm.KAISYA                      AS  KAISYA     -- 会社コード   " & vbCrLf
        strSQL = strSQL & "                 , tm.CD                          AS  TENPO      -- 店舗コード   " & vbCrLf
        ' When no TANRI row matches, the outer join yields a null TAN_DATE, which NVL turns into
        ' 0, so each store always has a number.
        strSQL = strSQL & "                 , MAX(NVL(tr.TAN_DATE,0))        AS  TAN_DATE   -- 前回棚卸日   " & vbCrLf
        strSQL = strSQL & "          FROM                                                                   " & vbCrLf
        strSQL = strSQL & "                   TENPO tm                                                      " & vbCrLf
        ' This comma join becomes an outer join through the (+) marks on every TANRI condition
        ' below.
        strSQL = strSQL & "                 , TANRI tr                                                      " & vbCrLf
        strSQL = strSQL & "          WHERE                                                                  " & vbCrLf
        strSQL = strSQL & "                   tm.KAISYA       =  " & gintIni会社 & "" & vbCrLf
        ' This is the same optional store filter as in the full lists, spliced verbatim into IN (
        ' ).
        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL = strSQL & "        AND    tm.CD           IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If
        ' Every TANRI condition carries (+), including the date and DELDATE tests, so they act as
        ' join conditions. A store whose records are all deleted or too late still appears, with
        ' 0.
        strSQL = strSQL & "            AND    tr.KAISYA(+)    =  tm.KAISYA                                  " & vbCrLf
        strSQL = strSQL & "            AND    tr.CD(+)        =  tm.CD                                      " & vbCrLf
        ' The strict less-than excludes a stocktake dated on the period value itself.
        strSQL = strSQL & "            AND    tr.TAN_DATE(+)  <  " & gudt検索条件.int売上期間 & "" & vbCrLf
        strSQL = strSQL & "            AND    tr.DELDATE(+)   =  0                                          " & vbCrLf
        ' This gives one row per store, so the MAX picks the latest qualifying stocktake.
        strSQL = strSQL & "          GROUP BY tm.KAISYA, tm.CD                                              " & vbCrLf

        strSQL = strSQL & ")  "

        Return strSQL

    End Function

#End Region

End Class
