' SQL、DDL 与行辅助（DataBase、DatumDea_ 的语句生成与权限规则）与
' ID、排序串、自动值字段、枚举名（modUniqueId、modSortField、modSxAutoValue、modEnum）
Public Class BuilderRuleTests
    ''' <summary>
    ''' Every Like pattern from the generators ends with this clause, and '$' is the escape
    ''' character. Literal %, _, $ and [ in search text therefore come out prefixed with $, as the
    ''' first assert of the text-condition test traces.
    ''' </summary>
    Private Const cEsc As String = " Escape '$'"

    ''' <summary>
    ''' Runs once, before the first test of the class, so z_GetZchm has been called on a fresh
    ''' claZchm before any builder or rule method is exercised.
    ''' </summary>
    Shared Sub New()
        Call New claZchm().z_GetZchm(False, InsideVersion.通用信息管理系统)
    End Sub

    ' 列名:类型 的表，类型 S 文本、I 整数、T 日期、B 逻辑
    Private Shared Function Tb(ByVal ParamArray aCols() As String) As DataTable
        ' Each argument is split at the colon into name and code. An argument with no colon has no
        ' aPart(1) and throws.
        Dim oTable As New DataTable
        For Each cCol As String In aCols
            Dim aPart() As String = cCol.Split(":"c)
            oTable.Columns.Add(aPart(0), If(aPart(1) = "S", GetType(String), If(aPart(1) = "I", GetType(Integer), If(aPart(1) = "T", GetType(DateTime), GetType(Boolean)))))
        Next
        ' The table has no rows yet. Callers add them with Rows.Add, whose values must follow the
        ' column order given here.
        Return oTable
    End Function

    ''' <summary>
    ''' Each inner row is label, field name and width. The DDL test shows widths 40 and 24 become
    ''' nVarChar(40) and nVarChar(24), and the date field ignores its 0. The view's table has an
    ''' sx_zd column with the field names, which the row filter in the auto-value test relies on.
    ''' </summary>
    Private Shared ReadOnly oView As DataView = DataBase.z_CreaWj1bView(New String(,) {{"标题", "WJ1_C01", "40"}, {"用户名称", "WJ1_C99", "24"}, {"日期", "WJ1_T03", "0"}})

    ' ---------- DataBase 行与 DDL ----------
    <Fact> Public Sub InsertFdValExpe_WritesTrimmedQuotedValuesAndLeavesOutExcludedAndTmpColumns()
        ' uniquekey is left out through the exclusion list. Tmp_x and y_tmp are left out by name,
        ' one starting with Tmp_ and one ending with _tmp, so case does not matter for that check.
        Dim oTable As DataTable = Tb("cName:S", "nNum:I", "dDate:T", "lFlag:B", "uniquekey:S", "Tmp_x:S", "y_tmp:S")
        ' Leading and trailing spaces plus an apostrophe check trimming and quote doubling: "
        ' O'Brien " must come out as 'O''Brien'.
        Dim oRow As DataRow = oTable.Rows.Add(" O'Brien ", 5, New DateTime(2024, 5, 1, 10, 11, 12), True, "k", "t", "t")
        ' The date is written as yyyy-MM-dd HH:mm:ss in quotes, True as 1 and the integer
        ' unquoted. The exclusion list is wrapped in commas so a lookup matches whole names only.
        Assert.Equal("(cName, nNum, dDate, lFlag) Values ('O''Brien', 5, '2024-05-01 10:11:12', 1)", DataBase.InsertFdValExpe(oRow, ",uniquekey,"))
        ' Only the Boolean changes, so the second string differs from the first only in the last
        ' value, 0.
        oRow("lFlag") = False
        Assert.Equal("(cName, nNum, dDate, lFlag) Values ('O''Brien', 5, '2024-05-01 10:11:12', 0)", DataBase.InsertFdValExpe(oRow, ",uniquekey,"))
        ' A row whose only column is a temp column gives "" instead of an empty "() Values ()"
        ' clause.
        Assert.Equal("", DataBase.InsertFdValExpe(Tb("Tmp_a:S").Rows.Add("x"), ""))
    End Sub

    ' 空值按列的类型写默认值（文本 ''、日期 '1900-01-01'、逻辑与数值 0），见 InsertFdValues 各分支
    <Fact> Public Sub InsertFdValExpe_WritesTypeDefaultsForNullValues()
        Dim oTable As DataTable = Tb("cName:S", "dDate:T", "lFlag:B", "nNum:I")
        ' Output follows column order (cName, dDate, lFlag, nNum), not grouped by type.
        Assert.Equal("(cName, dDate, lFlag, nNum) Values ('', '1900-01-01', 0, 0)", DataBase.InsertFdValExpe(oTable.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value), ""))
    End Sub

    ''' <summary>
    ''' Only columns whose current value differs from the original value appear in the Set list.
    ''' </summary>
    <Fact> Public Sub UpdateFdValExpe_WritesOnlyChangedColumns()
        Dim oTable As DataTable = Tb("cName:S", "nNum:I", "dDate:T", "lFlag:B", "uniquekey:S", "Tmp_x:S")
        Dim oRow As DataRow = oTable.Rows.Add("a", 5, New DateTime(2024, 5, 1), True, "k", "t")
        ' AcceptChanges makes the added values the original ones, so the row counts as unchanged
        ' and the first assert expects "".
        oTable.AcceptChanges()
        Assert.Equal("", DataBase.UpdateFdValExpe(oRow, ",uniquekey,"))
        ' Three changes at once: the trailing space is trimmed, the full time is written, and
        ' False becomes 0.
        oRow("cName") = "O'Neil " : oRow("dDate") = New DateTime(2024, 6, 2, 3, 4, 5) : oRow("lFlag") = False
        ' Both columns change but must not appear: uniquekey is in the list and Tmp_x is a temp
        ' column.
        oRow("uniquekey") = "k2" : oRow("Tmp_x") = "t2"
        Assert.Equal("cName='O''Neil', dDate='2024-06-02 03:04:05', lFlag=0", DataBase.UpdateFdValExpe(oRow, ",uniquekey,"))
        oRow("nNum") = 7
        ' nNum is now changed too, but cName and dDate join the exclusion list. Only nNum and
        ' lFlag remain, in table order, because nNum precedes lFlag.
        Assert.Equal("nNum=7, lFlag=0", DataBase.UpdateFdValExpe(oRow, ",cName,dDate,uniquekey,"))
        ' A Nothing row yields "" rather than throwing.
        Assert.Equal("", DataBase.UpdateFdValExpe(Nothing, ""))
    End Sub

    <Fact> Public Sub Wj1CreateStr_AddsViewFieldsWithTheirSqlTypes()
        Assert.Equal({"WJ1_C01 nVarChar(20)", "WJ1_I01 Integer", "WJ1_I02 Numeric(18,2)", "WJ1_T01 DateTime"},
                     {DataBase.Wj1FNameType("WJ1_C01", 20), DataBase.Wj1FNameType("WJ1_I01", 0), DataBase.Wj1FNameType("WJ1_I02", 2), DataBase.Wj1FNameType("WJ1_T01", 0)})
        ' The code "002" names the table Wj1_002. Fixed columns (bmc first, rqsj, filenames last)
        ' come before the view's fields, which keep view order, and the statement closes with the
        ' primary key on rqsj.
        Dim cSql As String = DataBase.Wj1CreateStr(oView.Table, "002")
        Assert.StartsWith("CREATE TABLE Wj1_002 (bmc nVarChar(3) NOT NULL DEFAULT '', ", cSql)
        Assert.EndsWith("filenames nText NOT NULL DEFAULT '', WJ1_C01 nVarChar(40), WJ1_C99 nVarChar(24), WJ1_T03 DateTime, PRIMARY KEY (rqsj))", cSql)
        Assert.Contains("rqsj nVarChar(18) NOT NULL DEFAULT ''", cSql)
    End Sub

    ''' <summary>
    ''' Wj1Title joins non-blank text fields with ", ", skipping rqsj, and stops after four.
    ''' </summary>
    <Fact> Public Sub Wj1Title_JoinsUpToFourTextFieldsAndCutsOver84Bytes()
        Dim oTable As DataTable = Tb("WJ1_C01:S", "rqsj:S", "WJ1_C02:S", "WJ1_C03:S", "WJ1_C04:S", "WJ1_C05:S", "WJ1_C06:S")
        ' C02 holds only a space and counts as empty, so A, C, D and E fill the four slots. A
        ' fifth non-empty field, F, adds the ", ..." marker.
        Assert.Equal("A, C, D, E, ...", DataBase.Wj1Title(oTable.Rows.Add("A", "k", " ", "C", "D", "E", "F")))
        ' C06 is empty here, so nothing beyond the four fields remains and no marker is added.
        Assert.Equal("A, C, D, E", DataBase.Wj1Title(oTable.Rows.Add("A", "k2", "", "C", "D", "E", "")))
        Dim cLong As String = New String("x"c, 50)
        ' 50 x's plus ", " make 52 bytes, and 29 y's reach 81. The rest is cut and "... "
        ' appended, giving 84 bytes before the trailing space.
        Assert.Equal(cLong & ", " & New String("y"c, 29) & "... ", DataBase.Wj1Title(oTable.Rows.Add(cLong, "k3", New String("y"c, 50), "", "", "", "")))
        ' 按 Encoding.Default 的字节数截取（Mono 上为 UTF-8，一个汉字 3 字节），不截断汉字
        Dim nChars As Integer = 81 \ Text.Encoding.Default.GetByteCount("中")
        Assert.Equal(New String("中"c, nChars) & "... ", DataBase.Wj1Title(oTable.Rows.Add(New String("中"c, 50), "k4", "", "", "", "", "")))
    End Sub

    ' ---------- DatumDea_ 语句生成 ----------
    <Fact> Public Sub GetWj1SqlComm_00_PagesMdfWithTopThenNotInAndSdfWithOffset()
        ' Rows 1 to 10 need only Top (10). An empty sort string falls back to rqsj DESC.
        Assert.Equal("Select Top (10) * From wj1_002 Where 1=1 ORDER BY rqsj DESC",
                     DatumDea_.GetWj1SqlComm_00(SjkTYpe.mdf, "wj1_002", "*", "1=1", "", 1, 10))
        ' For rows 11 to 20 the outer Top (10) is the page size, and the inner Top (10) skips the
        ' 10 earlier rows in the same order. "WJ1_C01_ASC" becomes "WJ1_C01 ASC" in both places.
        Assert.Equal("Select Top (10) * From wj1_002 Where (1=1) AND (RQSJ NOT IN (Select Top (10) RQSJ From wj1_002 Where 1=1 ORDER BY WJ1_C01 ASC)) ORDER BY WJ1_C01 ASC",
                     DatumDea_.GetWj1SqlComm_00(SjkTYpe.mdf, "wj1_002", "*", "1=1", "WJ1_C01_ASC", 11, 20))
        ' A table name ending in c uses UniqueKey as the key and sort column instead of RQSJ. The
        ' parentheses keep the OR inside the caller's condition from swallowing the NOT IN. Rows 6
        ' to 10 give Top (5) twice.
        Assert.Equal("Select Top (5) * From wj1_002c Where (a=1 OR b=2) AND (UniqueKey NOT IN (Select Top (5) UniqueKey From wj1_002c Where a=1 OR b=2 ORDER BY uniquekey DESC)) ORDER BY uniquekey DESC",
                     DatumDea_.GetWj1SqlComm_00(SjkTYpe.mdf, "wj1_002c", "*", "a=1 OR b=2", "", 6, 10))
        ' The sdf form uses OFFSET start-1 = 2 and FETCH end-start+1 = 2, and passes the field
        ' list through unchanged.
        Assert.Equal("Select rqsj, WJ1_C01 From wj1_002 Where 1=1 ORDER BY rqsj ASC OFFSET 2 ROWS FETCH NEXT 2 ROWS ONLY",
                     DatumDea_.GetWj1SqlComm_00(SjkTYpe.sdf, "wj1_002", "rqsj, WJ1_C01", "1=1", "rqsj_ASC", 3, 4))
    End Sub

    <Fact> Public Sub GetSqlComm_Sort_KeepsOnlyASelectedFieldElseSortsByKeyDescending()
        ' The field is matched against the selected list without regard to case and kept as
        ' written in the sort string. Only the direction is upper-cased.
        Assert.Equal("wj1_c01 ASC", DatumDea_.GetSqlComm_Sort("wj1_002", "rqsj, WJ1_C01", "wj1_c01_asc"))
        ' The _DES suffix becomes DESC.
        Assert.Equal("WJ1_C01 DESC", DatumDea_.GetSqlComm_Sort("wj1_002", "rqsj, WJ1_C01", "WJ1_C01_DES"))
        ' WJ1_C02 is not selected, so the sort falls back to the key column descending.
        Assert.Equal("rqsj DESC", DatumDea_.GetSqlComm_Sort("wj1_002", "rqsj, WJ1_C01", "WJ1_C02_ASC"))
        ' The selected list holds WJ1_C011. Matching is by whole name, so WJ1_C01 is not found
        ' there.
        Assert.Equal("rqsj DESC", DatumDea_.GetSqlComm_Sort("wj1_002", "rqsj, WJ1_C011", "WJ1_C01_ASC"))
    End Sub

    <Fact> Public Sub GetWj1SqlComm_1_BuildsTextNumberAndDateConditions()
        ' F fixes the view and the code "002". The fourth argument is the negation flag "True" for
        ' text and the lower bound for Between.
        Dim F = Function(cZd As String, nGx As Integer, c1 As String, c2 As String) DatumDea_.GetWj1SqlComm_1(oView, "002", cZd, nGx, c1, c2)
        ' Relation 0 on a text field gives a contains-Like. Each of %, _, $ and [ gains a $, so
        ' 5%_a$[ becomes 5$%$_a$$$[.
        Assert.Equal("(WJ1_C01 Like '%5$%$_a$$$[%'" & cEsc & ")", F("WJ1_C01", 0, "5%_a$[", ""))
        Assert.Equal("(WJ1_C01 NOT Like '%ab%'" & cEsc & ")", F("WJ1_C01", 0, "ab", "True"))
        ' Relation 121 on rqsj gives an exact = or <>. An empty value with negation gives <>''.
        ' The rqsj_p field uses equality even under relation 0.
        Assert.Equal({"(rqsj='k1')", "(rqsj<>'k1')", "(WJ1_C01<>'')", "(rqsj_p='k0')"},
                     {F("rqsj", 121, "k1", ""), F("rqsj", 121, "k1", "True"), F("WJ1_C01", 0, "", "True"), F("rqsj_p", 0, "k0", "")})
        ' 含单引号的值不进入语句；字段名只能是字母、数字、下划线
        Assert.Equal("(WJ1_C01='')", F("WJ1_C01", 0, "x' OR 'a'='a", ""))
        ' A field name containing anything but letters, digits and underscores makes the whole
        ' condition "".
        Assert.Equal("", F("WJ1_C01='' OR 1", 0, "x", ""))
        ' 数值：JsgxArr2 的关系，末项为 Between（两值按大小排）；wjdj 取 Wjdj 枚举名的序号
        Assert.Equal({"(WJ1_I01<>5)", "(WJ1_I01 Between 3 and 9)", "(wjdj>=2)", "(wjdj Between 1 and 3)"},
                     {F("WJ1_I01", 3, "5", ""), F("WJ1_I01", 6, "9", "3"), F("wjdj", 0, "中级", ""), F("wjdj", 6, "高级", "初级")})
        ' 日期：只有日期时按天比较，带时间时直接比较
        Dim cDay As String = "CAST(CONVERT(nvarchar(10), WJ1_T03, 102) AS DateTime)"
        ' Relation 2 with a date-only value compares the truncated column with =.
        Assert.Equal("(" & cDay & "='2024-05-01')", F("WJ1_T03", 2, "2024-05-01", ""))
        ' The value carries a time, so the column is compared untruncated with < under relation 5.
        Assert.Equal("(WJ1_T03<'2024-05-01 10:00:00')", F("WJ1_T03", 5, "2024-05-01 10:00:00", ""))
        ' The bounds arrive as upper then lower and are written lower first.
        Assert.Equal("(" & cDay & " Between '2024-05-01' and '2024-06-01')", F("WJ1_T03", 6, "2024-06-01", "2024-05-01"))
        ' The times are written as given, with no seconds added and no truncation of wj1mtime.
        Assert.Equal("(wj1mtime Between '2024-05-01 08:00' and '2024-05-01 09:00')", F("wj1mtime", 6, "2024-05-01 09:00", "2024-05-01 08:00"))
    End Sub

    <Fact> Public Sub GetWj1SqlComm_1_SideBarSearchesTextFieldsSummaryAndContent()
        ' The search text ti% becomes ti$% inside the pattern.
        Dim cLike As String = " Like '%ti$%%'" & cEsc
        ' Relation 1 concatenates the view's text fields with + and skips WJ1_T03, then ORs the
        ' summary column wjzy.
        Assert.Equal("(WJ1_C01+WJ1_C99" & cLike & " OR wjzy" & cLike & ")", DatumDea_.GetWj1SqlComm_1(oView, "002", "", 1, "ti%", ""))
        ' Relation 0 adds file names and a subquery over wj1_002c. The subquery maps content rows
        ' back through rqsj_1c AS rqsj.
        Assert.Equal("(WJ1_C01+WJ1_C99" & cLike & " OR wjzy" & cLike & " OR (filenames" & cLike & " OR rqsj IN (SELECT Distinct rqsj_1c AS rqsj FROM wj1_002c WHERE wbnr_1c" & cLike & ")))",
                     DatumDea_.GetWj1SqlComm_1(oView, "002", "", 0, "ti%", ""))
        ' 取反：NOT 且以 AND 相连，内容子查询本身不取反
        Assert.Equal("(WJ1_C01+WJ1_C99 NOT Like '%x%'" & cEsc & " AND (filenames NOT Like '%x%'" & cEsc & " AND rqsj NOT IN (SELECT Distinct rqsj_1c AS rqsj FROM wj1_002c WHERE wbnr_1c Like '%x%'" & cEsc & ")))",
                     DatumDea_.GetWj1SqlComm_1(oView, "002", "", 2, "x", "True"))
        ' Without a view, relation 11 still searches the summary alone.
        Assert.Equal("(wjzy Like '%x%'" & cEsc & ")", DatumDea_.GetWj1SqlComm_1(Nothing, "002", "", 11, "x", ""))
        ' Relation 3 without a view yields (1=2), a condition no row meets.
        Assert.Equal("(1=2)", DatumDea_.GetWj1SqlComm_1(Nothing, "002", "", 3, "x", ""))
    End Sub

    <Fact> Public Sub GetWj1SqlComm_2_LimitsToFolderAndExcludesRange()
        ' With no folder and no exclusions, only rows whose wjfl is 'zzzzzz' are left out.
        Assert.Equal("wjfl<>'zzzzzz'", DatumDea_.GetWj1SqlComm_2("", ""))
        ' The exclusion list is split on commas and empty entries are dropped, so "01,,0_2" gives
        ' two terms with _ escaped. Prefixing a comma to wjfl lets '%,01%' match a code starting
        ' with 01.
        Assert.Equal("wjfl<>'zzzzzz' AND ','+wjfl Not Like '%,01%'" & cEsc & " AND ','+wjfl Not Like '%,0$_2%'" & cEsc,
                     DatumDea_.GetWj1SqlComm_2("", "01,,0_2"))
        ' 当前文件夹：只排除其下的范围
        Assert.Equal("','+a.wjfl Like '%,01%'" & cEsc & " AND ','+a.wjfl Not Like '%,0102%'" & cEsc,
                     DatumDea_.GetWj1SqlComm_2("01", "0102,02", "a."))
    End Sub

    <Fact> Public Sub SqlCommVfpToMdf_TurnsQuestionMarkIntoNamedParameter()
        Dim cPara As String = ""
        ' In a Set assignment "= ?" becomes =@field with the space before ? removed. The parameter
        ' name goes to cPara by reference.
        Assert.Equal("Update wj1_002 Set wjzy=@wjzy Where rqsj='k1'", DatumDea_.SqlCommVfpToMdf("Update wj1_002 Set wjzy= ? Where rqsj='k1'", cPara))
        Assert.Equal("@wjzy", cPara)
        Assert.Equal("Update Wj6 Set ZM=@ZM", DatumDea_.SqlCommVfpToMdf("Update Wj6 Set ZM=?", cPara))
        Assert.Equal("@ZM", cPara)
        ' A ? after Where is left as is.
        Assert.Equal("Select * From Wj6 Where BH=?", DatumDea_.SqlCommVfpToMdf("Select * From Wj6 Where BH=?", cPara))
        ' A space before = stays, and only the gap before ? is removed.
        Assert.Equal("Update wj1_002 Set WJ1_C01 =@WJ1_C01", DatumDea_.SqlCommVfpToMdf("Update wj1_002 Set WJ1_C01 = ?", cPara))
        Assert.Equal("@WJ1_C01", cPara)
    End Sub

    <Fact> Public Sub z_GetBmc_ReadsProjectFromCodePathsAndWj1Statements()
        ' The code is taken from a bare code, from text before ~,~, or from the folder after
        ' Slwl_fj\Ljwj_ with either slash type. A trailing file or subfolder does not matter.
        Assert.Equal({"002", "002", "002", "002", "002"},
                     {DatumDea_.z_GetBmc("002"), DatumDea_.z_GetBmc("002~,~Select * From Wj5"), DatumDea_.z_GetBmc("C:\d\Slwl_fj\Ljwj_002\a.doc"),
                      DatumDea_.z_GetBmc("/tmp/d/Slwl_fj/Ljwj_002/sub/a.doc"), DatumDea_.z_GetBmc("/tmp/d/Slwl_fj/Ljwj_002")})
        ' 引号中的文字（值里的表名、附件路径）不算
        Assert.Equal({"002", "002", "002", "002", "002"},
                     {DatumDea_.z_GetBmc("Update wj1_002 Set WJ1_C01='x From wj1_009 ' Where rqsj='k1'"),
                      DatumDea_.z_GetBmc("Insert Into wj1_002 (rqsj) Values ('k1')"),
                      DatumDea_.z_GetBmc("Delete From wj1_002c Where rqsj_1c='k1'"),
                      DatumDea_.z_GetBmc("select rqsj from WJ1_002 Where filenames Like '%\Slwl_fj\Ljwj_009\%'"),
                      DatumDea_.z_GetBmc("Alter Table wj1_002 Add WJ1_C02 nVarChar(10)")})
        ' A statement on another table without bmc, and an empty string, both give "".
        Assert.Equal({"", ""}, {DatumDea_.z_GetBmc("Select * From Wj5 Where 1=1"), DatumDea_.z_GetBmc("")})
        ' 其他表的语句：取引号中的 bmc 值
        Assert.Equal({"003", "012"}, {DatumDea_.z_GetBmc("Update Wj2 Set flsm='x' Where bmc='003'"),
                                      DatumDea_.z_GetBmc("Insert Into Wj1b (sx_mc, bmc) Values ('a','012')")})
    End Sub

    <Fact> Public Sub ExtractFromSQL_And_z_GetJstjVal_SplitTheirTexts()
        Dim cSql As String = "Update t Set a='x' Where b='O''B'"
        ' Mode 1 returns every quoted literal with its quotes, run together, and keeps the doubled
        ' quote inside 'O''B'.
        Assert.Equal("'x''O''B'", DatumDea_.ExtractFromSQL(cSql, 1))
        ' Mode 2 returns the statement with the literals cut out.
        Assert.Equal("Update t Set a= Where b=", DatumDea_.ExtractFromSQL(cSql, 2))
        ' An unclosed quote gives "" in mode 2, and mode 3 gives "". A statement without literals
        ' comes back unchanged in mode 2.
        Assert.Equal({"", "", "Select 1"}, {DatumDea_.ExtractFromSQL("a='x", 2), DatumDea_.ExtractFromSQL(cSql, 3), DatumDea_.ExtractFromSQL("Select 1", 2)})
        Dim nJstj, nJsgx As Integer, cJszd As String = "", cJsnr1 As String = "", cJsnr2 As String = ""
        ' The five ~,~ parts fill the ByRef outputs in order, numbers parsed as integers, and the
        ' call returns True.
        Assert.True(DatumDea_.z_GetJstjVal("2~,~WJ1_C01~,~121~,~abc~,~True", nJstj, cJszd, nJsgx, cJsnr1, cJsnr2))
        Assert.Equal({"2", "WJ1_C01", "121", "abc", "True"}, {nJstj.ToString, cJszd, nJsgx.ToString, cJsnr1, cJsnr2})
        ' With only four parts, cJsnr2 becomes "" rather than keeping "True" from the previous
        ' call.
        DatumDea_.z_GetJstjVal("1~,~rqsj~,~0~,~k1", nJstj, cJszd, nJsgx, cJsnr1, cJsnr2)
        Assert.Equal({"1", "rqsj", "0", "k1", ""}, {nJstj.ToString, cJszd, nJsgx.ToString, cJsnr1, cJsnr2})
    End Sub

    ' ---------- 权限与状态规则 ----------
    <Fact> Public Sub z_XxkIsFull_Thresholds()
        ' The count string decides the level: below 900 NoFull, 900 to 999 NearFull, 1000 to 2199
        ' IsFull, and 2200 upward OverFull.
        Assert.Equal({XxkIsFull.NoFull, XxkIsFull.NearFull, XxkIsFull.NearFull, XxkIsFull.IsFull, XxkIsFull.IsFull, XxkIsFull.OverFull},
                     {DatumDea_.z_XxkIsFull("899"), DatumDea_.z_XxkIsFull("900"), DatumDea_.z_XxkIsFull("999"),
                      DatumDea_.z_XxkIsFull("1000"), DatumDea_.z_XxkIsFull("2199"), DatumDea_.z_XxkIsFull("2200")})
    End Sub

    <Fact> Public Sub RightsRules_ReadUsersOnlySelfAndWriteByGroup()
        ' User, password and group id joined by ~,~.
        Dim cMm As String = "u~,~p~,~ReadOnly"
        ' A low-right user may read YhCode only in this exact form, which looks up that user's own
        ' row.
        Dim cSelf As String = "Select * From YhCode Where Yhname='u' and AccessMm='p' and IsForbid_i=0"
        ' In order: the own-row form is allowed for 只读. 修改 is refused on YhCode with no Where or
        ' with any other Where. 只读 may read Wj5, 完全 may read YhCode, and 无 reads nothing. YhCodeX
        ' is another table and allowed. A tab before Where is still YhCode and refused.
        Assert.Equal({True, False, False, True, True, False, True, False},
                     {DatumDea_.z_AccessOk2(cMm, XmAccessQx.只读, cSelf), DatumDea_.z_AccessOk2(cMm, XmAccessQx.修改, "Select * From YhCode"),
                      DatumDea_.z_AccessOk2(cMm, XmAccessQx.修改, "Select * From YhCode Where 1=1"), DatumDea_.z_AccessOk2(cMm, XmAccessQx.只读, "Select * From Wj5 Where 1=1"),
                      DatumDea_.z_AccessOk2(cMm, XmAccessQx.完全, "Select * From YhCode"), DatumDea_.z_AccessOk2(cMm, XmAccessQx.无, "Select * From Wj5 Where 1=1"),
                      DatumDea_.z_AccessOk2(cMm, XmAccessQx.只读, "Select * From YhCodeX Where 1=1"), DatumDea_.z_AccessOk2(cMm, XmAccessQx.只读, "Select * From YhCode" & vbTab & "Where 1=1")})
        Dim cIns As String = "Insert Into wj1_002 (rqsj) Values ('k')", cUpd As String = "Update wj1_002 Set wjdj=1", cDel As String = "Delete From wj1_002 Where 1=1"
        ' 只读 may not insert. 新建 may insert but not update, and 修改自建 may update. 修改 may delete and
        ' insert but not update Wj5 or drop a project table. 完全 may drop Wj5.
        Assert.Equal({False, True, False, True, True, True, False, True, False},
                     {DatumDea_.z_IsOk2(XmAccessQx.只读, cIns), DatumDea_.z_IsOk2(XmAccessQx.新建, cIns), DatumDea_.z_IsOk2(XmAccessQx.新建, cUpd),
                      DatumDea_.z_IsOk2(XmAccessQx.修改自建, cUpd), DatumDea_.z_IsOk2(XmAccessQx.修改, cDel), DatumDea_.z_IsOk2(XmAccessQx.修改, cIns),
                      DatumDea_.z_IsOk2(XmAccessQx.修改, "Update Wj5 Set BXM='x'"), DatumDea_.z_IsOk2(XmAccessQx.完全, "Drop Table Wj5"),
                      DatumDea_.z_IsOk2(XmAccessQx.修改, "Drop Table wj1_002")})
        ' 修改自建：限于本人的只有 wj1_xxx 的 Update/Delete
        Assert.Equal({True, True, True, False, False, False},
                     {DatumDea_.z_IsWj1Change(XmAccessQx.修改自建, cUpd), DatumDea_.z_IsWj1Change(XmAccessQx.修改自建, cDel), DatumDea_.z_IsWj1Change(XmAccessQx.修改自建, "Delete From wj1_002"),
                      DatumDea_.z_IsWj1Change(XmAccessQx.修改自建, "Update wj1_002c Set wbnr_1c=''"), DatumDea_.z_IsWj1Change(XmAccessQx.修改自建, cIns),
                      DatumDea_.z_IsWj1Change(XmAccessQx.修改, cUpd)})
    End Sub

    <Fact> Public Sub GroupIds_MapToBaseAndProjectRights()
        ' Each id maps to the level at the same index in aXxk. Nothing gives 无, two different ids
        ' give 完全, and an unknown id like G123 gives 自定义.
        Dim aId() As String = {Nothing, "ReadOnly", "_0123456782", "ModifyMyData", "_0123456784", "Unlimited", "_0123456789", "G123"}
        Dim aXxk() As XxkAccessQx = {XxkAccessQx.无, XxkAccessQx.只读, XxkAccessQx.新建, XxkAccessQx.修改自建, XxkAccessQx.修改, XxkAccessQx.完全, XxkAccessQx.完全, XxkAccessQx.自定义}
        ' 自定义 has no fixed project right and maps to -1, which is not an enum member. The
        ' custom-group route test reads that right from YhzFwqx instead.
        Dim aXm() As XmAccessQx = {XmAccessQx.无, XmAccessQx.只读, XmAccessQx.新建, XmAccessQx.修改自建, XmAccessQx.修改, XmAccessQx.完全, XmAccessQx.完全, CType(-1, XmAccessQx)}
        Assert.Equal(aXxk, Array.ConvertAll(aId, Function(c) DatumDea_.z_GroupIdToXxkQx(c)))
        Assert.Equal(aXm, Array.ConvertAll(aXxk, Function(e) DatumDea_.z_XxkqxToXmQx(e)))
    End Sub

    ' GetDataSet 以此命名各表：语句以表名结尾时也应取到表名
    <Fact> Public Sub z_GetTbName_TakesTableNameOfSelect()
        ' The name after From is taken past a double space and also when the statement ends at it.
        ' A non-Select statement or Nothing gives "".
        Assert.Equal({"Wj5", "wj1_002", "Wj6", "", ""},
                     {DatumDea_.z_GetTbName("Select * From Wj5 Where 1=1"), DatumDea_.z_GetTbName("select rqsj from  wj1_002 Where rqsj='k'"),
                      DatumDea_.z_GetTbName("Select * From Wj6"), DatumDea_.z_GetTbName("Update Wj5 Set BXM='x' "), DatumDea_.z_GetTbName(Nothing)})
    End Sub

    ' 没有表时不动；否则各行的 WJ1_Cbxm 为项目名
    <Fact> Public Sub z_AddWJ1_Cbxm_FillsProjectNameAndSkipsMissingTable()
        ' A Nothing table is left alone without throwing.
        DatumDea_.z_AddWJ1_Cbxm(Nothing, "p")
        Dim oTable As DataTable = Tb("rqsj:S")
        oTable.Rows.Add("k1")
        ' The table has no WJ1_Cbxm column beforehand, so the call adds it and fills every row.
        DatumDea_.z_AddWJ1_Cbxm(oTable, "p")
        Assert.Equal("p", oTable.Rows(0)("WJ1_Cbxm"))
    End Sub

    <Fact> Public Sub GetWj2_flfw_RemovesFoldersInRangeWithTheirSubfolders()
        Dim oWj2 As DataTable = Tb("wjfl:S")
        For Each c As String In {"01", "0101", "02", "1001", "0_1"}
            oWj2.Rows.Add(c)
        Next
        ' 01 removes 01 and its subfolder 0101, but not 1001, because matching is by leading code.
        ' The empty entry removes nothing and the row order of the rest is kept.
        DatumDea_.GetWj2_flfw(oWj2, "01,,0_1")
        Assert.Equal({"02", "1001"}, oWj2.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("wjfl"))).ToArray)
    End Sub

    <Fact> Public Sub z_hasOutputQx_MatchesAnyListedPath()
        ' Entries are separated by semicolons, and spaces around them are trimmed.
        Dim cQx As String = "\Data\2010库; C:\Out ;"
        ' The first entry matches a data path in another case and on another drive, so matching
        ' ignores case and is not tied to the path start. A Nothing list allows, and a list of
        ' blanks allows nothing.
        Assert.Equal({True, True, True, False, False},
                     {DatumDea_.z_hasOutputQx("D:\data\2010库\a.sdf", cQx), DatumDea_.z_hasOutputQx("C:\Out\b.sdf", cQx), DatumDea_.z_hasOutputQx("x", Nothing),
                      DatumDea_.z_hasOutputQx("D:\Other\a.sdf", cQx), DatumDea_.z_hasOutputQx("D:\a.sdf", " ; ")})
    End Sub

    <Fact> Public Sub z_RqsjEncry_HidesTimeButKeepsRightsCode()
        ' The second argument is a rights code stored in the result.
        Dim cEnc As String = DatumDea_.z_RqsjEncry("20080808090807032", 3)
        ' The first five characters stay readable, and the rest is hidden, as the next assert
        ' checks.
        Assert.StartsWith("20080", cEnc)
        Assert.DoesNotContain("808090807032", cEnc)
        Assert.NotEqual(cEnc, DatumDea_.z_RqsjEncry("20080808090807033", 3))
        ' The code is read back as 3, and as 2 even for the short input "abc". An unencrypted key
        ' and Nothing give 0.
        Assert.Equal({3, 2, 0, 0}, {DatumDea_.z_GetWjnrQx(cEnc), DatumDea_.z_GetWjnrQx(DatumDea_.z_RqsjEncry("abc", 2)),
                                    DatumDea_.z_GetWjnrQx("20080808090807032"), DatumDea_.z_GetWjnrQx(Nothing)})
    End Sub

    ' ---------- ID、排序串、自动值字段、枚举名 ----------
    <Fact> Public Sub UniqueStr_IsAtMost18CharsAndNewEachCall()
        Dim aKey As New HashSet(Of String)
        For i As Integer = 1 To 300
            ' 300 calls must each give 12 to 18 characters. HashSet.Add returns False on a repeat,
            ' and the message shows the repeated key.
            Dim cKey As String = modUniqueId.UniqueStr()
            Assert.InRange(cKey.Length, 12, 18)
            Assert.True(aKey.Add(cKey), cKey)
        Next
    End Sub

    <Fact> Public Sub SortStrings_ConvertBetweenBpxzdGridAndViewSort()
        ' The suffix is matched without regard to case: _asc gives Ascending, and _DES gives
        ' Descending.
        Dim s As modSortField.struGridSort = modSortField.BpxzdToSort("WJ1_C01_asc")
        Assert.Equal({"WJ1_C01", "Ascending"}, {s.cColName, s.nSortDirection.ToString})
        s = modSortField.BpxzdToSort("rqsj_DES")
        Assert.Equal({"rqsj", "Descending"}, {s.cColName, s.nSortDirection.ToString})
        ' With no column name, the direction stays Descending even for an _ASC suffix.
        s = modSortField.BpxzdToSort("_ASC")
        Assert.Equal({"", "Descending"}, {s.cColName, s.nSortDirection.ToString})
        Assert.Equal("", modSortField.BpxzdToSort(Nothing).cColName)
        ' SortOrder.None is written as _DES.
        Assert.Equal({"rqsj_ASC", "rqsj_DES", "rqsj_DES"},
                     {modSortField.SortToBpxzd("rqsj", Windows.Forms.SortOrder.Ascending), modSortField.SortToBpxzd("rqsj", Windows.Forms.SortOrder.Descending), modSortField.SortToBpxzd("rqsj", Windows.Forms.SortOrder.None)})
        ' Brackets are stripped, a missing direction reads as ascending, and a blank sort gives
        ' "".
        Assert.Equal({"rqsj_DES", "rqsj_ASC", "rqsj_ASC", "rqsj_ASC", ""},
                     {modSortField.DvSortToBpxzd("[rqsj] DESC"), modSortField.DvSortToBpxzd("[rqsj] ASC"), modSortField.DvSortToBpxzd("[rqsj]"),
                      modSortField.DvSortToBpxzd("rqsj"), modSortField.DvSortToBpxzd(" ")})
    End Sub

    <Fact> Public Sub AutoValueFields_AreKnownByFieldNameAndFoundInView()
        ' Names are trimmed and matched without regard to case. WJ1_C01 and WJ1_T03 are ordinary
        ' fields and give noAuto.
        Dim aZd() As String = {"WJ1_C99", " wj1_c98 ", "WJ1_Czcm", "WJ1_I01", "WJ1_I99", "WJ1_I98", "WJ1_T01", "wj1_t02", "WJ1_TAD", "WJ1_Tzc", "WJ1_C01", "WJ1_T03"}
        Dim aVal() As modSxAutoValue.enuAutoValueSx = {modSxAutoValue.enuAutoValueSx.yhmc, modSxAutoValue.enuAutoValueSx.RecnoId, modSxAutoValue.enuAutoValueSx.SoftZchm,
            modSxAutoValue.enuAutoValueSx.wjcc, modSxAutoValue.enuAutoValueSx.zdbh, modSxAutoValue.enuAutoValueSx.czcs, modSxAutoValue.enuAutoValueSx.scrq,
            modSxAutoValue.enuAutoValueSx.xgrq, modSxAutoValue.enuAutoValueSx.addtime, modSxAutoValue.enuAutoValueSx.SoftZcTime,
            modSxAutoValue.enuAutoValueSx.noAuto, modSxAutoValue.enuAutoValueSx.noAuto}
        Assert.Equal(aVal, Array.ConvertAll(aZd, Function(c) modSxAutoValue.GetEnuValue("名称", c)))
        ' 有视图时只给视图表中有的字段（不看视图的行过滤）
        Dim oFilt As New DataView(oView.Table, "sx_zd<>'WJ1_C99'", "", DataViewRowState.CurrentRows)
        ' Without a view, xgrq gives its fixed field WJ1_T02. zdbh gives "" because its field
        ' WJ1_I99 is not in the view's table, and noAuto gives "".
        Assert.Equal({"WJ1_T02", "WJ1_C99", "", ""},
                     {modSxAutoValue.AutoValSxZd(modSxAutoValue.enuAutoValueSx.xgrq, Nothing), modSxAutoValue.AutoValSxZd(modSxAutoValue.enuAutoValueSx.yhmc, oFilt),
                      modSxAutoValue.AutoValSxZd(modSxAutoValue.enuAutoValueSx.zdbh, oView), modSxAutoValue.AutoValSxZd(modSxAutoValue.enuAutoValueSx.noAuto, Nothing)})
    End Sub

    <Fact> Public Sub UpdaSqlCommand_SetsUserSizeAndModifyTime()
        Dim oTable As DataTable = Tb("WJ1_C99:S", "WJ1_I01:I", "WJ1_T02:T", "filenames:S")
        ' filenames holds one line per file as name~,~size~,~time, so the sizes add up to 2048 +
        ' 100 = 2148.
        Dim oRow As DataRow = oTable.Rows.Add("old", 0, New DateTime(2000, 1, 1), "a.doc~,~2048~,~2024-05-01" & vbCrLf & "b.doc~,~100~,~2024-05-01" & vbCrLf)
        ' The user name's apostrophe is doubled in the SQL but stored unchanged in the row, as the
        ' asserts after this line check.
        Dim cSet As String = modSxAutoValue.UpdaSqlCommand(oRow, "O'Neil")
        Assert.StartsWith("WJ1_C99='O''Neil', WJ1_I01=2148, WJ1_T02='", cSet)
        ' Every assignment ends with ", ", the last one included, so callers append to or trim it.
        Assert.EndsWith("', ", cSet)
        Assert.Equal({"O'Neil", "2148"}, {oRow("WJ1_C99"), oRow("WJ1_I01").ToString})
        Assert.True(CDate(oRow("WJ1_T02")) > New DateTime(2020, 1, 1))
        ' 同值不再写；没有这些列时为 ""
        Assert.StartsWith("WJ1_T02='", modSxAutoValue.UpdaSqlCommand(oRow, "O'Neil"))
        ' A row with none of these columns gives "".
        Assert.Equal("", modSxAutoValue.UpdaSqlCommand(Tb("WJ1_C01:S").Rows.Add("x"), "u"))
        ' GetLjwjSize takes the second ~,~ part as the byte count.
        Assert.Equal(1200, modSxAutoValue.GetLjwjSize("a.doc~,~1200~,~t1"))
        ' Bytes are divided by 1000. 400 still gives 1, while 0 and negatives give 0. 1500 and
        ' 2500 both give 2, so halves go to the even number.
        Assert.Equal({0, 0, 1, 1, 2, 2, 1024},
                     Array.ConvertAll(New Long() {0, -5, 400, 1499, 1500, 2500, 1024000}, Function(n) modSxAutoValue.z_ByteToKB(n)))
    End Sub

    <Fact> Public Sub EnumNames_ConvertBothWaysWithDefaults()
        ' The name must match exactly: "SDF" is not "sdf" and falls back to the default -9, as
        ' does an unknown name.
        Assert.Equal({11, 1, -9, -9}, {z_GetValue(GetType(XxkAccessQx), "只读", -9), z_GetValue(GetType(SjkTYpe), "sdf", -9),
                                      z_GetValue(GetType(SjkTYpe), "SDF", -9), z_GetValue(GetType(XxkAccessQx), "x", -9)})
        ' 12 is the value of 新建, and 5 is not a member, so the default is returned.
        Assert.Equal({"新建", "none"}, {z_GetName(GetType(XxkAccessQx), 12, "none"), z_GetName(GetType(XxkAccessQx), 5, "none")})
    End Sub
End Class
