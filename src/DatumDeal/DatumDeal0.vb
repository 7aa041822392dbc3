Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports dllEvrerel_cj.Enums

Namespace DatumDeal
''' <summary>
''' 本地数据处理：DatumDeal0_m（SqlServer，.mdf）与 DatumDeal0_s（SqlServer Compact，.sdf）共用的逻辑。
''' 两者只在连接类、数据适配器类（类型参数）及日志的 _mdf / _sdf 调用上不同。
''' 读：z_AccessOk2 通过才执行；写：z_IsOk2 通过才执行，修改自建时只能改本人（WJ1_C99）的记录。
''' </summary>
Public Class DatumDeal0(Of TConn As {DbConnection, New}, TAdapter As {DbDataAdapter, New})
    ''' <summary>
    ''' Set once for each closed generic type. It chooses the connection string form, the paging
    ''' dialect, whether a database file is created, and which log calls run.
    ''' </summary>
    Private Shared ReadOnly lSdf As Boolean = GetType(TConn) Is GetType(SqlCeConnection)
    Private Const cNoQx As String = "没有操作权限！"
    Private Const cFgf As String = "~,~"

#Region "连接、命令、权限"
    ' cConnPara_jh: .sdf 为数据库文件路径；.mdf 为 "服务器~,~数据库~,~登录名~,~密码"，登录名为空时用集成安全
    Private Shared Function z_ConnStr(ByVal cConnPara_jh As String) As String
        ' For .sdf only the text before the first ~,~ is used, so "path~,~extra" opens just the
        ' path.
        If lSdf Then Return "Data Source=" & GetFgfLeft(cConnPara_jh, cFgf)
        ' Three empty fields are appended so aPara always has at least four items. For example,
        ' "srv~,~db" gives srv, db, "", "" and falls through to integrated security.
        Dim aPara() As String = Split(cConnPara_jh & "~,~~,~~,~", cFgf)
        Dim oBuilder As New SqlConnectionStringBuilder
        oBuilder.DataSource = aPara(0)
        oBuilder.InitialCatalog = aPara(1)
        If aPara(2) = "" Then
            oBuilder.IntegratedSecurity = True
        Else
            oBuilder.UserID = aPara(2)
            oBuilder.Password = aPara(3)
        End If
        Return oBuilder.ConnectionString
    End Function

    Private Shared Function z_OpenConn(ByVal cConnPara_jh As String) As DbConnection
        ' TConn is created through the New constraint. Each caller in this class opens the
        ' connection inside a Using block and so owns and disposes it.
        Dim oConn As New TConn
        oConn.ConnectionString = z_ConnStr(cConnPara_jh)
        oConn.Open()
        Return oConn
    End Function

    Private Shared Function z_Comm(ByVal oConn As DbConnection, ByVal cSql As String, ByVal ParamArray aPara() As Object) As DbCommand
        ' aPara: 参数名、值，成对
        Dim oComm As DbCommand = oConn.CreateCommand()
        oComm.CommandText = cSql
        ' Steps over name/value pairs, and an odd trailing item is ignored. For example, ("@a", 1,
        ' "@b", 2) adds two parameters, while an empty array adds none.
        For i As Integer = 0 To aPara.Length - 2 Step 2
            z_AddPara(oComm, aPara(i), aPara(i + 1))
        Next
        Return oComm
    End Function

    ' 组别Id：用户不存在或被禁止时为Nothing
    Private Shared Function z_GroupId(ByVal oConn As DbConnection, ByVal cXxkMm As String) As String
        Dim cYhName As String = "", cAccessMm As String = ""
        DatumDea_.z_SplitXxkMm(cXxkMm, cYhName, cAccessMm)
        Dim oValue As Object = z_Comm(oConn, DatumDea_.GetGroupId_CommStr(cYhName, cAccessMm)).ExecuteScalar()
        ' With no matching row ExecuteScalar returns Nothing; DBNull is treated the same way, so
        ' both mean "no group".
        If oValue Is Nothing OrElse oValue Is DBNull.Value Then Return Nothing
        Return oValue.ToString
    End Function

    ' 项目权限：cText 为项目代号、语句或附件路径；取不到项目代号时按全部项目(001)
    Private Shared Function z_XmQx(ByVal oConn As DbConnection, ByVal cXxkMm As String, ByVal cText As String) As XmAccessQx
        Dim cGroupId As String = z_GroupId(oConn, cXxkMm)
        Dim enXxkQx As XxkAccessQx = DatumDea_.z_GroupIdToXxkQx(cGroupId)
        ' Only the 自定义 group level looks up rights per project. Every other level maps directly to
        ' a project right without reading YhzFwqx.
        If enXxkQx <> XxkAccessQx.自定义 Then Return DatumDea_.z_XxkqxToXmQx(enXxkQx)

        Dim cBmc As String = DatumDea_.z_GetBmc(cText)
        ' The project's own row is used first; if there is none, the row for all projects
        ' (DataBase.Bmc.AllXm) is used. With neither row the result is 无.
        For Each cBmc1 As String In New String() {cBmc, DataBase.Bmc.AllXm}
            Dim oValue As Object = z_Comm(oConn, "Select XmQx_i From YhzFwqx Where GroupId=@GroupId and bmc=@bmc", _
                                          "@GroupId", cGroupId, "@bmc", cBmc1).ExecuteScalar()
            If oValue IsNot Nothing AndAlso oValue IsNot DBNull.Value Then Return CType(oValue, XmAccessQx)
        Next
        Return XmAccessQx.无
    End Function

    ' 读命令：无权限时返回Nothing
    Private Shared Function z_ReadComm(ByVal oConn As DbConnection, ByVal cXxkMm As String, ByVal cSql As String) As DbCommand
        ' The right is read on the same open connection, and the check then uses the user string,
        ' that right and the SQL text.
        If Not DatumDea_.z_AccessOk2(cXxkMm, z_XmQx(oConn, cXxkMm, cSql), cSql) Then Return Nothing
        Return z_Comm(oConn, cSql)
    End Function

    ' 写命令：无权限时返回Nothing；cPara 非Nothing时，语句中的"?"换为参数；修改自建时限于本人的记录
    Private Shared Function z_WriteComm(ByVal oConn As DbConnection, ByVal cXxkMm As String, ByVal cSql As String, ByVal cPara As String) As DbCommand
        Dim enXmQx As XmAccessQx = z_XmQx(oConn, cXxkMm, cSql)
        If Not DatumDea_.z_IsOk2(enXmQx, cSql) Then Return Nothing
        ' When lSelf is True the statement is narrowed below to rows owned by the calling user.
        Dim lSelf As Boolean = DatumDea_.z_IsWj1Change(enXmQx, cSql)
        Dim cParaName As String = ""
        ' Must run before the condition is split off, so cWher comes from the converted text; it
        ' also returns the name of the parameter that replaces the "?".
        If cPara IsNot Nothing Then cSql = DatumDea_.SqlCommVfpToMdf(cSql, cParaName)
        If lSelf Then
            Dim cWher As String = DatumDea_.GetWherRight(cSql)
            Dim cSelf As String = modSxAutoValue.Wj1.yhmc & "=@yhmc_self"
            If cWher = "" Then
                cSql = cSql & " Where " & cSelf
            Else
                ' The result of GetWherRight is treated as the tail of cSql. The existing
                ' condition is wrapped in parentheses so an OR inside it cannot bypass the owner
                ' test. For example, "... Where x=1 Or y=2" becomes "... Where (x=1 Or y=2) AND
                ' <yhmc field>=@yhmc_self".
                cSql = cSql.Substring(0, cSql.Length - cWher.Length) & "(" & cWher & ") AND " & cSelf
            End If
        End If
        Dim oComm As DbCommand = z_Comm(oConn, cSql)
        If cPara IsNot Nothing Then z_AddPara(oComm, cParaName, cPara)
        ' The value bound to @yhmc_self is taken from cXxkMm by z_SplitXxkMm, the same user string
        ' used for the rights check.
        If lSelf Then z_AddPara(oComm, "@yhmc_self", DatumDea_.z_SplitXxkMm(cXxkMm, 1))
        Return oComm
    End Function

    Private Shared Sub z_AddPara(ByVal oComm As DbCommand, ByVal cName As String, ByVal oValue As Object)
        Dim oPara As DbParameter = oComm.CreateParameter()
        oPara.ParameterName = cName
        oPara.Value = oValue
        oComm.Parameters.Add(oPara)
    End Sub

    Private Shared Function z_Fill(ByVal oComm As DbCommand, ByVal oTable As DataTable) As DataTable
        ' A new adapter is made for each fill; the connection is already open, and Fill leaves it
        ' open for the next command.
        Dim oAdapter As New TAdapter
        oAdapter.SelectCommand = oComm
        oAdapter.Fill(oTable)
        Return oTable
    End Function

    Private Shared Sub z_AccessLog(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal oConn As DbConnection, ByVal cSql As String)
        ' Only statements that z_IsWj1Select accepts are logged; other reads leave no access log.
        If Not DatumDea_.z_IsWj1Select(cSql) Then Return
        If lSdf Then
            modXxkAcceLog.AddAccessLog_sdf(cXxkMm, cConnPara_jh, oConn, cSql)
        Else
            modXxkAcceLog.AddAccessLog_mdf(cXxkMm, cConnPara_jh, oConn, cSql)
        End If
    End Sub

    Private Shared Sub z_ModiLog(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal oConn As DbConnection, _
                                 ByVal aSql() As String, ByVal nDetail As DatumOperDetail)
        If lSdf Then
            modXxkModiLog.AddXxkModi_sdf(cXxkMm, cConnPara_jh, oConn, aSql, Nothing, nDetail)
        Else
            modXxkModiLog.AddXxkModi_mdf(cXxkMm, cConnPara_jh, oConn, aSql, Nothing, nDetail)
        End If
    End Sub

    ' 有权限时，把查询结果读入新DataSet中名为cTbName的表
    Private Shared Function z_ReadTable(ByVal oConn As DbConnection, ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
                                        ByVal cSql As String, ByVal oDs As DataSet, ByVal cTbName As String) As DataTable
        ' On denial the table is never added, so oDs stays unchanged and Nothing is returned. The
        ' log is written before the query runs, so a query that then fails is still logged.
        Dim oComm As DbCommand = z_ReadComm(oConn, cXxkMm, cSql)
        If oComm Is Nothing Then Return Nothing
        z_AccessLog(cXxkMm, cConnPara_jh, oConn, cSql)
        Return z_Fill(oComm, oDs.Tables.Add(cTbName))
    End Function
#End Region

    Public Shared Function DatumAccess(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As DataTable
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            ' The new DataSet only owns the table; GetWj1DataSet reaches it through the table's
            ' DataSet property.
            Return z_ReadTable(oConn, cXxkMm, cConnPara_jh, selCommandStr, New DataSet, dsTbName)
        End Using
    End Function

    Public Shared Function GetDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer) As DataSet
        Dim oDs As New DataSet
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            For Each cSql As String In aSqlComma
                ' A denial on any statement returns Nothing and drops the tables already read.
                ' Each table is named by z_GetTbName, and Tables.Add throws on a duplicate name,
                ' so each statement must read a different table.
                If z_ReadTable(oConn, cXxkMm, cConnPara_jh, cSql, oDs, DatumDea_.z_GetTbName(cSql)) Is Nothing Then Return Nothing
            Next
        End Using
        Return oDs
    End Function

    Public Shared Function GetXmDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer) As DataSet
        Dim oDs As New DataSet
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            ' The only requirement here is that the user maps to a group; no per-project right is
            ' read for these tables.
            If z_GroupId(oConn, cXxkMm) Is Nothing Then Return Nothing
            ' cNoBmc_jh 如 "'001','998'"：这些项目的行不取
            Dim aNoBmc() As String = StrToArr(cNoBmc_jh, False)
            Dim cWher As String = ""
            ' For n excluded codes aPara holds n name/value pairs. With none it is a zero-length
            ' array, cWher stays "" and all rows are read.
            Dim aPara(2 * aNoBmc.Length - 1) As Object
            For i As Integer = 0 To aNoBmc.Length - 1
                cWher &= If(i = 0, " Where bmc Not In (", ",") & "@b" & i.ToString
                aPara(2 * i) = "@b" & i.ToString
                ' Spaces and single quotes are stripped so "'001'" binds as 001. For example,
                ' "'001','998'" yields " Where bmc Not In (@b0,@b1)".
                aPara(2 * i + 1) = aNoBmc(i).Trim.Trim("'"c)
            Next
            If cWher <> "" Then cWher &= ")"
            For Each cTbName As String In New String() {"Wj5", "Wj1b", "Wj1d", "Wj2"}
                z_Fill(z_Comm(oConn, "Select * From " & cTbName & cWher, aPara), oDs.Tables.Add(cTbName))
            Next
            ' Wj6 is read without the exclusion condition.
            z_Fill(z_Comm(oConn, "Select * From Wj6"), oDs.Tables.Add("Wj6"))
        End Using
        Return oDs
    End Function

    Public Shared Function GetWj1Table(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataTable
        ' Asks for records nStartNu to nStartNu+nRecCount-1; for example, start 3 with count 2
        ' means records 3 to 4. The SQL dialect follows lSdf.
        Dim cSql As String = DatumDea_.GetWj1SqlComm_00(If(lSdf, SjkTYpe.sdf, SjkTYpe.mdf), cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nStartNu + nRecCount - 1)
        ' Goes through the same permission check and access log as any other read, and the table
        ' is named after cWj1Name.
        Return DatumAccess(cXxkMm, cConnPara_jh, cSql, cWj1Name)
    End Function

    Public Shared Function GetWj1DataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataSet
        Dim oTable As DataTable = GetWj1Table(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
        If oTable Is Nothing Then Return Nothing
        Return oTable.DataSet
    End Function

    ' cWher_jh: "wj1表~,~条件~,~wj1表~,~条件…"，返回各表符合条件的记录数之和；无权限时 -1
    Public Shared Function GetHbjsCount(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String) As Integer
        Dim aPart() As String = Split(cWher_jh, cFgf)
        Dim nCount As Integer = 0
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            ' The loop stops two short of the end so every table has a condition; a trailing table
            ' without one is ignored. For example, "wj1_002~,~1=1" runs Select Count(*) From
            ' wj1_002 Where 1=1.
            For i As Integer = 0 To aPart.Length - 2 Step 2
                Dim cSql As String = "Select Count(*) From " & aPart(i) & " Where " & aPart(i + 1)
                Dim oComm As DbCommand = z_ReadComm(oConn, cXxkMm, cSql)
                ' A denial on any pair discards the counts already added and returns -1.
                If oComm Is Nothing Then Return -1
                z_AccessLog(cXxkMm, cConnPara_jh, oConn, cSql)
                nCount += CInt(oComm.ExecuteScalar())
            Next
        End Using
        Return nCount
    End Function

    Public Shared Function DatumOperate(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As DatumOperDetail) As Object
        Select Case nDetail
            Case DatumOperDetail.CreaModSjk
                ' These cases need no database connection and return before one is opened;
                ' CreaModSjk has to come first because the .sdf file may not exist yet.
                Return z_CreaModSjk(cConnPara_jh, selCommandStr)
            Case DatumOperDetail.GetDirFiles, DatumOperDetail.GetDirFileTimes
                Return DatumDea_.GetRelaFiles(selCommandStr, If(nDetail = DatumOperDetail.GetDirFiles, 0, 1))
            Case DatumOperDetail.CompressFj, DatumOperDetail.CompressDir
                Dim cErrMess As String = ""
                ' The parts before and after the first ~,~ become the first two arguments.
                ' CompressFj takes only the top folder, while CompressDir includes subfolders;
                ' cErrMess is not returned.
                Return modPkzip.Compress(GetFgfLeft(selCommandStr, cFgf), GetFgfRight(selCommandStr, cFgf), _
                    If(nDetail = DatumOperDetail.CompressFj, IO.SearchOption.TopDirectoryOnly, IO.SearchOption.AllDirectories), cErrMess)
            Case DatumOperDetail.GetSoftZchm
                Return claZchm.GetZCHM1()
        End Select

        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            Select Case nDetail
                Case DatumOperDetail.ExecuteNonQuery, DatumOperDetail.ExecNonQuery_NoBack, _
                     DatumOperDetail.Exec_IgnorErr, DatumOperDetail.Exec_IgnorErr_NoBack
                    Dim oComm As DbCommand = z_WriteComm(oConn, cXxkMm, selCommandStr, Nothing)
                    If oComm Is Nothing Then Return Nothing
                    Dim nRows As Integer = 0
                    ' The IgnorErr variants swallow an execution error and report 0 rows, and the
                    ' modification log is still written afterwards.
                    If nDetail = DatumOperDetail.Exec_IgnorErr OrElse nDetail = DatumOperDetail.Exec_IgnorErr_NoBack Then
                        Try
                            nRows = oComm.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    Else
                        nRows = oComm.ExecuteNonQuery()
                    End If
                    z_ModiLog(cXxkMm, cConnPara_jh, oConn, New String() {selCommandStr}, nDetail)
                    Return nRows
                Case DatumOperDetail.ExecuteScalar
                    Dim oComm As DbCommand = z_ReadComm(oConn, cXxkMm, selCommandStr)
                    If oComm Is Nothing Then Return Nothing
                    z_AccessLog(cXxkMm, cConnPara_jh, oConn, selCommandStr)
                    Return oComm.ExecuteScalar()
                Case DatumOperDetail.GetXmQx
                    ' Converted to Integer so the enum value crosses the Object result as a plain
                    ' number.
                    Return CInt(z_XmQx(oConn, cXxkMm, selCommandStr))
                Case DatumOperDetail.GetXxkQx
                    Return CInt(DatumDea_.z_GroupIdToXxkQx(z_GroupId(oConn, cXxkMm)))
                Case DatumOperDetail.GetGroupId
                    Return z_GroupId(oConn, cXxkMm)
                Case DatumOperDetail.ChangeXxkMm
                    ' The statement from z_XxkMmCahnge runs as built, without going through
                    ' z_WriteComm.
                    Dim cSql As String = DatumDea_.z_XxkMmCahnge(cXxkMm, selCommandStr)
                    Dim nRows As Integer = z_Comm(oConn, cSql).ExecuteNonQuery()
                    z_ModiLog(cXxkMm, cConnPara_jh, oConn, New String() {cSql}, nDetail)
                    Return nRows
                Case DatumOperDetail.AddNewXm
                    Return z_AddNewXm(oConn, cXxkMm, selCommandStr)
                Case DatumOperDetail.XxkIsFull
                    Return CInt(z_XxkIsFull(oConn, cConnPara_jh))
                ' This range case depends on the DatumOperDetail values from DeleteFile to
                ' CreateDir being contiguous. A value in the range that the inner Select does not
                ' match ends at the final Return Nothing.
                Case DatumOperDetail.DeleteFile To DatumOperDetail.CreateDir
                    ' 权限按源路径所在的项目附件文件夹(…\Slwl_fj\Ljwj_<bmc>…)，复制、移动的目标按目标路径
                    Dim cSourceF As String = GetFgfLeft(selCommandStr, cFgf)
                    Dim enXmQx As XmAccessQx = z_XmQx(oConn, cXxkMm, cSourceF)
                    Select Case nDetail
                        Case DatumOperDetail.DeleteFile, DatumOperDetail.DeleteFolder, DatumOperDetail.RenameFile, DatumOperDetail.RenameFolder
                            Return DatumDea_.z_FjOperat1(enXmQx, selCommandStr, nDetail)
                        Case DatumOperDetail.CopyFile, DatumOperDetail.CopyFolder, DatumOperDetail.MoveFile, DatumOperDetail.MoveFolder
                            Dim cTargetF As String = GetFgfRight(selCommandStr, cFgf)
                            ' The source right comes from the source path and the target right
                            ' from the target path, so both folders are checked.
                            Return DatumDea_.z_FjOperat2(enXmQx, z_XmQx(oConn, cXxkMm, cTargetF), cSourceF, cTargetF, nDetail)
                        Case DatumOperDetail.CreateFile, DatumOperDetail.CreateDir
                            ' Depends on the XmAccessQx order: any right below 新建 cannot create a
                            ' file or folder.
                            If enXmQx < XmAccessQx.新建 Then Return Nothing
                            Return modFileSystem.FileSysOperation(cSourceF, "", nDetail, True)
                    End Select
            End Select
        End Using
        ' Reached for any nDetail not handled above.
        Return Nothing
    End Function

    ' 生成模本数据库：全部基本表、内置组别、一行Wj6及第一个用户（selCommandStr："用户名~,~访问密码"），完全权限
    Private Shared Function z_CreaModSjk(ByVal cConnPara_jh As String, ByVal selCommandStr As String) As String
        Try
            If lSdf Then
                ' Only the Compact engine creates a database file; for SqlServer the database
                ' named in the connection must already exist.
                Using oEngine As New SqlCeEngine(z_ConnStr(cConnPara_jh))
                    oEngine.CreateDatabase()
                End Using
            End If
            Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
                ' The ten tables are created in this order. Any failure jumps to Catch and returns
                ' the message, and the tables created so far remain.
                For Each cTbName As String In New String() {"XxkModiLog", "AccessLog", "Wj1b", "Wj1d", "Wj2", "Wj5", "Wj6", "YhzFwqx", "YhzCode", "YhCode"}
                    z_Comm(oConn, DataBase.GetCreaTbStr(cTbName)).ExecuteNonQuery()
                Next
                For Each cGroupId As String In New String() {"ReadOnly", "CanCreate", "ModifyMyData", "ModifyAllData", "Unlimited"}
                    ' Each built-in group's name is the text of the level that its id maps to, so
                    ' the names follow the XxkAccessQx enum.
                    z_Comm(oConn, "Insert Into YhzCode (GroupName, GroupId) Values (@GroupName, @GroupId)", _
                           "@GroupName", DatumDea_.z_GroupIdToXxkQx(cGroupId).ToString, "@GroupId", cGroupId).ExecuteNonQuery()
                Next
                z_Comm(oConn, "Insert Into Wj6 (BH) Values (@BH)", "@BH", 1).ExecuteNonQuery()
                Dim cYhName As String = "", cAccessMm As String = ""
                DatumDea_.z_SplitXxkMm(selCommandStr, cYhName, cAccessMm)
                ' The first user is placed in the Unlimited group, with yhcan_i set to 1 and a
                ' fresh uniquekey.
                z_Comm(oConn, "Insert Into YhCode (YhName, AccessMm, GroupId, yhcan_i, uniquekey) Values (@YhName, @AccessMm, @GroupId, @yhcan_i, @uniquekey)", _
                       "@YhName", cYhName, "@AccessMm", cAccessMm, "@GroupId", "Unlimited", "@yhcan_i", 1, "@uniquekey", modUniqueId.UniqueStr()).ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ' 由项目的Wj1b行建立其数据表wj1_<bmc>及内容表wj1_<bmc>c，已有的表跳过
    Private Shared Function z_AddNewXm(ByVal oConn As DbConnection, ByVal cXxkMm As String, ByVal cBmc As String) As String
        ' Only the 完全 right on this project allows its tables to be created; otherwise the
        ' no-permission text is returned.
        If z_XmQx(oConn, cXxkMm, cBmc) <> XmAccessQx.完全 Then Return cNoQx
        Try
            Dim oWj1bTable As DataTable = z_Fill(z_Comm(oConn, "Select * From Wj1b Where bmc=@bmc", "@bmc", cBmc), New DataTable)
            Dim aTbName() As String = {"Wj1_" & cBmc, "Wj1_" & cBmc & "c"}
            Dim aCreate() As String = {DataBase.Wj1CreateStr(oWj1bTable, cBmc), DataBase.Wj1c_CreateStr(cBmc)}
            For i As Integer = 0 To 1
                ' A count of 0 means the table is missing, so running AddNewXm a second time
                ' creates nothing.
                If CInt(z_Comm(oConn, DatumDea_.TbExist_CommStr(aTbName(i))).ExecuteScalar()) = 0 Then
                    z_Comm(oConn, aCreate(i)).ExecuteNonQuery()
                End If
            Next
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ' 信息库是否已满：未注册时按Wj5中各项目wj1表的记录总数
    Private Shared Function z_XxkIsFull(ByVal oConn As DbConnection, ByVal cConnPara_jh As String) As XxkIsFull
        Dim enFull As XxkIsFull = modXxkState.z_GetXxkIsFull(cConnPara_jh)
        ' A registered state read from modXxkState skips the count entirely.
        If enFull = XxkIsFull.HasRegisted Then Return enFull
        Dim nCount As Integer = 0
        For Each oRow As DataRow In z_Fill(z_Comm(oConn, "Select bmc From Wj5"), New DataTable).Rows
            ' Trim removes padding from the stored code, so the name becomes, for example,
            ' wj1_002.
            Dim cWj1Name As String = "wj1_" & oRow("bmc").ToString.Trim
            ' Projects whose table was never created are skipped instead of making the count fail.
            If CInt(z_Comm(oConn, DatumDea_.TbExist_CommStr(cWj1Name)).ExecuteScalar()) > 0 Then
                nCount += CInt(z_Comm(oConn, "Select Count(*) From " & cWj1Name).ExecuteScalar())
            End If
        Next
        enFull = DatumDea_.z_XxkIsFull(nCount)
        ' The computed state is stored under cConnPara_jh through modXxkState.
        modXxkState.z_PutXxkIsFull(cConnPara_jh, enFull)
        Return enFull
    End Function

    ' 多条写语句：全部检查权限后在一个事务中执行；Exec_IgnorErr 时逐条执行，出错的跳过
    Private Shared Function z_Writes(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSql() As String, _
                                     ByVal aPara() As String, ByVal nDetail As DatumOperDetail) As String
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            ' Every command is built and checked before any of them runs, so a denial on any
            ' statement returns the no-permission text with nothing executed.
            Dim aComm(aSql.Length - 1) As DbCommand
            For i As Integer = 0 To aSql.Length - 1
                ' When aPara is given it needs at least as many items as aSql, and item i belongs
                ' to statement i.
                aComm(i) = z_WriteComm(oConn, cXxkMm, aSql(i), If(aPara Is Nothing, Nothing, aPara(i)))
                If aComm(i) Is Nothing Then Return cNoQx
            Next
            If nDetail = DatumOperDetail.Exec_IgnorErr OrElse nDetail = DatumOperDetail.Exec_IgnorErr_NoBack Then
                For Each oComm As DbCommand In aComm
                    Try
                        oComm.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                Next
            Else
                ' Outside the ignore-errors mode all statements share one transaction. The first
                ' failure rolls back every earlier statement and returns its message, and the log
                ' is not written.
                Dim oTran As DbTransaction = oConn.BeginTransaction()
                Try
                    For Each oComm As DbCommand In aComm
                        oComm.Transaction = oTran
                        oComm.ExecuteNonQuery()
                    Next
                    oTran.Commit()
                Catch ex As Exception
                    oTran.Rollback()
                    Return ex.Message
                End Try
            End If
            ' Reached after a commit or after the ignore-errors loop; "" means success.
            z_ModiLog(cXxkMm, cConnPara_jh, oConn, aSql, nDetail)
        End Using
        Return ""
    End Function

    Public Shared Function DatumOpera2(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As DatumOperDetail) As String
        ' Passing Nothing for the parameter array means no statement gets a "?" parameter.
        Return z_Writes(cXxkMm, cConnPara_jh, arrCommandStr, Nothing, nDetail)
    End Function

    Public Shared Function DatumOpera3(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As DatumOperDetail) As String
        Return z_Writes(cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
    End Function

    Public Shared Function DatumParaExecute(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As DatumOperDetail) As Integer
        Using oConn As DbConnection = z_OpenConn(cConnPara_jh)
            Dim oComm As DbCommand = z_WriteComm(oConn, cXxkMm, selCommandStr, cPara1)
            ' -1 marks a denial, which keeps it apart from 0 rows changed.
            If oComm Is Nothing Then Return -1
            Dim nRows As Integer = oComm.ExecuteNonQuery()
            z_ModiLog(cXxkMm, cConnPara_jh, oConn, New String() {selCommandStr}, nBh)
            Return nRows
        End Using
    End Function

    Public Shared Function DatumFjToFj(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As DatumOperDetail) As String
        Dim enXmQx1, enXmQx2 As XmAccessQx
        Using oConn1 As DbConnection = z_OpenConn(cConnPara_jh1)
            ' Source and target may be in different databases, so each right is read on its own
            ' connection with its own user string before the file operation runs.
            enXmQx1 = z_XmQx(oConn1, cSourceMm, cSourceF)
        End Using
        Using oConn2 As DbConnection = z_OpenConn(cConnPara_jh2)
            enXmQx2 = z_XmQx(oConn2, cTargetMm, cTargetF)
        End Using
        Return DatumDea_.z_FjOperat2(enXmQx1, enXmQx2, cSourceF, cTargetF, nDetail)
    End Function
End Class

''' <summary>SqlServer（.mdf）的数据处理</summary>
Public Class DatumDeal0_m
    Inherits DatumDeal0(Of SqlConnection, SqlDataAdapter)
End Class

''' <summary>SqlServer Compact（.sdf）的数据处理</summary>
Public Class DatumDeal0_s
    Inherits DatumDeal0(Of SqlCeConnection, SqlCeDataAdapter)
End Class
End Namespace
