' 测试用：在临时文件夹中经 DatumBusin("") 的 .sdf 路线建立信息库、项目 002 及各内置组别的用户
Public Class LocalBase
    ''' <summary>
    ''' Credentials are the name, the password and "1" joined by "~,~"; User builds the same form
    ''' for other names.
    ''' </summary>
    Public Const cAdmin As String = "admin~,~pw~,~1"
    Public ReadOnly oBusin As New DatumBusin.DatumBusin("")
    Public ReadOnly cDir As String
    Public ReadOnly cBase As String

    Shared Sub New()
        ' The shared constructor runs z_GetZchm once before any instance is built.
        Call New claZchm().z_GetZchm(False, InsideVersion.通用信息管理系统)
    End Sub

    ''' <summary>
    ''' Builds the base in a fresh temp folder, adds project 002 to Wj5 with one Wj1b row per column
    ''' of Wj1bView, adds one YhCode user per built-in group, then runs AddNewXm for 002; each step
    ''' must return an empty error string.
    ''' </summary>
    Public Sub New()
        cDir = IO.Path.Combine(IO.Path.GetTempPath(), "evr_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(cDir)
        cBase = cDir & "/xxk.sdf"
        Assert.Equal("", oBusin.DatumDealOper(cAdmin, cBase, "admin~,~pw", DatumOperDetail.CreaModSjk))
        Dim oWj1bView As DataView = Wj1bView()
        oWj1bView.Table.Columns.Add("bmc", GetType(String))
        oWj1bView.Table.Columns.Add("uniquekey", GetType(String))
        Dim aSql As New List(Of String)
        aSql.Add("Insert Into Wj5 (BMC, BXM, BKEY) Values ('002', 'p2', 'k002')")
        For Each oRow As DataRow In oWj1bView.Table.Rows
            oRow("bmc") = "002"
            oRow("uniquekey") = modUniqueId.UniqueStr()
            ' InsertFdValExpe builds the column list and values from the row, so the two columns
            ' added above make bmc and uniquekey part of each insert.
            aSql.Add("Insert Into Wj1b " & DataBase.InsertFdValExpe(oRow, ","))
        Next
        For Each cGroup As String In New String() {"ReadOnly", "CanCreate", "ModifyMyData", "ModifyAllData"}
            ' The group name serves as user name, GroupId and uniquekey, and every password is
            ' "pw", matching what User builds.
            aSql.Add("Insert Into YhCode (YhName, AccessMm, GroupId, yhcan_i, uniquekey) Values ('" & cGroup & "', 'pw', '" & cGroup & "', 1, '" & cGroup & "')")
        Next
        Assert.Equal("", oBusin.DatumOpera2(cAdmin, cBase, aSql.ToArray, DatumOperDetail.ExecuteNonQuery))
        ' AddNewXm runs last, after the Wj5 and Wj1b rows for 002 are in place.
        Assert.Equal("", oBusin.DatumDealOper(cAdmin, cBase, "002", DatumOperDetail.AddNewXm))
    End Sub

    Public Shared Function Wj1bView() As DataView
        ' Each triple gives a caption, a column name and a number passed to z_CreaWj1bView.
        Return DataBase.z_CreaWj1bView(New String(,) {{"标题", "WJ1_C01", "40"}, {"用户名称", "WJ1_C99", "24"}, {"日期", "WJ1_T03", "0"}})
    End Function

    ' 以 cUser 的身份写入一条记录（Wj1NewRow 把用户名写入 WJ1_C99）
    Public Function AddRecord(ByVal cUser As String, ByVal cRqsj As String, ByVal cTitle As String, Optional ByVal cWjfl As String = "") As Object
        Dim oRow As DataRow = DataBase.Wj1NewRow(DataBase.Wj1Table_new(Wj1bView()), cUser)
        oRow("bmc") = "002" : oRow("rqsj") = cRqsj : oRow("WJ1_C01") = cTitle : oRow("wjfl") = cWjfl
        ' A fixed date keeps WJ1_T03 the same in every record.
        oRow("WJ1_T03") = New DateTime(2024, 5, 1, 10, 11, 12)
        ' The insert runs with User(cUser) credentials, matching the name Wj1NewRow put in the
        ' row.
        Return oBusin.DatumDealOper(User(cUser), cBase, "Insert Into wj1_002 " & DataBase.InsertFdValExpe(oRow, ","), DatumOperDetail.ExecuteNonQuery)
    End Function

    Public Shared Function User(ByVal cName As String) As String
        ' "admin" maps to cAdmin; any other name gets password "pw" and "1".
        Return If(cName = "admin", cAdmin, cName & "~,~pw~,~1")
    End Function

    Public Function Scalar(ByVal cSql As String) As Object
        Return oBusin.DatumDealOper(cAdmin, cBase, cSql, DatumOperDetail.ExecuteScalar)
    End Function
End Class
