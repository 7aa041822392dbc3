' 示例：建立信息库、添加项目、写入三条记录，分页列出并计数。
' 用法：mono example.exe <文件夹> [web服务网址]
Module Program
    Sub Main(ByVal args() As String)
        ' Called only for its effect; the returned value is discarded.
        Call New claZchm().z_GetZchm(False, InsideVersion.通用信息管理系统) '未注册
        IO.Directory.CreateDirectory(args(0))
        Dim cBase As String = IO.Path.Combine(IO.Path.GetFullPath(args(0)), "example.sdf")
        ' Any previous example.sdf is removed, because creating a Compact database over an
        ' existing file fails.
        If IO.File.Exists(cBase) Then IO.File.Delete(cBase)
        ' When no web service address is given, an empty string is passed.
        Dim oBusin As New DatumBusin.DatumBusin(If(args.Length > 1, args(1), ""))
        Dim cMima As String = "admin~,~pw~,~1" '用户名~,~访问密码~,~1(.sdf)

        ' The brackets make the returned text visible even when it is empty.
        Console.WriteLine("CreaModSjk: [" & oBusin.DatumDealOper(cMima, cBase, "admin~,~pw", DatumOperDetail.CreaModSjk) & "]")

        '项目 002：Wj5 一行，Wj1b 两个字段
        Dim oWj5 As New DataTable
        For Each cName As String In New String() {"bmc", "bxm", "bkey"}
            oWj5.Columns.Add(cName, GetType(String))
        Next
        ' "002" is the project code (bmc) that every later table name and row uses, for example
        ' wj1_002; bkey gets a fresh unique string.
        Dim oWj5Row As DataRow = oWj5.Rows.Add("002", "示例项目", modUniqueId.UniqueStr())
        Dim oWj1bView As DataView = DataBase.z_CreaWj1bView(New String(,) {{"标题", "WJ1_C01", "40"}, {"用户名称", "WJ1_C99", "24"}})
        oWj1bView.Table.Columns.Add("bmc", GetType(String))
        oWj1bView.Table.Columns.Add("uniquekey", GetType(String))
        Dim aSql As New List(Of String)
        aSql.Add("Insert Into Wj5 " & DataBase.InsertFdValExpe(oWj5Row, ","))
        For Each oRow As DataRow In oWj1bView.Table.Rows
            oRow("bmc") = "002"
            oRow("uniquekey") = modUniqueId.UniqueStr()
            aSql.Add("Insert Into Wj1b " & DataBase.InsertFdValExpe(oRow, ","))
        Next
        ' The Wj5 and Wj1b rows must be written before AddNewXm, because AddNewXm builds wj1_002
        ' from the Wj1b rows whose bmc is 002.
        Console.WriteLine("Wj5, Wj1b: [" & oBusin.DatumOpera2(cMima, cBase, aSql.ToArray, DatumOperDetail.ExecuteNonQuery) & "]")
        Console.WriteLine("AddNewXm: [" & oBusin.DatumDealOper(cMima, cBase, "002", DatumOperDetail.AddNewXm) & "]")

        '三条记录
        Dim oWj1Table As DataTable = DataBase.Wj1Table_new(oWj1bView)
        For i As Integer = 1 To 3
            ' Each new row is created for the user "admin", the same user named in cMima.
            Dim oRow As DataRow = DataBase.Wj1NewRow(oWj1Table, "admin")
            oRow("bmc") = "002"
            oRow("rqsj") = modUniqueId.UniqueStr()
            oRow("WJ1_C01") = "记录" & i.ToString
            Console.WriteLine("Insert: " & oBusin.DatumDealOper(cMima, cBase, "Insert Into wj1_002 " & DataBase.InsertFdValExpe(oRow, ","), DatumOperDetail.ExecuteNonQuery))
        Next

        '每页两条
        Dim cWher As String = DatumDea_.GetWj1SqlComm_2("", "")
        For nPage As Integer = 0 To 1
            ' nStartNu counts from 1. Page 0 asks for records 1 to 2 and page 1 for records 3 to
            ' 4, of which only record 3 exists.
            Dim oPage As DataTable = oBusin.GetWj1Table(cMima, cBase, "wj1_002", "*", cWher, "", nPage * 2 + 1, 2)
            For Each oRow As DataRow In oPage.Rows
                Console.WriteLine("Page " & (nPage + 1).ToString & ": " & DataBase.Wj1Title(oRow))
            Next
        Next
        ' GetHbjsCount takes "table~,~condition" pairs; here the single pair counts the rows of
        ' wj1_002 that meet cWher.
        Console.WriteLine("GetHbjsCount: " & oBusin.GetHbjsCount(cMima, cBase, "wj1_002~,~" & cWher))
    End Sub
End Module
