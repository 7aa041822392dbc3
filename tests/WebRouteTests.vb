' DatumBusin(url) 的 Web 服务路线：WebDatumDeal 代理 → stubs/WebService 替身服务器 → DatumDeal

''' <summary>每个测试类一个替身服务器（mono 子进程，127.0.0.1 的空闲端口），其上建好信息库及项目 003</summary>
Public Class WebServerFixture
    Implements IDisposable
    Public Const cAdmin As String = "admin~,~pw~,~1"
    Public ReadOnly cDir, cBase, cUrl, cCreaErr, cXmErr As String
    Public ReadOnly oBusin As DatumBusin.DatumBusin
    ''' <summary>
    ''' The server child process runs inside cDir; Dispose kills it and waits for it before deleting
    ''' that folder.
    ''' </summary>
    Private ReadOnly oServer As Process

    Public Sub New()
        Call New claZchm().z_GetZchm(False, InsideVersion.通用信息管理系统)
        cDir = Path.Combine(Path.GetTempPath(), "evrweb_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(cDir)
        cBase = cDir & "/xxk.sdf"
        ' Binding to port 0 lets the system pick a free port, which is read and then released for
        ' the server to take.
        Dim oPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oPort.Start()
        Dim nPort As Integer = CType(oPort.LocalEndpoint, Net.IPEndPoint).Port
        oPort.Stop()
        ' The server program is found by going four folders up from the test output folder.
        Dim cExe As String = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../stubs/WebService/bin/DatumDealServer.exe")
        ' 服务器的当前文件夹为 cDir，以便查看它没有写注册文件
        oServer = Process.Start(New ProcessStartInfo("mono", """" & cExe & """ 127.0.0.1 " & nPort.ToString) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = cDir})
        ' Reading the first output line blocks until the server reports it is listening, so the
        ' requests below do not race its start-up.
        oServer.StandardOutput.ReadLine() ' "listening …"
        cUrl = "http://127.0.0.1:" & nPort.ToString & "/WebDatumDeal.asmx"
        oBusin = New DatumBusin.DatumBusin(cUrl)
        ' Errors from creating the base and project 003 are kept in fields and checked by
        ' BaseMade_WrittenAndReadAsTableAndDataSet.
        cCreaErr = oBusin.DatumDealOper(cAdmin, cBase, "admin~,~pw", DatumOperDetail.CreaModSjk)
        cXmErr = oBusin.DatumDealOper(cAdmin, cBase, "003", DatumOperDetail.AddNewXm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oServer.Kill()
        ' WaitForExit makes sure the process has ended before its working folder is deleted.
        oServer.WaitForExit()
        Directory.Delete(cDir, True)
    End Sub
End Class

Public Class WebRouteTests
    Implements IClassFixture(Of WebServerFixture)
    Private ReadOnly f As WebServerFixture
    Private ReadOnly b As DatumBusin.DatumBusin

    ''' <summary>
    ''' xUnit passes the single fixture shared by every test in this class, so all of them use the
    ''' same server and base.
    ''' </summary>
    Public Sub New(ByVal f As WebServerFixture)
        Me.f = f
        b = f.oBusin
    End Sub

    <Fact> Public Sub BaseMade_WrittenAndReadAsTableAndDataSet()
        Assert.Equal({"", ""}, {f.cCreaErr, f.cXmErr})
        Assert.True(File.Exists(f.cBase))
        ' ExecuteNonQuery returns the affected row count, 1 here.
        Assert.Equal(1, b.DatumDealOper(WebServerFixture.cAdmin, f.cBase, "Insert Into wj1_003 (bmc, rqsj, wjzy) Values ('003', 'w1', 'one')", DatumOperDetail.ExecuteNonQuery))
        Dim cSql As String = "Select rqsj, wjzy From wj1_003 Where rqsj='w1'"
        ' DatumDealAcce returns a table named by the last argument; DatumDealAcce_ds returns a
        ' DataSet holding a table of that name.
        Dim oTable As DataTable = b.DatumDealAcce(WebServerFixture.cAdmin, f.cBase, cSql, "main")
        Assert.Equal({"main", "one"}, {oTable.TableName, oTable.Rows(0)("wjzy")})
        Assert.Equal("one", b.DatumDealAcce_ds(WebServerFixture.cAdmin, f.cBase, cSql, "main").Tables("main").Rows(0)("wjzy"))
    End Sub

    <Fact> Public Sub GetWj1Table_ListsOnePage()
        Dim aSql() As String = {"1", "2", "3"}.Select(Function(c) "Insert Into wj1_003 (bmc, rqsj, wjfl) Values ('003', 'p" & c & "', 'p')").ToArray
        Assert.Equal("", b.DatumOpera2(WebServerFixture.cAdmin, f.cBase, aSql, DatumOperDetail.ExecuteNonQuery))
        ' Only the three rows inserted above have wjfl "p", and this page is expected to hold p2
        ' then p1.
        Dim oPage As DataTable = b.GetWj1Table(WebServerFixture.cAdmin, f.cBase, "wj1_003", "rqsj, wjfl", DatumDea_.GetWj1SqlComm_2("p", ""), "", 2, 2)
        Assert.Equal({"p2", "p1"}, oPage.Rows.Cast(Of DataRow).Select(Function(r) r("rqsj")).ToArray)
    End Sub

    <Fact> Public Sub ServerPara_AnswersFromServer()
        Assert.NotEmpty(b.ServerPara(Enums.ServerPara.ServerTime, ""))
        ' ServerPara answers with strings, so the existence check comes back as "True".
        Assert.Equal("True", b.ServerPara(Enums.ServerPara.IsFileExist, f.cBase))
    End Sub

    <Fact> Public Sub AsyncCall_CompletedEventCarriesResult()
        ' The proxy is used directly to test the event-based call; the handler completes a
        ' TaskCompletionSource, so the wait below can time out after 30 s instead of hanging.
        Dim oProxy As New DatumDealProxy.WebDatumDeal(f.cUrl)
        Dim oDone As New Threading.Tasks.TaskCompletionSource(Of DatumDealProxy.DatumAccessCompletedEventArgs)
        AddHandler oProxy.DatumAccessCompleted, Sub(s, e) oDone.SetResult(e)
        oProxy.DatumAccessAsync(WebServerFixture.cAdmin, f.cBase, "Select BH From Wj6", "main")
        Assert.True(oDone.Task.Wait(30000))
        ' e.Result carries the table, and a new base's Wj6 row has BH equal to 1.
        Assert.Equal(1, CInt(oDone.Task.Result.Result.Rows(0)("BH")))
    End Sub

    <Fact> Public Sub ServerOper_AcceKeepDays_WritesWj6()
        ' ServerOper returns 1 on success here and -1 when refused, as the next test shows.
        Assert.Equal(1, b.ServerOper(WebServerFixture.cAdmin, f.cBase, {"30"}, ServOper.AcceKeepDays))
        Assert.Equal(30, CInt(b.DatumDealAcce(WebServerFixture.cAdmin, f.cBase, "Select AcceKeepDays From Wj6", "main").Rows(0)(0)))
    End Sub

    <Fact> Public Sub ServerOper_SaveRegFile_IsRefused()
        Assert.Equal(-1, b.ServerOper(WebServerFixture.cAdmin, f.cBase, {"x"}, ServOper.SaveRegFile))
        ' The server's working folder is cDir, so any registration file it wrote would appear
        ' there.
        Assert.Empty(Directory.GetFiles(f.cDir, "*LhRegister.ini"))
        Assert.Equal("False", b.ServerPara(Enums.ServerPara.IsRegist, ""))
    End Sub
End Class
