' DatumBusin("") 的 .sdf 路线：DatumDeal0_s 经 SqlServerCe 替代品
Public Class DataRouteTests
    ''' <summary>
    ''' xUnit builds a new class instance per test, so each test gets its own LocalBase and base
    ''' file.
    ''' </summary>
    Private ReadOnly b As New LocalBase
    ''' <summary>
    ''' The default folder condition, which only leaves out wjfl 'zzzzzz', is used by the paging and
    ''' count calls.
    ''' </summary>
    Private ReadOnly cWher As String = DatumDea_.GetWj1SqlComm_2("", "")

    <Fact> Public Sub CreaModSjk_AddNewXm_BuildBaseOnceWithGroupsAndProjectTables()
        ' Building the base creates the five built-in groups and one Wj6 row.
        Assert.Equal(5, CInt(b.Scalar("Select Count(*) From YhzCode Where GroupName In ('只读','新建','修改自建','修改','完全')")))
        Assert.Equal(1, CInt(b.Scalar("Select Count(*) From Wj6")))
        ' Creating again on a built base returns a non-empty reply.
        Assert.NotEqual("", b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "admin~,~pw", DatumOperDetail.CreaModSjk))
        Assert.Equal("", b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "002", DatumOperDetail.AddNewXm))
        ' The same request from a 修改-group user gets a non-empty reply, unlike the admin's "".
        Assert.NotEqual("", b.oBusin.DatumDealOper(LocalBase.User("ModifyAllData"), b.cBase, "002", DatumOperDetail.AddNewXm))
        ' The content table wj1_002c exists and starts empty.
        Assert.Equal(0, CInt(b.Scalar("Select Count(*) From wj1_002c Where 1=1")))
    End Sub

    <Fact> Public Sub Records_AreWrittenReadPagedAndCounted()
        For i As Integer = 1 To 3
            ' AddRecord returns the affected count, and the last argument is the folder code 01.
            Assert.Equal(1, b.AddRecord("admin", "k" & i.ToString, "title " & i.ToString, "01"))
        Next
        ' The last two arguments work as start row and row count: (1, 2) gives two rows, and (3,
        ' 2) gives only the one row left.
        Dim oPage1 As DataTable = b.oBusin.GetWj1Table(LocalBase.cAdmin, b.cBase, "wj1_002", "*", cWher, "", 1, 2)
        Dim oPage2 As DataTable = b.oBusin.GetWj1Table(LocalBase.cAdmin, b.cBase, "wj1_002", "*", cWher, "", 3, 2)
        Assert.Equal("wj1_002", oPage1.TableName)
        ' With no sort the keys come newest first by rqsj descending: k3, k2, then k1 on the
        ' second page.
        Assert.Equal({"k3", "k2", "k1"}, {oPage1.Rows(0)("rqsj"), oPage1.Rows(1)("rqsj"), oPage2.Rows(0)("rqsj")})
        Assert.Equal(1, oPage2.Rows.Count)
        ' WJ1_T03 comes back typed as DateTime, and WJ1_C99 holds the name of the user who added
        ' the record.
        Assert.IsType(Of DateTime)(oPage1.Rows(0)("WJ1_T03"))
        Assert.Equal("admin", oPage1.Rows(0)("WJ1_C99"))
        ' Ascending order from row 2 with one row gives k2.
        Dim oPage As DataSet = b.oBusin.GetWj1DataSet(LocalBase.cAdmin, b.cBase, "wj1_002", "rqsj, WJ1_C01", cWher, "rqsj_ASC", 2, 1)
        Assert.Equal("k2", oPage.Tables("wj1_002").Rows(0)("rqsj"))

        ' 条件来自 GetWj1SqlComm_1（文本、日期）与 GetWj1SqlComm_2（文件夹）
        Dim oView As DataView = LocalBase.Wj1bView()
        Dim cLike As String = DatumDea_.GetWj1SqlComm_1(oView, "002", "WJ1_C01", 0, "e 2", "")
        Dim cDay As String = DatumDea_.GetWj1SqlComm_1(oView, "002", "WJ1_T03", 2, "2024-05-01", "")
        Dim cSide As String = DatumDea_.GetWj1SqlComm_1(oView, "002", "", 1, "title", "")
        Assert.Equal(1, b.oBusin.GetHbjsCount(LocalBase.cAdmin, b.cBase, "wj1_002~,~" & cLike))
        ' Counts of several table~,~condition pairs add up. The date condition matches all 3
        ' records and the Like matches 1, so the total is 4.
        Assert.Equal(4, b.oBusin.GetHbjsCount(LocalBase.cAdmin, b.cBase, "wj1_002~,~" & cDay & "~,~wj1_002~,~" & cLike))
        Assert.Equal(3, b.oBusin.GetHbjsCount(LocalBase.cAdmin, b.cBase, "wj1_002~,~" & cSide))
        Assert.Equal(3, b.oBusin.GetHbjsCount(LocalBase.cAdmin, b.cBase, "wj1_002~,~" & DatumDea_.GetWj1SqlComm_2("01", "")))
        ' Excluding folder 01 leaves none of the three records.
        Assert.Equal(0, b.oBusin.GetHbjsCount(LocalBase.cAdmin, b.cBase, "wj1_002~,~" & DatumDea_.GetWj1SqlComm_2("", "01,")))
    End Sub

    <Fact> Public Sub Reads_AsTableDataSetAndScalar()
        b.AddRecord("admin", "k1", "one")
        Dim cSql As String = "Select * From wj1_002 Where rqsj='k1'"
        ' The last argument names the returned table.
        Assert.Equal("main", b.oBusin.DatumDealAcce(LocalBase.cAdmin, b.cBase, cSql, "main").TableName)
        Assert.Equal("one", b.oBusin.DatumDealAcce_ds(LocalBase.cAdmin, b.cBase, cSql, "main").Tables("main").Rows(0)("WJ1_C01"))
        ' 语句在项目代号处结束时，也读全表
        Assert.Equal(1, b.oBusin.DatumDealAcce(LocalBase.cAdmin, b.cBase, "Select * From wj1_002", "main").Rows.Count)
        Assert.Equal(1, CInt(b.Scalar("Select Count(*) From wj1_002")))
        ' GetDataSet names each table by the table after From in its statement.
        Dim oDs As DataSet = b.oBusin.GetDataSet(LocalBase.cAdmin, b.cBase, {cSql, "Select * From Wj5 Where 1=1"}, 0)
        Assert.Equal({"wj1_002", "Wj5"}, {oDs.Tables(0).TableName, oDs.Tables(1).TableName})
        Dim oXm As DataSet = b.oBusin.GetXmDataSet(LocalBase.cAdmin, b.cBase, DatumDea_.z_GetNoInBmc_all(), 0)
        ' Passing z_GetNoInBmc_all gives the three view-field rows of 002 in Wj1b, plus the single
        ' Wj5 and Wj6 rows.
        Assert.Equal({3, 1, 1}, {oXm.Tables("Wj1b").Rows.Count, oXm.Tables("Wj5").Rows.Count, oXm.Tables("Wj6").Rows.Count})
        ' Passing '002' leaves none of those Wj1b rows.
        Assert.Equal(0, b.oBusin.GetXmDataSet(LocalBase.cAdmin, b.cBase, "'002'", 0).Tables("Wj1b").Rows.Count)
        ' An unknown user gets Nothing instead of a DataSet.
        Assert.Null(b.oBusin.GetXmDataSet("nobody~,~x~,~1", b.cBase, "", 0))
    End Sub

    <Fact> Public Sub BuiltInGroups_LimitWhatTheirUsersMayDo()
        b.AddRecord("admin", "kA", "by admin")
        Dim cUpd As String = "Update wj1_002 Set WJ1_C01='x' Where rqsj<>''"
        ' 只读：可读不可写，基础数据只能查自己
        Assert.Null(b.AddRecord("ReadOnly", "kR", "r"))
        Assert.NotNull(b.oBusin.DatumDealAcce(LocalBase.User("ReadOnly"), b.cBase, "Select * From wj1_002 Where 1=1", ""))
        Assert.Null(b.oBusin.DatumDealAcce(LocalBase.User("ReadOnly"), b.cBase, "Select * From YhCode Where 1=1", ""))
        Assert.Equal(1, b.oBusin.DatumDealAcce(LocalBase.User("ReadOnly"), b.cBase, "Select * From YhCode Where Yhname='ReadOnly' and AccessMm='pw' and IsForbid_i=0", "").Rows.Count)
        ' Appending OR 1=1 breaks the exact own-row form, so the read is refused.
        Assert.Null(b.oBusin.DatumDealAcce(LocalBase.User("ReadOnly"), b.cBase, "Select * From YhCode Where Yhname='ReadOnly' and AccessMm='pw' and IsForbid_i=0 OR 1=1", ""))
        ' 新建：只能插入
        Assert.Equal(1, b.AddRecord("CanCreate", "kC", "c"))
        ' The 新建 group's update is refused and returns Nothing.
        Assert.Null(b.oBusin.DatumDealOper(LocalBase.User("CanCreate"), b.cBase, cUpd, DatumOperDetail.ExecuteNonQuery))
        ' 修改自建：只改本人的记录
        Assert.Equal(1, b.AddRecord("ModifyMyData", "kM", "m"))
        ' cUpd matches kA, kC and kM, yet only the user's own kM changes.
        Assert.Equal(1, b.oBusin.DatumDealOper(LocalBase.User("ModifyMyData"), b.cBase, cUpd, DatumOperDetail.ExecuteNonQuery))
        ' The Delete names kA and kM, but only kM, the user's own, is removed.
        Assert.Equal(1, b.oBusin.DatumDealOper(LocalBase.User("ModifyMyData"), b.cBase, "Delete From wj1_002 Where rqsj='kA' OR rqsj='kM'", DatumOperDetail.ExecuteNonQuery))
        Assert.Null(b.oBusin.DatumDealOper(LocalBase.User("ModifyMyData"), b.cBase, "Update Wj6 Set BH=2", DatumOperDetail.ExecuteNonQuery))
        ' 修改：改全部记录
        Assert.Equal(2, b.oBusin.DatumDealOper(LocalBase.User("ModifyAllData"), b.cBase, cUpd, DatumOperDetail.ExecuteNonQuery))
        ' GetXxkQx returns the group's level as an integer.
        Assert.Equal(CInt(XxkAccessQx.修改自建), b.oBusin.DatumDealOper(LocalBase.User("ModifyMyData"), b.cBase, "", DatumOperDetail.GetXxkQx))
        ' A wrong password gives 无 for the project right, and GetGroupId gives Nothing.
        Assert.Equal(CInt(XmAccessQx.无), b.oBusin.DatumDealOper("admin~,~bad~,~1", b.cBase, "002", DatumOperDetail.GetXmQx))
        Assert.Null(b.oBusin.DatumDealOper("admin~,~bad~,~1", b.cBase, "", DatumOperDetail.GetGroupId))
    End Sub

    <Fact> Public Sub CustomGroup_TakesProjectRightFromYhzFwqxThenAllProjects()
        ' DatumOpera2 runs the statements in order and returns "" when all succeed.
        Assert.Equal("", b.oBusin.DatumOpera2(LocalBase.cAdmin, b.cBase, {
            "Insert Into YhzCode (GroupName, GroupId) Values ('g', 'G1')",
            "Insert Into YhCode (YhName, AccessMm, GroupId, yhcan_i, uniquekey) Values ('u', 'pw', 'G1', 1, 'u1')",
            "Insert Into YhzFwqx (bmc, GroupId, XmQx_i, uniquekey) Values ('002', 'G1', 1, 'f1')",
            "Insert Into YhzFwqx (bmc, GroupId, XmQx_i, uniquekey) Values ('001', 'G1', 4, 'f2')"}, DatumOperDetail.ExecuteNonQuery))
        Dim cUser As String = LocalBase.User("u")
        Assert.Equal("G1", b.oBusin.DatumDealOper(cUser, b.cBase, "", DatumOperDetail.GetGroupId))
        Assert.Equal(CInt(XxkAccessQx.自定义), b.oBusin.DatumDealOper(cUser, b.cBase, "", DatumOperDetail.GetXxkQx))
        ' 002 has its own YhzFwqx row, so its right 1 applies.
        Assert.Equal(CInt(XmAccessQx.只读), b.oBusin.DatumDealOper(cUser, b.cBase, "002", DatumOperDetail.GetXmQx))
        ' wj1_003 has no row of its own, so the right of the 001 row applies, which the test's
        ' name calls all projects.
        Assert.Equal(CInt(XmAccessQx.修改), b.oBusin.DatumDealOper(cUser, b.cBase, "Update wj1_003 Set wjdj=1 Where 1=1", DatumOperDetail.GetXmQx))
        ' The read-only right on 002 makes AddRecord return Nothing.
        Assert.Null(b.AddRecord("u", "kU", "u"))
        ' 同库复制：目标按目标路径的项目权限（003 修改，002 只读）
        Dim cFj As String = b.cDir & "\Slwl_fj\Ljwj_"
        IO.Directory.CreateDirectory(cFj & "003")
        IO.Directory.CreateDirectory(cFj & "002")
        IO.File.WriteAllText(cFj & "003\a.txt", "a")
        ' The copy is judged by the target path under 002, which is read-only, even though the
        ' source under 003 allows 修改.
        Assert.Null(b.oBusin.DatumDealOper(cUser, b.cBase, cFj & "003\a.txt~,~" & cFj & "002\a.txt", DatumOperDetail.CopyFile))
    End Sub

    <Fact> Public Sub ChangeXxkMm_ChangesOnlyTheCallersPassword()
        ' The new password contains a quote, and one row changes.
        Assert.Equal(1, b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "new'pw", DatumOperDetail.ChangeXxkMm))
        ' cAdmin still carries the old password and no longer logs in.
        Assert.Null(b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "", DatumOperDetail.GetGroupId))
        Assert.Equal("Unlimited", b.oBusin.DatumDealOper("admin~,~new'pw~,~1", b.cBase, "", DatumOperDetail.GetGroupId))
        ' With the old password no row matches, so 0 rows change.
        Assert.Equal(0, b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "x", DatumOperDetail.ChangeXxkMm))
    End Sub

    <Fact> Public Sub DatumOpera2_KeepsNothingWhenOneFails_UnlessIgnoringErrors()
        Dim aSql() As String = {"Insert Into Wj2 (wjfl, bkey) Values ('01', 'b1')", "Insert Into NoTable (x) Values (1)"}
        ' The second statement fails on a missing table. The call returns a message and the
        ' earlier insert is not kept, as the Count check confirms.
        Assert.NotEqual("", b.oBusin.DatumOpera2(LocalBase.cAdmin, b.cBase, aSql, DatumOperDetail.ExecuteNonQuery))
        Assert.Equal(0, CInt(b.Scalar("Select Count(*) From Wj2")))
        ' With Exec_IgnorErr the failing statement is skipped and the first insert is kept.
        Assert.Equal("", b.oBusin.DatumOpera2(LocalBase.cAdmin, b.cBase, aSql, DatumOperDetail.Exec_IgnorErr))
        Assert.Equal(1, CInt(b.Scalar("Select Count(*) From Wj2")))
        ' 只读用户：一条无权限则一条也不执行
        Assert.NotEqual("", b.oBusin.DatumOpera2(LocalBase.User("ReadOnly"), b.cBase, {"Insert Into Wj2 (wjfl, bkey) Values ('02', 'b2')"}, DatumOperDetail.ExecuteNonQuery))
        ' In DatumDealOper a failure under Exec_IgnorErr gives 0 instead of a message.
        Assert.Equal(0, b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "Insert Into NoTable (x) Values (1)", DatumOperDetail.Exec_IgnorErr))
    End Sub

    <Fact> Public Sub DatumOpera3_AndDatumDealPara_BindTheirValues()
        b.AddRecord("admin", "k1", "one")
        ' Each ? is bound to the value at the same index, so the apostrophe is stored without
        ' doubling.
        Assert.Equal("", b.oBusin.DatumOpera3(LocalBase.cAdmin, b.cBase, {"Update wj1_002 Set WJ1_C01=? Where rqsj='k1'"}, {"O'Brien"}, DatumOperDetail.ExecuteNonQuery))
        Assert.Equal("O'Brien", b.Scalar("Select WJ1_C01 From wj1_002 Where rqsj='k1'"))
        ' The single string "30" is bound into the integer column.
        Assert.Equal(1, b.oBusin.DatumDealPara(LocalBase.cAdmin, b.cBase, "Update Wj6 Set AcceKeepDays=?", "30", DatumOperDetail.ExecuteNonQuery))
        Assert.Equal(30, CInt(b.Scalar("Select AcceKeepDays From Wj6")))
        ' A refused parameter call returns -1.
        Assert.Equal(-1, b.oBusin.DatumDealPara(LocalBase.User("ReadOnly"), b.cBase, "Update Wj6 Set AcceKeepDays=?", "1", DatumOperDetail.ExecuteNonQuery))
    End Sub

    <Fact> Public Sub FileDetails_FollowTheProjectRightOfTheSourcePath()
        Dim cFj As String = b.cDir & "\Slwl_fj\Ljwj_002"
        Dim cFile As String = cFj & "\a.txt"
        IO.Directory.CreateDirectory(cFj)
        IO.File.WriteAllText(cFile, "a")
        Dim cRo As String = LocalBase.User("ReadOnly")
        ' Delete, move and copy out of the 002 folder are refused for 只读, judged by the source
        ' path's project.
        Assert.Null(b.oBusin.DatumDealOper(cRo, b.cBase, cFile, DatumOperDetail.DeleteFile))
        Assert.Null(b.oBusin.DatumDealOper(cRo, b.cBase, cFile & "~,~" & cFj & "\m.txt", DatumOperDetail.MoveFile))
        Assert.Null(b.oBusin.DatumDealOper(cRo, b.cBase, cFile & "~,~" & cFj & "\c.txt", DatumOperDetail.CopyFile))
        Assert.Equal("", b.oBusin.DatumDealOper(LocalBase.User("ModifyMyData"), b.cBase, cFile & "~,~" & cFj & "\c.txt", DatumOperDetail.CopyFile))
        ' Creating a folder is refused for 只读 but allowed for the 新建 group.
        Assert.Null(b.oBusin.DatumDealOper(cRo, b.cBase, cFj & "\n", DatumOperDetail.CreateDir))
        Assert.Equal("", b.oBusin.DatumDealOper(LocalBase.User("CanCreate"), b.cBase, cFj & "\n", DatumOperDetail.CreateDir))
        ' The new name after ~,~ is a bare file name in the same folder.
        Assert.Equal("", b.oBusin.DatumDealOper(LocalBase.User("ModifyAllData"), b.cBase, cFj & "\c.txt~,~r.txt", DatumOperDetail.RenameFile))
        ' Only file names come back, so the folder n is not listed, and c.txt now appears as
        ' r.txt.
        Dim aFiles() As String = StrToArr(b.oBusin.DatumDealOper(cRo, b.cBase, cFj, DatumOperDetail.GetDirFiles), False)
        Array.Sort(aFiles)
        Assert.Equal({"a.txt", "r.txt"}, aFiles)
        Assert.Contains("r.txt~,~" & DateToStr_s(IO.File.GetLastWriteTime(cFj & "\r.txt")), b.oBusin.DatumDealOper(cRo, b.cBase, cFj, DatumOperDetail.GetDirFileTimes))
        ' Compressing needs only read access. The zip path comes first, then a wildcard pattern,
        ' and 1 is returned.
        Assert.Equal(1, b.oBusin.DatumDealOper(cRo, b.cBase, b.cDir & "\z.zip~,~" & cFj & "\*.txt", DatumOperDetail.CompressFj))
        Assert.Equal("", b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, cFile, DatumOperDetail.DeleteFile))
        Assert.False(IO.File.Exists(cFile))

        ' DatumFjToFj：源库与目标库各按其用户的权限
        Dim b2 As New LocalBase
        Dim cTarget As String = b2.cDir & "\Slwl_fj\Ljwj_002\r.txt"
        IO.Directory.CreateDirectory(b2.cDir & "\Slwl_fj\Ljwj_002")
        ' Each base checks its own user: the target user is 只读 there, so the copy is refused.
        Assert.Null(b.oBusin.DatumFjToFj(cRo, b.cBase, cFj & "\r.txt", cRo, b2.cBase, cTarget, DatumOperDetail.CopyFile))
        Assert.Equal("", b.oBusin.DatumFjToFj(cRo, b.cBase, cFj & "\r.txt", LocalBase.User("ModifyMyData"), b2.cBase, cTarget, DatumOperDetail.CopyFile))
        Assert.True(IO.File.Exists(cTarget))
    End Sub

    <Fact> Public Sub XxkIsFull_SoftZchmAndServerPara_AnswerForAnUnregisteredBase()
        b.AddRecord("admin", "k1", "one")
        ' One record is far below the first threshold of 900, so the level is NoFull.
        Assert.Equal(CInt(XxkIsFull.NoFull), b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "", DatumOperDetail.XxkIsFull))
        Assert.Equal(claZchm.GetZCHM1(), b.oBusin.DatumDealOper(LocalBase.cAdmin, b.cBase, "", DatumOperDetail.GetSoftZchm))
        ' The base here is unregistered, so IsRegist answers "False".
        Assert.Equal("False", b.oBusin.ServerPara(ServerPara.IsRegist, ""))
        Assert.Equal("True", b.oBusin.ServerPara(ServerPara.IsFileExist, b.cBase))
    End Sub
End Class
