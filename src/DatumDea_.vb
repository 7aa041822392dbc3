Imports dllCommon_cj
Imports System.IO

''' <summary>
''' Holds only Shared helpers and no instance state. They split "~,~" credential strings, map group
''' ids to access levels, and test SQL text against an access level. They also build WHERE fragments
''' and paged SELECT commands for the wj1 tables, list attachment files, and run attachment file
''' operations once the access level allows them. Several checks compare enum values with &lt; and
''' &gt;=, so they depend on the numeric order of Enums.XmAccessQx and Enums.DatumOperDetail.
''' </summary>
Public Class DatumDea_
    ''' <summary>
    ''' 把cXxkMm拆分为前后两部分，并赋值于cYhName,cAccessMm。
    ''' 格式：cYhName~,~cAccessMm
    ''' </summary>
    ''' <param name="cXxkMm">拆分输入内容，如"LST~,~LST~,~1~,~0~,~RWLC"</param>
    ''' <param name="cYhName">拆分后的前字符串</param>
    ''' <param name="cAccessMm">拆分后的后字符串</param>
    ''' <remarks></remarks>
    Public Shared Sub z_SplitXxkMm(ByVal cXxkMm As String, ByRef cYhName As String, _
                                     ByRef cAccessMm As String)
        ' Following the summary's format, the user name is the part before the first "~,~" and the
        ' access password is the part before the next one. For "LST~,~LST~,~1~,~0~,~RWLC" this
        ' gives "LST" and "LST", and every later segment is ignored.
        cYhName = GetFgfLeft(cXxkMm, "~,~")
        Dim cAccessMm_bz As String = GetFgfRight(cXxkMm, "~,~")
        cAccessMm = GetFgfLeft(cAccessMm_bz, "~,~")
    End Sub

    ''' <summary>
    ''' nFlag picks one segment of the credential string: 1 gives the user name and 2 gives the
    ''' access password. Any other value, including 0 and negatives, falls to Case Else.
    ''' </summary>
    Public Shared Function z_SplitXxkMm(ByVal cXxkMm As String, ByVal nFlag As Integer) As String
        Dim cResult As String = Nothing
        Select Case nFlag
            Case 1 '获取用户名
                cResult = GetFgfLeft(cXxkMm, "~,~")
            Case 2 '获取访问密码
                Dim cAccessMm_bz As String = GetFgfRight(cXxkMm, "~,~")
                cResult = GetFgfLeft(cAccessMm_bz, "~,~")
            Case Else '获取组别Id
                ' Case Else reads from the last "~,~" instead of the next one, so it returns the
                ' final segment whatever the segment count. In the z_AccessOk2 format that final
                ' segment is the group id.
                cResult = GetLastFgfRight(cXxkMm, "~,~")
        End Select
        Return cResult
    End Function


    ''' <summary>
    ''' 返回服务器参数，目前有二个：服务器时间(ServerTime)，服务器注册标记(IsRegist)
    ''' </summary>
    ''' <param name="enServerPara">服务器参数类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ServerPara(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String) As Object
        ' The returned Object is a String for ServerTime, IsRegist and ServerId, a Long for
        ' GetFileSize and a Boolean for IsFileExist. The caller must cast according to the case it
        ' asked for. cPara1 is read only by the two file cases, and an unlisted enum value yields
        ' Nothing.
        Select Case enServerPara
            Case Enums.ServerPara.ServerTime
                Return DateToStr_s(Now())
            Case Enums.ServerPara.IsRegist
                Return claZchm.IsRegist().ToString
            Case Enums.ServerPara.ServerId
                Dim cServerId As String = claZchm.GetZCHM1()
                Dim zz As Boolean = claZchm.IsRegist
                ' Id and registration flag are joined with the same "~,~" separator that the
                ' splitting helpers use, so a receiver can take them apart with
                ' GetFgfLeft/GetFgfRight.
                Return cServerId & "~,~" & zz.ToString
            Case Enums.ServerPara.GetFileSize
                Return DatumDea_.GetFileSize(cPara1)
            Case Enums.ServerPara.IsFileExist
                Return DatumDea_.IsFileExist(cPara1)
            Case Else
                Return Nothing
        End Select
    End Function

    Private Shared Function GetFileSize(ByVal cFile As String) As Long
        Dim fi As New FileInfo(cFile)
        If Not fi Is Nothing AndAlso fi.Exists Then
            Return fi.Length
        Else
            ' -1 separates a missing file from an existing empty file, which returns 0.
            Return -1
        End If
    End Function

    Private Shared Function IsFileExist(ByVal cFile As String) As Boolean
        Try
            Return File.Exists(cFile)
        Catch ex As Exception

        End Try
        ' Any exception from File.Exists is swallowed, so a bad path reads the same as a missing
        ' file.
        Return False
    End Function

    ''' <summary>
    ''' 检测cSelCommStr结构查询基础数据的权限
    ''' </summary>
    ''' <param name="cXxkMm">用户名~,~访问密码~,~组别Id</param>
    ''' <param name="nXmQx">同组权限</param>
    ''' <param name="selCommandStr">检测的查询语句</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_AccessOk2(ByVal cXxkMm As String, ByVal nXmQx As Enums.XmAccessQx, _
                                ByVal selCommandStr As String) As Boolean
        '只查询有效的用户
        If nXmQx <= Enums.XmAccessQx.无 Then Return False

        ' The leading space is part of the marker, so a table name such as "xYhCode" does not
        ' match. Only the first case-insensitive occurrence is located.
        Dim cFromCz As String = " From YhCode" '这个Sql查询片段，是访问基础数据的标志  
        Dim n1 As Integer = selCommandStr.IndexOf(cFromCz, StringComparison.CurrentCultureIgnoreCase)
        '第一步：有访问基础数据的查询时
        If nXmQx <> Enums.XmAccessQx.完全 AndAlso n1 >= 0 Then
            '不是完全权限或隐含权限时，只能查询自己的记录
            If selCommandStr.Length = n1 + cFromCz.Length OrElse Not (Char.IsLetterOrDigit(selCommandStr, n1 + cFromCz.Length) OrElse selCommandStr(n1 + cFromCz.Length) = "_"c) Then
                '格式 " From YhCode Where Yhname='...' and AccessMm='...' and IsForbid_i=0"，否则应排除
                Dim cYhName, cAccessMm As String
                ' Reached only when "YhCode" is the whole table name: it ends the text, or the
                ' next character is not a letter, digit or underscore. A longer name such as "
                ' From YhCode2" skips the self-record test and falls through to True.
                cYhName = ""
                cAccessMm = ""
                z_SplitXxkMm(cXxkMm, cYhName, cAccessMm)
                ' Everything after " From YhCode" must equal this tail exactly, apart from letter
                ' case. For user "LST" with password "LST" the tail must be " Where Yhname='LST'
                ' and AccessMm='LST' and IsForbid_i=0". Any extra clause, column order change or
                ' added space makes the query fail.
                Dim cAccessSelf As String = " Where Yhname='" & cYhName & "' and AccessMm='" & cAccessMm & "' and IsForbid_i=0"
                If Not selCommandStr.Substring(n1 + cFromCz.Length).Equals(cAccessSelf, StringComparison.CurrentCultureIgnoreCase) Then
                    Return False
                End If
            End If
        End If
        ' True also covers the 完全 level and any query that does not read YhCode.
        Return True
    End Function

    ''' <summary>
    ''' 检测cSelCommStr结构查询基础数据的权限
    ''' </summary>
    ''' <param name="nXmQx">同组权限</param>
    ''' <param name="selCommandStr">检测的查询语句</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_IsOk2(ByVal nXmQx As Enums.XmAccessQx, ByVal selCommandStr As String) As Boolean
        ' Levels at or below 只读 may not change data, so 无, 只读 and any smaller value are refused at
        ' once.
        If nXmQx <= Enums.XmAccessQx.只读 Then Return False

        If nXmQx = Enums.XmAccessQx.新建 Then
            Dim cInserCz As String = "Insert Into wj1_"
            ' The prefix must sit at index 0, compared case-insensitively. "insert into wj1_001
            ' ..." passes for 新建, while "Update wj1_001 ..." or a leading space fails.
            If selCommandStr.IndexOf(cInserCz, StringComparison.CurrentCultureIgnoreCase) = 0 Then  '有功能码
                Return True
            Else
                Return False
            End If
        ElseIf nXmQx = Enums.XmAccessQx.修改自建 OrElse nXmQx = Enums.XmAccessQx.修改 Then
            Dim cInserCz As String = "Insert Into wj1_"
            Dim cUpdaCz As String = "Update wj1_"
            Dim cDeleCz As String = "Delete From wj1_"
            ' Both 修改 and 修改自建 accept the same three prefixes at position 0. Whether a 修改自建 user
            ' touches only their own rows is not checked here; z_IsWj1Change only reports the
            ' statement shape for that level.
            If selCommandStr.IndexOf(cInserCz, StringComparison.CurrentCultureIgnoreCase) = 0 _
            OrElse selCommandStr.IndexOf(cUpdaCz, StringComparison.CurrentCultureIgnoreCase) = 0 _
            OrElse selCommandStr.IndexOf(cDeleCz, StringComparison.CurrentCultureIgnoreCase) = 0 Then  '有功能码
                Return True
            Else
                Return False
            End If
        ElseIf nXmQx = Enums.XmAccessQx.完全 Then
            ' 完全 accepts any command text without inspecting it.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 生成修改访问密码的Sql命令
    ''' </summary>
    ''' <param name="cXxkMm_old">用户名~,~访问密码</param>
    ''' <param name="cAccessMm_new">新访问密码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_XxkMmCahnge(ByVal cXxkMm_old As String, ByVal cAccessMm_new As String) As String
        Dim cYhName_old, cAccessMm_old As String
        cYhName_old = ""
        cAccessMm_old = ""
        ' Splits the combined "user~,~password" string into its two parts and then builds the
        ' command through the three-string overload.
        z_SplitXxkMm(cXxkMm_old, cYhName_old, cAccessMm_old)
        Return z_XxkMmCahnge(cYhName_old, cAccessMm_old, cAccessMm_new)
    End Function

    Public Shared Function z_XxkMmCahnge(ByVal cYhName_old As String, ByVal cAccessMm_old As String, _
                                         ByVal cAccessMm_new As String) As String
        ' A Nothing new password produces no command at all. Nothing for the old name or password
        ' is treated as an empty string instead.
        If cAccessMm_new Is Nothing Then Return Nothing

        ' Single quotes in every value are doubled, so a name O'Neil becomes 'O''Neil'. This
        ' update matches on Yhcan_i=1, while the lookups elsewhere in this class filter on
        ' IsForbid_i=0.
        Dim cWher_sql As String = " Where Yhname='" & If(cYhName_old, "").Replace("'", "''") _
            & "' and AccessMm='" & If(cAccessMm_old, "").Replace("'", "''") & "' and Yhcan_i=1"
        Return "Update YhCode Set AccessMm='" & cAccessMm_new.Replace("'", "''") & "'" & cWher_sql
    End Function

    ''' <summary>
    ''' 组别Id转换为信息库权限
    ''' </summary>
    ''' <param name="cGroupId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_GroupIdToXxkQx(ByVal cGroupId As String) As Enums.XxkAccessQx
        Dim enXxkQx As Enums.XxkAccessQx
        ' Nothing maps to 无. Each named level accepts either a word form or an underscore-code
        ' form, both compared by exact string equality. Any other text, including the empty
        ' string, becomes 自定义.
        If cGroupId Is Nothing Then
            enXxkQx = Enums.XxkAccessQx.无
        ElseIf cGroupId = "ReadOnly" OrElse cGroupId = "_0123456781" Then
            enXxkQx = Enums.XxkAccessQx.只读
        ElseIf cGroupId = "CanCreate" OrElse cGroupId = "_0123456782" Then
            enXxkQx = Enums.XxkAccessQx.新建
        ElseIf cGroupId = "ModifyMyData" OrElse cGroupId = "_0123456783" Then
            enXxkQx = Enums.XxkAccessQx.修改自建
        ElseIf cGroupId = "ModifyAllData" OrElse cGroupId = "_0123456784" Then
            enXxkQx = Enums.XxkAccessQx.修改
        ElseIf cGroupId = "Unlimited" OrElse cGroupId = "_0123456789" Then
            enXxkQx = Enums.XxkAccessQx.完全
        Else
            enXxkQx = Enums.XxkAccessQx.自定义
        End If
        Return enXxkQx
    End Function

    Public Shared Function z_GroupIdToXmQx(ByVal cGroupId As String) As Enums.XmAccessQx
        ' Goes through the 信息库 level. Because 自定义 has no project-level counterpart, an
        ' unrecognised group id comes out as the -1 value from z_XxkqxToXmQx.
        Dim enXxkQx As Enums.XxkAccessQx = z_GroupIdToXxkQx(cGroupId)
        Return z_XxkqxToXmQx(enXxkQx)
    End Function

    ''' <summary>
    ''' 信息库权限转换为项目权限
    ''' </summary>
    ''' <param name="enXxkQx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_XxkqxToXmQx(ByVal enXxkQx As Enums.XxkAccessQx) As Enums.XmAccessQx
        If enXxkQx = Enums.XxkAccessQx.无 Then
            Return Enums.XmAccessQx.无
        End If
        If enXxkQx = Enums.XxkAccessQx.只读 Then
            Return Enums.XmAccessQx.只读
        End If
        If enXxkQx = Enums.XxkAccessQx.新建 Then
            Return Enums.XmAccessQx.新建
        End If
        If enXxkQx = Enums.XxkAccessQx.修改自建 Then
            Return Enums.XmAccessQx.修改自建
        End If
        If enXxkQx = Enums.XxkAccessQx.修改 Then
            Return Enums.XmAccessQx.修改
        End If
        If enXxkQx = Enums.XxkAccessQx.完全 Then
            Return Enums.XmAccessQx.完全
        End If
        ' 自定义 and any value not listed above are returned as the raw value -1, which need not
        ' match a named member of Enums.XmAccessQx.
        Return CType(-1, Enums.XmAccessQx)
    End Function

    ''' <summary>
    ''' 是否是对数据表wj1的查询
    ''' </summary>
    ''' <param name="selCommandStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_IsWj1Select(ByVal selCommandStr As String) As Boolean
        ' The text must begin with "Select " including the trailing space, ignoring case.
        If Not selCommandStr.StartsWith("Select ", StringComparison.CurrentCultureIgnoreCase) Then Return False

        Dim cZfc As String = " Where 1=2"
        Dim n1 As Integer = selCommandStr.IndexOf(cZfc, StringComparison.CurrentCultureIgnoreCase)
        ' A query containing " Where 1=2" anywhere after position 0 is rejected, even when it
        ' selects from a wj1_ table.
        If n1 > 0 Then Return False

        cZfc = " From wj1_"
        n1 = selCommandStr.IndexOf(cZfc, StringComparison.CurrentCultureIgnoreCase)
        If n1 < 0 Then Return False
        ' The three characters after "wj1_" are the table suffix, and they must end the text or be
        ' followed by a space. "Select * From wj1_001 Where x" passes, while "Select * From
        ' wj1_001c" fails because 'c' follows the suffix.
        If selCommandStr.Length <> n1 + cZfc.Length + 3 AndAlso selCommandStr.Substring(n1 + cZfc.Length + 3, 1) <> " " Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 查询权限是修改时（含修改自建），是否是对数据表wj1的修改
    ''' </summary>
    ''' <param name="enXmqx"></param>
    ''' <param name="selCommandStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_IsWj1Change(ByVal enXmqx As Enums.XmAccessQx, ByVal selCommandStr As String) As Boolean
        ' Only 修改自建 is examined, so every other level, 修改 and 完全 included, returns False here.
        If enXmqx <> Enums.XmAccessQx.修改自建 Then Return False

        Dim cUpdaCz As String = "Update wj1_"
        Dim cDeleCz As String = "Delete From wj1_"
        ' "Update wj1_" is 11 characters and "Delete From wj1_" is 16, so n1=14 and n2=19 point
        ' just past a three-character suffix. "Update wj1_001 Set ..." has a space at index 14 and
        ' counts as a change.
        Dim n1 As Integer = cUpdaCz.Length + 3
        Dim n2 As Integer = cDeleCz.Length + 3
        Dim bz As Boolean = False
        If selCommandStr.StartsWith(cUpdaCz, StringComparison.CurrentCultureIgnoreCase) AndAlso (selCommandStr.Length = n1 OrElse selCommandStr(n1) = " ") Then
            bz = True
        ElseIf selCommandStr.StartsWith(cDeleCz, StringComparison.CurrentCultureIgnoreCase) AndAlso (selCommandStr.Length = n2 OrElse selCommandStr(n2) = " ") Then
            bz = True
        End If
        Return bz
    End Function

    ''' <summary>
    ''' 从Select命令中提取表名
    ''' </summary>
    ''' <param name="cCommandStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_GetTbName(ByVal cCommandStr As String) As String
        ' Nothing or any text not starting with "Select " returns an empty string.
        If cCommandStr Is Nothing OrElse Not cCommandStr.StartsWith("Select ", StringComparison.CurrentCultureIgnoreCase) Then Return ""

        Dim cZfc As String = " From "
        Dim n1 As Integer = cCommandStr.IndexOf(cZfc, StringComparison.CurrentCultureIgnoreCase)
        ' Requires " From " after position 0. The name runs from there to the next space, after
        ' leading blanks are trimmed. "Select a From wj1_001 Where b=1" gives "wj1_001", and with
        ' no later space the whole remainder is returned.
        If n1 > 0 Then
            Dim cRight As String = cCommandStr.Substring(n1 + cZfc.Length).TrimStart
            Dim n2 As Integer = cRight.IndexOf(" ")
            If n2 > 0 Then
                Return cRight.Substring(0, n2)
            End If
            Return cRight
        End If
        Return ""
    End Function

    Public Shared Sub UpdateBmc(ByVal oWj1Table As DataTable, ByVal cBmc As String)
        If oWj1Table.Columns.Contains("bmc") Then
            Dim aRow() As DataRow
            ' Selects only rows whose bmc differs from cBmc, so rows that already hold the value
            ' are not rewritten. The value is placed between quotes in the filter without
            ' escaping.
            Dim cFilter As String = "bmc<>'" & cBmc & "'"
            aRow = oWj1Table.Select(cFilter)
            If Not aRow Is Nothing AndAlso aRow.Length > 0 Then
                For i = 0 To aRow.Length - 1
                    aRow(i)("bmc") = cBmc
                Next
                ' AcceptChanges marks the rewritten rows Unchanged, so a later DataAdapter update
                ' does not send these bmc edits back to the database.
                oWj1Table.AcceptChanges()
            End If
        End If
    End Sub
#Region "GetWj1SqlComm_ 从条件->SQL命令"
    ''' <summary>
    ''' 如果选择了条件，则生成查询条件语句，存入Wj1Data.selcommandstr
    ''' </summary>
    ''' <param name="cSelComm_tj">查询条件结果，可直接传入含有cSelCommandStr.Length>0，将以此为基础，结合条件后生成新的cSelComm</param>
    ''' <param name="oWj1bView">wj1b表，并且已经设置了行过滤</param>
    ''' <param name="cBmc">本地表名</param>
    ''' <param name="nJstj1">连接条件(0:直接以cSelCommStr为基础 1：或 2：并且 3：或(括起) </param>
    ''' <param name="cJszd1">数据字典字段</param>
    ''' <param name="nJsgx1">连接关系：0:'<>LIKE(不含) 1:ALLLIKE(全部包括如/_) 2:HASLIKE(有包括，有/_0) 121:ALLNOLIKE(全部不含)
    ''' 3:'<> '<=' '>='  4:VB6.adLt adLe  adGt/ adGe   11~22"</param>
    ''' <param name="cJsnr1">
    ''' </param>
    ''' <returns>False表示无可用条件，True成功</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWj1SqlComm_tj(ByRef cSelComm_tj As String, _
        ByVal oWj1bView As DataView, _
        ByVal cBmc As String, _
        ByVal nJstj1 As Integer, _
        ByVal cJszd1 As String, _
        ByVal nJsgx1 As Integer, _
        ByVal cJsnr1 As String, _
        ByVal cJsnr2 As String) As Boolean

        ' nJstj1 of 0 or less leaves cSelComm_tj untouched and returns False. A positive value
        ' returns True even when the new fragment is empty and nothing is appended.
        If nJstj1 > 0 Then
            Dim cTh_sql As String = DatumDea_.GetWj1SqlComm_1(oWj1bView, cBmc, cJszd1, nJsgx1, cJsnr1, cJsnr2)
            If cTh_sql <> "" Then
                If cSelComm_tj = "" Then
                    cSelComm_tj = cTh_sql
                Else
                    ' A value above 3 with existing text leaves cSelComm_tj unchanged. For
                    ' existing "(a)", new "(b)" and nJstj1=3 the result is "((a) OR (b))", so the
                    ' pair is grouped as one term.
                    If nJstj1 = 1 Then
                        cSelComm_tj = cSelComm_tj & " OR " & cTh_sql
                    ElseIf nJstj1 = 2 Then
                        cSelComm_tj = cSelComm_tj & " AND " & cTh_sql
                    ElseIf nJstj1 = 3 Then
                        cSelComm_tj = "(" & cSelComm_tj & " OR " & cTh_sql & ")"
                    End If
                End If
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 单个条件->Sql命令片段
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWj1SqlComm_1(ByVal oWj1bView As DataView, _
        ByVal cBmc As String, _
        ByVal cJszd1 As String, _
        ByVal nJsgx1 As Integer, _
        ByVal cJsnr1 As String, _
        ByVal cJsnr2 As String) As String

        Dim cTh_sql As String = ""
        ' Name of the companion content table: cBmc "001" gives "wj1_001c". It is read by the rqsj
        ' IN subqueries of the multi-field search.
        Dim cWj1cName As String = "wj1_" & cBmc & "c"
        '含单引号的查询值不用于生成sql命令
        If cJsnr1.IndexOf("'") >= 0 Then
            cJsnr1 = ""
        End If
        If cJsnr2.IndexOf("'") >= 0 Then
            cJsnr2 = ""
        End If
        '字段名只能由字母、数字和下划线组成
        If Not IsFieldName(cJszd1) Then
            Return ""
        End If

        ' IsFieldName returns True for an empty name because its loop never runs, so an empty
        ' cJszd1 passes the check above and lands in this multi-field branch.
        If cJszd1.Length = 0 Then '侧边栏查询，检索多个字段
            Dim cWjzy As String = "" '摘要字段名称
            Dim cSxzd_Filenames As String = ""
            Dim cJsnr1_like As String  '查询like的文字值
            Dim cFLjsgx As String
            Dim cFLjsnr1 As String
            If Not oWj1bView Is Nothing AndAlso oWj1bView.Count > 0 Then
                ' Every wj1b view row whose sx_zd starts with WJ1_C is joined with "+", for
                ' example "WJ1_Cbt+WJ1_Czy". The LIKE below then tests the concatenated text of
                ' those fields as one string.
                For Each rowView1 As DataRowView In oWj1bView
                    cSxzd_Filenames = rowView1.Item("sx_zd").ToString.Trim  '侧边栏搜索字段名
                    If cSxzd_Filenames.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) Then
                        If cWjzy = "" Then
                            cWjzy = cSxzd_Filenames
                        Else
                            cWjzy = cWjzy & "+" & cSxzd_Filenames
                        End If
                    End If
                Next
            End If
            ' With an empty keyword, Like '_%' matches any non-empty text. cJsnr2 "True" then
            ' keeps fields that have text, and any other value adds NOT to find empty ones. With a
            ' keyword, "True" instead negates the match, so "True" means exclude the keyword.
            If cJsnr1.Length = 0 Then '关键字是空，表示搜索有文字的字段
                cJsnr1_like = " Like '_%'"
                If cJsnr2 = "True" Then
                    cFLjsnr1 = ""
                Else
                    cFLjsnr1 = " NOT"
                End If
            Else
                ' The keyword is escaped with '$', so a search for "50%" becomes Like '%50$%%'
                ' Escape '$' and the percent sign is matched literally.
                cJsnr1_like = " Like '%" & z_ChecLikeStri(cJsnr1, "$"c) & "%' Escape '$'"
                If cJsnr2 = "True" Then
                    cFLjsnr1 = " NOT"
                Else
                    cFLjsnr1 = ""
                End If
            End If
            ' Joins the sub-conditions with AND when cJsnr2 is "True" and OR otherwise. With
            ' keyword "ab" and "True", every field must lack "ab" (wjzy NOT Like ... AND ...);
            ' otherwise any single field may contain it.
            If cJsnr2 = "True" Then
                cFLjsgx = " AND"
            Else
                cFLjsgx = " OR"
            End If
            '取文件名称，文件摘要，内容的查询条件
            Dim cWjzy_cel As String  '摘要字段
            If cWjzy = "" Then
                cWjzy_cel = ""
            Else
                cWjzy_cel = cWjzy & cFLjsnr1 & cJsnr1_like
            End If
            Dim cWjzy_zyzd_sql As String   '摘要字段
            cWjzy_zyzd_sql = "wjzy" & cFLjsnr1 & cJsnr1_like
            Dim cWbnr_sql As String  '文件名称及内容字段
            If cJsnr1.Length = 0 Then
                ' With no keyword only the content subquery is built and filenames is not tested.
                ' With a keyword, filenames and the content subquery are combined and wrapped in
                ' their own parentheses.
                cWbnr_sql = " rqsj" & cFLjsnr1 & " IN (Select Distinct rqsj_1c AS rqsj FROM " & cWj1cName & _
                    " WHERE wbnr_1c" & cJsnr1_like & ")"
            Else
                cWbnr_sql = "(filenames" & cFLjsnr1 & cJsnr1_like & cFLjsgx & _
                    " rqsj" & cFLjsnr1 & " IN (SELECT Distinct rqsj_1c AS rqsj FROM " & cWj1cName & _
                    " WHERE wbnr_1c" & cJsnr1_like & "))"
            End If

            '构建查询条件语句
            If nJsgx1 >= 0 AndAlso nJsgx1 < 10 Then
                cTh_sql = cWjzy_cel
            End If
            If nJsgx1 = 0 OrElse nJsgx1 = 10 Then
                If cTh_sql.Length > 0 Then cTh_sql = cTh_sql & cFLjsgx & " "
                cTh_sql = cTh_sql & cWjzy_zyzd_sql & cFLjsgx & " " & cWbnr_sql  '包括摘要
            ElseIf nJsgx1 = 1 OrElse nJsgx1 = 11 Then
                If cTh_sql.Length > 0 Then cTh_sql = cTh_sql & cFLjsgx & " "
                cTh_sql = cTh_sql & cWjzy_zyzd_sql
            ElseIf nJsgx1 = 2 OrElse nJsgx1 = 12 Then
                If cTh_sql.Length > 0 Then cTh_sql = cTh_sql & cFLjsgx & " "
                cTh_sql = cTh_sql & cWbnr_sql
            End If
            If cTh_sql = "" Then
                ' When no piece was produced, for example nJsgx1=13 or 3 with no WJ1_C fields,
                ' "1=2" makes the condition match nothing instead of matching every row.
                cTh_sql = "1=2"
            End If
        Else '数据字典字段名(单个)
            ' The operator array from DataBase is indexed by nJsgx1, and its last index is treated
            ' as Between in both the numeric and the time branches.
            Dim aJsgx As String() = DataBase.JsgxArr2()
            If cJszd1.ToUpper = "RQSJ_P" Then
                ' RQSJ_P is compared by exact equality. Any value that contained a quote was
                ' already blanked above, so this compares with ''.
                cTh_sql = cJszd1 & "='" & cJsnr1 & "'"
            ElseIf cJszd1.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) _
            OrElse cJszd1.ToUpper = "RQSJ" Then '内容字段
                Dim cFLjsnr As String
                If cJsnr2 = "True" Then
                    cFLjsnr = " NOT"
                Else
                    cFLjsnr = ""
                End If
                ' conEqual selects plain = or <> on the whole value instead of a LIKE. cJsnr2
                ' "True" turns it into <>.
                If nJsgx1 = DataBase.conEqual Then  'ALLNOLIKE(全部不含)  
                    If cFLjsnr = "" Then
                        cTh_sql = cJszd1 & "='" & cJsnr1 & "'"
                    Else
                        cTh_sql = cJszd1 & "<>'" & cJsnr1 & "'"
                    End If
                ElseIf cJsnr1.Length = 0 Then  '文本查询
                    If cFLjsnr = "" Then
                        cTh_sql = cJszd1 & "=''"
                    Else
                        cTh_sql = cJszd1 & "<>''"
                    End If
                Else
                    cTh_sql = cJszd1 & cFLjsnr & " Like '%" & z_ChecLikeStri(cJsnr1, "$"c) & "%' Escape '$'" '文本查询
                End If
            ElseIf cJszd1.ToUpper = "WJDJ" OrElse cJszd1.StartsWith("WJ1_I", StringComparison.CurrentCultureIgnoreCase) Then  '数值型
                Dim nWjdj1 As Integer
                Dim nWjdj2 As Integer
                If cJszd1.ToUpper = "WJDJ" Then
                    ' For WJDJ the text values are member names of Enums.Wjdj. Their positions in
                    ' the GetNames array become the numbers compared, and a text that is not a
                    ' member name gives -1.
                    Dim aWjdj As String() = [Enum].GetNames(GetType(Enums.Wjdj))
                    nWjdj1 = Array.IndexOf(aWjdj, cJsnr1) '字典查询值
                    nWjdj2 = Array.IndexOf(aWjdj, cJsnr2)
                Else
                    ' Val reads a leading number and yields 0 for non-numeric text, so "12abc"
                    ' gives 12. The Double is converted to Integer, which rounds any fraction.
                    nWjdj1 = Val(cJsnr1)
                    nWjdj2 = Val(cJsnr2)
                End If
                If nJsgx1 = aJsgx.Length - 1 Then 'Between
                    Dim cWjdj1 As String
                    Dim cWjdj2 As String
                    ' Bounds are ordered so Between always runs low to high: inputs 9 and 3 give
                    ' "WJDJ Between 3 and 9".
                    If nWjdj1 <= nWjdj2 Then
                        cWjdj1 = nWjdj1.ToString
                        cWjdj2 = nWjdj2.ToString
                    Else
                        cWjdj1 = nWjdj2.ToString
                        cWjdj2 = nWjdj1.ToString
                    End If
                    cTh_sql = cJszd1 & " Between " & cWjdj1 & " and " & cWjdj2
                Else
                    cTh_sql = cJszd1 & aJsgx(nJsgx1) & nWjdj1.ToString
                End If
            ElseIf cJszd1.StartsWith("WJ1_T", StringComparison.CurrentCultureIgnoreCase) _
            OrElse cJszd1.ToUpper = "WJ1MTIME" Then '时间查询
                ' A value is date-only when it has no space after its first character, or only
                ' blanks after that space. Any non-blank text after the first space is taken as a
                ' time part.
                Dim n1 As Integer = cJsnr1.IndexOf(" ")
                Dim lDateOnly As Boolean
                If n1 > 0 AndAlso cJsnr1.Substring(n1).Trim <> "" Then
                    lDateOnly = False
                Else
                    lDateOnly = True
                End If
                Dim cSjz1 As String = cJsnr1
                If nJsgx1 = aJsgx.Length - 1 Then 'Between
                    Dim cSjz2 As String = cJsnr2
                    Dim cSjzFrom, cSjzTo As String
                    ' CDate parses both values only to order them and throws on text it cannot
                    ' parse. The original strings, not the parsed dates, are what go into the SQL.
                    If CDate(cSjz1) <= CDate(cSjz2) Then
                        cSjzFrom = cSjz1
                        cSjzTo = cSjz2
                    Else
                        cSjzFrom = cSjz2
                        cSjzTo = cSjz1
                    End If
                    If lDateOnly Then
                        ' CONVERT style 102 renders the column as yyyy.mm.dd text, and the cast
                        ' back to DateTime drops the time of day. This lets date-only bounds
                        ' include every time on those days.
                        cTh_sql = "CAST(CONVERT(nvarchar(10), " & cJszd1 & ", 102) AS DateTime) Between '" & cSjzFrom & "' and '" & cSjzTo & "'"
                    Else
                        cTh_sql = cJszd1 & " Between '" & cSjzFrom & "' and '" & cSjzTo & "'"
                    End If
                Else '查询一个日期
                    If lDateOnly Then
                        cTh_sql = "CAST(CONVERT(nvarchar(10), " & cJszd1 & ", 102) AS DateTime)" & aJsgx(nJsgx1) & "'" & cSjz1 & "'"
                    Else
                        cTh_sql = cJszd1 & aJsgx(nJsgx1) & "'" & cSjz1 & "'"
                    End If
                End If
            End If
        End If
        '对于一个数据表的多个条件，加括号()
        If cTh_sql.Length > 0 AndAlso cTh_sql.Substring(0, 1) <> "(" Then
            cTh_sql = "(" & cTh_sql & ")"
        End If
        Return cTh_sql
    End Function

    Private Shared Function IsFieldName(ByVal cName As String) As Boolean
        For Each c As Char In cName
            ' Char.IsLetterOrDigit accepts any Unicode letter, so names with non-Latin letters
            ' pass. Spaces, quotes and operators make the name invalid and the fragment empty.
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' 将指定的文件夹代码转换为权限SQL条件命令  
    ''' </summary>
    ''' <param name="cCurWjfl">当前文件夹代码，无则为空值</param>
    ''' <param name="cFlfw_m">返回的文件夹范围，用逗号连接</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWj1SqlComm_2(ByVal cCurWjfl As String, ByVal cFlfw_m As String) As String
        ' Same as the three-argument overload with no table prefix before wjfl.
        Return GetWj1SqlComm_2(cCurWjfl, cFlfw_m, "")
    End Function
    Public Shared Function GetWj1SqlComm_2(ByVal cCurWjfl As String, ByVal cFlfw_m As String, ByVal cTbPre As String) As String
        Dim cResult As String = ""
        ' cTbPre such as "a." qualifies the column as "a.wjfl" for joined queries.
        Dim cWjfl As String = cTbPre & "wjfl"
        Dim aFlfw() As String = StrToArr(cFlfw_m, False)
        ' According to the summary, cFlfw_m is a comma-separated list of folder codes. With no
        ' current folder, the base condition wjfl<>'zzzzzz' is extended with one exclusion per
        ' listed code. "400,403" adds ','+wjfl Not Like '%,400%' Escape '$' and the same for 403.
        If cCurWjfl = "" Then '无文件夹的查询条件
            cResult = cWjfl & "<>'zzzzzz'"
            If Not aFlfw Is Nothing AndAlso aFlfw.Length > 0 Then
                For i = 0 To aFlfw.Length - 1
                    Dim cWjfl_like As String = "," & aFlfw(i)
                    cResult = cResult & " AND ','+" & cWjfl & " Not Like '%" & z_ChecLikeStri(cWjfl_like, "$"c) & "%' Escape '$'"
                Next
            End If
        Else
            ' Prefixing wjfl with a comma makes ",code" match only at the start of an entry in the
            ' stored list. The pattern has no closing bound, so ",40" also matches an entry "401".
            Dim cWjfl_like As String = "," & cCurWjfl
            cResult = "','+" & cWjfl & " Like '%" & z_ChecLikeStri(cWjfl_like, "$"c) & "%' Escape '$'"
            If Not aFlfw Is Nothing AndAlso aFlfw.Length > 0 Then
                For i = 0 To aFlfw.Length - 1
                    ' Only listed codes beginning with the current code are excluded. For current
                    ' "40" and list "401,500", rows in 401 are removed and 500 is ignored.
                    If aFlfw(i).IndexOf(cCurWjfl) = 0 Then '当前文档具有文件夹二级以上权限
                        cWjfl_like = "," & aFlfw(i)
                        cResult = cResult & " AND ','+" & cWjfl & " Not Like '%" & z_ChecLikeStri(cWjfl_like, "$"c) & "%' Escape '$'"
                    End If
                Next
            End If
        End If
        Return cResult
    End Function

    Public Shared Sub ModiTableKey(ByVal cTbName As String, ByVal oTable As DataTable, _
                                   ByVal cBmc_new As String, ByRef nUniqueNum As Long)
        ' A zero counter is seeded from UniqueLong. Because the counter is ByRef, the caller can
        ' pass the updated value into the next call and keys stay distinct across tables.
        If nUniqueNum = 0 Then
            nUniqueNum = UniqueLong()
        End If
        Dim Keyfield As String = ""
        ' Only wj1b, wj1d (uniquekey) and wj2 (bkey) get a key column name. The comparisons are
        ' lower-cased, so the table name is matched regardless of case.
        If cTbName.ToLower = "wj1b" OrElse cTbName.ToLower = "wj1d" Then
            Keyfield = "uniquekey"
        ElseIf cTbName.ToLower = "wj2" Then
            Keyfield = "bkey"
        End If
        For Each r1 As DataRow In oTable.Rows
            ' The counter is advanced before use, so the first row gets seed+1. Every row also
            ' gets the new bmc.
            nUniqueNum += 1
            Dim bkey1 As String = UniqueStr2(nUniqueNum)
            r1("bmc") = cBmc_new
            r1(Keyfield) = bkey1
        Next
        ' AcceptChanges leaves the rewritten rows Unchanged, so the new keys and bmc are treated
        ' as original values, not as edits to send back.
        oTable.AcceptChanges()
    End Sub
#End Region

    ''' <summary>
    ''' 生成查询数据的SQL命令
    ''' </summary>
    ''' <param name="enSjkType"></param>
    ''' <param name="cWj1Name1">本地数据表名</param>
    ''' <param name="cFieldList1">语句中，数据字段列表，"*"含所有字段</param>
    ''' <param name="cWher_sql">条件语句，前不含Where</param>
    ''' <param name="cSortFd_jh">排序字段，格式">LocalRqsj1DESC~,~<WJ1_Ttbxrq1ASC"，"*"系统确定</param>
    ''' <param name="nStart"></param>
    ''' <param name="nEnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWj1SqlComm_00(ByVal enSjkType As Enums.SjkTYpe, ByVal cWj1Name1 As String, ByVal cFieldList1 As String, _
    ByVal cWher_sql As String, _
    ByVal cSortFd_jh As String, _
    ByVal nStart As Integer, ByVal nEnd As Integer) As String
        Dim cResult As String
        ' The sdf type pages with OFFSET/FETCH in GetWj1SqlComm_0s. Every other type pages with
        ' TOP and a NOT IN subquery.
        If enSjkType = Enums.SjkTYpe.sdf Then
            cResult = GetWj1SqlComm_0s(cWj1Name1, cFieldList1, cWher_sql, cSortFd_jh, nStart, nEnd)
        Else
            Dim cSort_sql As String
            Dim cKeyFieldName As String
            cSort_sql = GetSqlComm_Sort(cWj1Name1, cFieldList1, cSortFd_jh)
            ' Tables whose name ends in C are keyed by UniqueKey and others by RQSJ. This matches
            ' the default sort column chosen in GetSqlComm_Sort.
            If cWj1Name1.Substring(cWj1Name1.Length - 1).ToUpper = "C" Then
                cKeyFieldName = "UniqueKey"
            Else
                cKeyFieldName = "RQSJ"
            End If
            Dim cTopComm As String
            ' nStart and nEnd are 1-based and inclusive, so rows 21–40 give TOP (20). " Where " is
            ' always emitted, so cWher_sql must be a non-empty condition.
            Dim nTopVal As Integer = nEnd - nStart + 1
            cTopComm = GetTopSqlComm(enSjkType, nTopVal)
            If nStart = 1 Then '第一段
                cResult = "Select " & cTopComm & " " & cFieldList1 & " From " & cWj1Name1 _
                  & " Where " & cWher_sql & " ORDER BY " & cSort_sql
            Else
                ' The inner query selects the keys of the first nStart-1 rows with the same filter
                ' and order, and the outer query takes the next page from the remaining rows. For
                ' rows 21–40 both TOP values are 20. The page is correct only if the key is unique
                ' and the sort order is stable.
                Dim cTopComm2 As String = GetTopSqlComm(enSjkType, nStart - 1)
                Dim cSelCommand2 As String = "Select " & cTopComm2 & " " & cKeyFieldName & " From " & cWj1Name1 _
                       & " Where " & cWher_sql & " ORDER BY " & cSort_sql
                cResult = "Select " & cTopComm & " " & cFieldList1 & " From " & cWj1Name1 _
                    & " Where (" & cWher_sql & ") AND (" & cKeyFieldName & " NOT IN (" & cSelCommand2 & "))" _
                    & " ORDER BY " & cSort_sql
            End If
        End If
        Return cResult
    End Function

    Private Shared Function GetWj1SqlComm_0s(ByVal cWj1Name1 As String, ByVal cFieldList1 As String, _
        ByVal cWher_sql As String, _
        ByVal cSortFd_jh As String, _
        ByVal nStart As Integer, ByVal nEnd As Integer) As String

        Dim cResult As String
        Dim cSort_sql As String
        cSort_sql = GetSqlComm_Sort(cWj1Name1, cFieldList1, cSortFd_jh)
        Dim nTopVal, nStart2 As Integer
        ' Converts the 1-based inclusive range into zero-based OFFSET and a row count: rows 21–40
        ' give OFFSET 20 ROWS FETCH NEXT 20 ROWS ONLY.
        nTopVal = nEnd - nStart + 1
        nStart2 = nStart - 1
        cResult = "Select " & cFieldList1 & " From " & cWj1Name1 _
            & " Where " & cWher_sql & " ORDER BY " & cSort_sql _
            & " OFFSET " & nStart2.ToString & " ROWS FETCH NEXT " & nTopVal.ToString & " ROWS ONLY"
        Return cResult
    End Function

    ''' <summary>
    ''' 返回语句:"RQSJ<WJ1_Ttbxrq1DESC"
    ''' </summary>
    ''' <param name="cSortFd_jh">"~,~"连接的用户选择的排序内容，格式：RQSJ>FILENAMES"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSqlComm_Sort(ByVal cWj1Name1 As String, ByVal cFieldList1 As String, ByVal cSortFd_jh As String) As String
        Dim cResult As String
        Dim struSort As struGridSort = BpxzdToSort(cSortFd_jh)
        ' With an explicit field list, the sort column is kept only if " name," occurs in "
        ' list,". "rqsj, filenames" contains " filenames,", but "rqsj,filenames" does not, so
        ' fields after the first must follow a space.
        If struSort.cColName <> "" AndAlso cFieldList1.Trim <> "*" Then '条件检测查询语句中是否含有排序字段，如果没有，则把cColName清除
            Dim cSortField As String = " " & struSort.cColName & ","
            Dim cFieldList As String = " " & cFieldList1.Trim & ","
            If cFieldList.IndexOf(cSortField, StringComparison.CurrentCultureIgnoreCase) < 0 Then  '没有排序字段
                struSort.cColName = ""
            End If
        End If
        ' With no usable sort column, the default is descending by uniquekey for tables ending in
        ' C and by rqsj otherwise.
        If struSort.cColName = "" Then '默认排序方式
            If cWj1Name1.Substring(cWj1Name1.Length - 1).ToUpper = "C" Then
                struSort.cColName = "uniquekey"
            Else
                struSort.cColName = "rqsj"
            End If
            struSort.nSortDirection = System.ComponentModel.ListSortDirection.Descending
        End If
        If struSort.nSortDirection = System.ComponentModel.ListSortDirection.Ascending Then
            cResult = struSort.cColName & " ASC"
        Else
            cResult = struSort.cColName & " DESC"
        End If
        Return cResult
    End Function
#Region "取组权限信息"

#Region "取权限代号/串"
    ''' <summary>
    ''' 返回用户密码中的权限代码.当用户密码为空时返回-1
    ''' </summary>
    ''' <param name="cRqsj1">日期时间：20080808090807032_0</param>
    ''' <returns></returns>
    ''' <remarks>用户密码为空：返回：0,暂不检查cRqsj1.Length小于20的情况
    ''' 默认 _2,即首先是本人权限
    ''' </remarks>
    Public Shared Function z_GetWjnrQx(ByVal cRqsj1 As String) As Integer
        Dim nQx_dh_2 As Integer = 2
        ' Nothing or text shorter than two characters gives 0.
        If cRqsj1 Is Nothing OrElse cRqsj1.Length < 2 Then Return 0

        ' Only a single trailing digit after "_" is read: "..._2" gives 2, "..._x" gives 0 through
        ' Val, and text with no "_" before its last character gives 0.
        If cRqsj1.Substring(cRqsj1.Length - 2, 1) = "_" Then
            nQx_dh_2 = Val(cRqsj1.Substring(cRqsj1.Length - 1))
        Else
            nQx_dh_2 = 0
        End If
        Return nQx_dh_2
    End Function

    ''' <summary>
    ''' 在日期时间后加上下划线及权限代号，以在传输数据中，达到权限识别
    ''' </summary>
    ''' <param name="cRqsj"></param>
    ''' <param name="nWjnrQx">权限代号,通常为2(等于本人)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>8.22:加密日期时间的开头部分，不赋明码</history>
    Public Shared Function z_RqsjEncry(ByVal cRqsj As String, ByVal nWjnrQx As Integer) As String
        Try
            Dim nMaxLong As Long = 9
            Dim cPre As Char = "D"c
            ' The first five characters are kept as they are. The rest gets a "D" prefix and is
            ' parsed as hexadecimal, so it must contain only hex digits.
            Dim cTime As String = CStr(cPre) & cRqsj.Substring(5)
            Dim lTime As Long = Convert.ToInt64(cTime, 16)
            Dim lTime2 As Long
            Dim lTime_y As Long
            ' The parsed number is split into quotient and remainder by 9, and their decimal
            ' digits are joined and written back in hex. For "0000012": "D12" is 3346, which gives
            ' 371 remainder 7, then "3717", then "E85", so the result is "00000E85_2".
            lTime2 = Math.DivRem(lTime, nMaxLong, lTime_y)
            Dim cTimeA As String = lTime2.ToString & lTime_y.ToString

            Dim cTimeNew As String = Hex(Val(cTimeA))
            Dim cResult As String = cRqsj.Substring(0, 5) & cTimeNew & "_" & nWjnrQx.ToString
            Return cResult
        Catch ex As Exception
            ' Any parse or length failure keeps the original text and appends "__" plus the code.
            ' z_GetWjnrQx still reads the code, because the second-to-last character is "_".
            Return cRqsj & "__" & nWjnrQx.ToString
        End Try
    End Function
#End Region


#End Region

    Public Shared Function z_XxkIsFull(ByVal nXxkDataCount As String) As Enums.XxkIsFull
        ' The count arrives as a String and is converted implicitly for each comparison, so
        ' non-numeric text throws. Bands: up to 899 NoFull, 900–999 NearFull, 1000–2199 IsFull,
        ' 2200 and above OverFull.
        If nXxkDataCount < 900 Then
            Return Enums.XxkIsFull.NoFull
        ElseIf nXxkDataCount < 1000 Then
            Return Enums.XxkIsFull.NearFull
        ElseIf nXxkDataCount < 2200 Then
            Return Enums.XxkIsFull.IsFull
        Else
            Return Enums.XxkIsFull.OverFull
        End If
    End Function

    ''' <summary>
    ''' 返回是否超长(长于数据结构定义的长度)
    ''' </summary>
    ''' <param name="oWj1Row"></param>
    ''' <param name="oWj1bTable"></param>
    ''' <returns></returns>
    ''' <remarks>wj1b有分字段长度定义，宏定义是：wj1_Cbxxj1 标题摘要，wj1_Ccyry1 ...，evrerel_zzr(摘要作者)，
    ''' wj1_Cbmc 本地表名称，wj1_Cgjz 关联信息，wj1/2_Czysm 原始URL</remarks>
    Public Shared Function z_ChecFdLen_wj1(ByVal oWj1Row As DataRow, ByVal oWj1bTable As DataTable) As Boolean
        Dim bResult As Boolean = False
        Dim cFieldName As String
        ' Each wj1b row whose sx_zd starts with WJ1_C and names a column of the row is checked
        ' against the length sx_cd. Only over-long values are written back, trimmed and cut. With
        ' sx_cd 10, a 12-character value keeps its first 10 characters.
        For Each rowb1 As DataRow In oWj1bTable.Rows
            cFieldName = rowb1("sx_zd").Trim
            If cFieldName.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) Then
                If oWj1Row.Table.Columns.Contains(cFieldName) Then
                    Dim cValue As String = oWj1Row.Item(cFieldName).ToString.Trim
                    If cValue.Length > rowb1("sx_cd") Then
                        oWj1Row.Item(cFieldName) = cValue.Substring(0, rowb1("sx_cd"))
                        If bResult = False Then
                            bResult = True
                        End If
                    End If
                End If
            End If
        Next
        ' True when at least one field was shortened. The row has then been changed in place.
        Return bResult
    End Function

#Region "其它单项"
    '写出的是like表达式的转换式,"$"c为转译符,
    Public Shared Function z_ChecLikeStri(ByVal cKeyStri As String, ByVal cEscaChar As Char) As String
        Dim cResult As String = cKeyStri
        ' The escape character is doubled first, so the escapes added next are not doubled again:
        ' "a$b_c" becomes "a$$b$_c". The result is meant for a LIKE with the same Escape
        ' character.
        cResult = cResult.Replace(cEscaChar, cEscaChar & cEscaChar)
        Dim cSjzf() As Char = {"%"c, "_"c, "["c}
        For i = 0 To cSjzf.Length - 1
            cResult = cResult.Replace(cSjzf(i), cEscaChar & cSjzf(i))
        Next
        Return cResult
    End Function

    Public Shared Function z_GetNoInBmc_all() As String
        ' A quoted, comma-separated list ready to be placed inside an SQL IN (...) clause.
        Return "'001','998','999','403'"
    End Function

    Public Shared Sub z_AddWJ1_Cbxm(ByVal oWj1Table As DataTable, ByVal cBxm As String)
        ' A Nothing or empty table is left unchanged, and the column is not added.
        If oWj1Table Is Nothing OrElse oWj1Table.Rows.Count <= 0 Then Exit Sub

        If Not oWj1Table.Columns.Contains("WJ1_Cbxm") Then
            Dim oColumn As New DataColumn("WJ1_Cbxm", GetType(String))
            oWj1Table.Columns.Add(oColumn)
        End If
        For Each r1 As DataRow In oWj1Table.Rows
            r1("WJ1_Cbxm") = cBxm
        Next
        ' AcceptChanges keeps the filled-in column from appearing as pending edits.
        oWj1Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' 分解检索条件中的信息，同Sj4Form_M.z_GetJstjVal
    ''' </summary>
    ''' <param name="cJstj_jh"></param>
    ''' <param name="nJstj1"></param>
    ''' <param name="cJszd1"></param>
    ''' <param name="nJsgx1"></param>
    ''' <param name="cJsnr1"></param>
    ''' <param name="cJsnr2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_GetJstjVal(ByVal cJstj_jh As String, ByRef nJstj1 As Integer, ByRef cJszd1 As String, ByRef nJsgx1 As Integer, _
                                           ByRef cJsnr1 As String, ByRef cJsnr2 As String) As Boolean
        Dim bResult As Boolean = True
        Dim cFgf1 As String = "~,~"
        Dim cRest As String
        Try
            cRest = cJstj_jh
            ' Field order is nJstj1, cJszd1, nJsgx1, cJsnr1 and cJsnr2, the same values
            ' GetWj1SqlComm_tj takes, e.g. "2~,~WJDJ~,~3~,~A~,~B". Val turns a non-numeric first
            ' field into 0, which makes GetWj1SqlComm_tj return False.
            nJstj1 = Val(GetFgfLeft(cRest, cFgf1))
            cRest = GetFgfRight(cRest, cFgf1)
            cJszd1 = GetFgfLeft(cRest, cFgf1)
            cRest = GetFgfRight(cRest, cFgf1)
            nJsgx1 = Val(GetFgfLeft(cRest, cFgf1))
            cRest = GetFgfRight(cRest, cFgf1)
            cJsnr1 = GetFgfLeft(cRest, cFgf1)
            ' cJsnr2 takes everything after the fourth separator, so it may itself contain "~,~".
            ' Without a fourth separator it is empty.
            If cRest.IndexOf(cFgf1) >= 0 Then
                cJsnr2 = GetFgfRight(cRest, cFgf1)
            Else
                cJsnr2 = ""
            End If
        Catch ex As Exception
            ' On an exception the ByRef outputs assigned before the failure keep their new values.
            bResult = False
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' 检测按rqsj的远程查询
    ''' </summary>
    ''' <param name="cBmc">本地表名</param>
    ''' <param name="cRqsj_jh">WJ1_Ctbxrq1in ("1","2")</param>
    ''' <param name="oWj1bView"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWj1SqlComm_rqsj(ByVal cBmc As String, ByVal cRqsj_jh As String, _
                                              ByVal oWj1bView As DataView) As String
        Dim cWj1Fieldlist As String = DataBase.Wj1FieldList(oWj1bView)
        Dim cWj1Name As String = "wj1_" & cBmc
        ' cRqsj_jh is inserted verbatim inside IN (...), so the caller must supply an already
        ' quoted, comma-separated list.
        Dim cSelectCommand As String = "Select " & cWj1Fieldlist & " From " & cWj1Name & " Where rqsj IN (" & cRqsj_jh & ")"
        Return cSelectCommand
    End Function

    ''' <summary>
    ''' 返回Sql命令中的条件(不含Where)
    ''' </summary>
    ''' <param name="cSqlCommand"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWherRight(ByVal cSqlCommand As String) As String
        Dim cZfc As String = " Where "
        Dim n1 As Integer = cSqlCommand.IndexOf(cZfc, StringComparison.CurrentCultureIgnoreCase)
        ' Takes everything after the first " Where ", ignoring case, including any ORDER BY.
        ' "Select * From t Where a=1 Order By b" gives "a=1 Order By b".
        If n1 < 0 Then Return ""
        Return cSqlCommand.Substring(n1 + cZfc.Length)
    End Function

    ''' <summary>
    ''' 从cCommandStr中提取本地表名
    ''' </summary>
    ''' <param name="cCommandStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_GetBmc(ByVal cCommandStr As String) As String
        Dim cBmc As String
        ' Tries, in order: the whole text as a three-digit code, the text before the first "~,~",
        ' attachment paths, and then SQL shapes. The first match wins.
        If cCommandStr = "" Then Return ""
        If z_IsBmc(cCommandStr) Then Return cCommandStr
        '否则是存储过程字符串Select ...~,~C:\h/
        Dim n1 As Integer = cCommandStr.IndexOf("~,~")
        If n1 > 0 Then
            Dim bmc1 As String = cCommandStr.Substring(0, n1)
            If z_IsBmc(bmc1) Then
                Return bmc1
            End If
        End If

        ' Quoted literals are stripped so that keywords inside string values cannot match. The
        ' Insert and "Where bmc='" tests below read the original text because they need the quoted
        ' value.
        Dim cSql As String = ExtractFromSQL(cCommandStr, 2)
        Try
            Dim cSqlPath As String = cSql.Replace("/", "\")
            ' Slashes are normalised, and the segment after the last "\Slwl_fj\Ljwj_" up to the
            ' next backslash is returned. "...\Slwl_fj\Ljwj_001\a.doc" gives "001".
            Dim cFjRight As String = GetLastFgfRight(cSqlPath, "\Slwl_fj\Ljwj_")
            If cFjRight.Length > 0 Then
                If cFjRight.IndexOf("\") > 0 Then
                    cBmc = GetFgfLeft(cFjRight, "\")
                Else
                    cBmc = cFjRight
                End If
                Return cBmc
            End If

            Dim cAlTb As String = "Alter Table wj1_"
            Dim n2 As Integer = cSql.IndexOf(cAlTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 = 0 Then
                ' Each statement form must start at index 0, and the three characters after "wj1_"
                ' are taken as the code.
                cBmc = cSql.Substring(n2 + cAlTb.Length, 3) : Return cBmc
            End If

            Dim cUpTb As String = "Update wj1_"
            n2 = cSql.IndexOf(cUpTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 = 0 Then
                cBmc = cSql.Substring(n2 + cUpTb.Length, 3) : Return cBmc
            End If

            Dim cInTb As String = "Insert Into wj1_"
            n2 = cSql.IndexOf(cInTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 = 0 Then
                cBmc = cSql.Substring(n2 + cInTb.Length, 3) : Return cBmc
            End If

            Dim cDeTb As String = "Delete From wj1_"
            n2 = cSql.IndexOf(cDeTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 = 0 Then
                cBmc = cSql.Substring(n2 + cDeTb.Length, 3) : Return cBmc
            End If

            Dim cSeTb As String = " From wj1_"
            n2 = cSql.IndexOf(cSeTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 > 0 And cSql.IndexOf("Select ", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                cBmc = cSql.Substring(n2 + cSeTb.Length, 3) : Return cBmc
            End If

            If cSql.IndexOf("Insert Into ", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                ' For an INSERT whose column list ends with "bmc", the code is taken from three
                ' characters just before the closing "')". The literal is used only for its length
                ' of 5: "... bmc) Values (..., '001')" gives "001".
                n2 = cCommandStr.IndexOf(") ", StringComparison.CurrentCultureIgnoreCase)
                cInTb = "002')"
                If n2 > 3 And cCommandStr.Substring(n2 - 3, 3).ToUpper = "BMC" Then
                    cBmc = cCommandStr.Substring(cCommandStr.Length - cInTb.Length, 3) : Return cBmc
                End If
            End If

            Dim cWhTb As String = " Where bmc='"
            n2 = cCommandStr.IndexOf(cWhTb, StringComparison.CurrentCultureIgnoreCase)
            If n2 > 0 Then
                If cSql.IndexOf("Update ", StringComparison.CurrentCultureIgnoreCase) = 0 _
                OrElse cSql.IndexOf("Delete ", StringComparison.CurrentCultureIgnoreCase) = 0 _
                OrElse cSql.IndexOf("Select ", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                    ' Reads the three characters after " Where bmc='" in the original command, for
                    ' UPDATE, DELETE or SELECT text.
                    cBmc = cCommandStr.Substring(n2 + cWhTb.Length, 3) : Return cBmc
                End If
            End If
        Catch ex As Exception
        End Try
        ' Any exception in the checks above, such as a Substring running past the end, also ends
        ' here with an empty string.
        Return ""
    End Function

    '是否是本地表名（项目代号）：三位数字，如"001"
    Private Shared Function z_IsBmc(ByVal cText As String) As Boolean
        ' Like "###" accepts exactly three digits. "01" and "0012" are rejected.
        Return cText Like "###"
    End Function

#End Region

#Region "取附件文件信息 cRelaFiles/GetRelaFj"
    Public Shared Function GetRelaFiles(ByVal cSourcePath As String, ByVal nFlag As Integer) As String
        Dim cResult As String = ""
        Dim cFgf1 As String = "~,~"
        Dim cFile As String
        ' A missing folder gives an empty string. Files are listed recursively, one per
        ' CRLF-terminated line, relative to cSourcePath.
        If System.IO.Directory.Exists(cSourcePath) Then
            Dim aFjFile() As String = System.IO.Directory.GetFiles(cSourcePath, "*.*", SearchOption.AllDirectories)
            If Not aFjFile Is Nothing AndAlso aFjFile.Length > 0 Then
                ' The cut assumes cSourcePath has no trailing backslash; with one, the first
                ' character of each relative path would be lost.
                Dim nFjLen As Integer = (cSourcePath & "\").Length
                For i = 0 To aFjFile.Length - 1
                    cFile = aFjFile(i)
                    If nFlag = 0 Then
                        cResult = cResult & cFile.Substring(nFjLen) & vbCrLf
                    Else '取附件文件时间
                        Dim TimeC As Date = IO.File.GetCreationTime(cFile)
                        Dim TimeW As Date = IO.File.GetLastWriteTime(cFile)
                        ' Uses whichever of creation and last-write time is later. A copied file
                        ' can have a creation time after its write time.
                        Dim relaTimeW As Date = IIf(TimeC > TimeW, TimeC, TimeW)
                        cResult = cResult & cFile.Substring(nFjLen) & cFgf1 & DateToStr_s(relaTimeW) & vbCrLf
                    End If
                Next
            End If
        End If
        Return cResult
    End Function

    Public Shared Function GetRelaFj(ByVal aFjPath() As String, ByVal nFlag As Integer) As String
        Dim cResult As String = ""
        If aFjPath Is Nothing OrElse aFjPath.Length <= 0 Then Return ""
        Dim cFjDirName As String = "\Slwl_fj\"
        ' The cut position comes from the first path only and is applied to every path, so all
        ' paths must have the same prefix length up to "\Slwl_fj\".
        Dim n1 As Integer = aFjPath(0).LastIndexOf(cFjDirName, StringComparison.CurrentCultureIgnoreCase)
        If n1 < 0 Then Return ""
        Dim n2 As Integer = n1 + cFjDirName.Length

        Dim cFgf1 As String = "~,~"
        Dim cFgf2 As String

        Dim aFjFile() As String
        For Each value1 As String In aFjPath
            If Not value1 Is Nothing AndAlso value1 <> "" AndAlso System.IO.Directory.Exists(value1) Then
                ' A folder too short to hold more than four characters past "\Slwl_fj\" ends the
                ' whole call with an empty string, discarding lines already collected.
                If value1.Length <= n2 + 4 Then
                    Return ""
                End If
                aFjFile = System.IO.Directory.GetFiles(value1, "*.*", SearchOption.AllDirectories)
                If Not aFjFile Is Nothing AndAlso aFjFile.Length > 0 Then
                    Dim cFjFile As String
                    For i = 0 To aFjFile.Length - 1
                        cFjFile = aFjFile(i).Substring(n2)
                        If nFlag = 0 Then
                            cResult = cResult & cFjFile & vbCrLf
                        Else
                            '取附件文件时间
                            Dim TimeC As Date = IO.File.GetCreationTime(aFjFile(i))
                            Dim TimeW As Date = IO.File.GetLastWriteTime(aFjFile(i))
                            Dim relaTimeW As Date = IIf(TimeC > TimeW, TimeC, TimeW)
                            cFgf2 = cFjFile & cFgf1 & DateToStr_s(relaTimeW)
                            cResult = cResult & cFgf2 & vbCrLf
                        End If
                    Next
                End If
            End If
        Next
        Return cResult
    End Function
#End Region

#Region "从用户名和密码，查询组代号"
    Public Shared Function GetGroupId_CommStr(ByVal cYhName1 As String, ByVal cAccessMm1 As String) As String
        ' The inner join drops users whose GroupId has no row in YhzCode, so they yield no rows.
        ' Quotes in both inputs are doubled.
        Return "Select a.GroupId From YhCode a " _
            & "Inner Join YhzCode b On a.GroupId=b.GroupId " _
            & " Where a.Yhname='" & If(cYhName1, "").Replace("'", "''") _
            & "' and a.AccessMm='" & If(cAccessMm1, "").Replace("'", "''") & "' and a.IsForbid_i=0"
    End Function
#End Region

#Region "表头Select命令片段"
    Public Shared Function GetTopSqlComm(ByVal nSjkType As Enums.SjkTYpe, ByVal nTopVal As Integer) As String
        ' nSjkType is not read. Every type gets the parenthesised form, e.g. 20 gives "Top (20)".
        Return "Top (" & nTopVal.ToString & ")"
    End Function
#End Region

#Region "检测表是否存在的命令"
    ''' <summary>
    ''' 返回SqlServer中表是否存在的命令
    ''' </summary>
    ''' <param name="cTbName">空时返回所有表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TbExist_CommStr(ByVal cTbName As String) As String
        Dim cResult As String
        ' Nothing also equals "" in a VB string comparison, so both count every table. A given
        ' name is inserted between quotes without escaping.
        If cTbName = "" Then
            cResult = "SELECT Count(*) FROM INFORMATION_SCHEMA.Tables"
        Else
            cResult = "SELECT Count(*) FROM INFORMATION_SCHEMA.Tables WHERE (Table_name = '" & cTbName & "') "
        End If
        Return cResult
    End Function
#End Region

#Region "Access查询命令转换为sql(存储过程)查询命令"
    ''' <summary>
    ''' 将VFP的查询命令转换为一个Sqlserver兼容的更新命令片段
    ''' </summary>
    ''' <param name="cSqlCommand"></param>
    ''' <param name="cPar_Zdmc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SqlCommVfpToMdf(ByVal cSqlCommand As String, ByRef cPar_Zdmc As String) As String
        Dim cZf1 As String = " Set "
        ' Field name is the text between the first " Set " and the next "=". For "Update t Set
        ' wjnr = ? Where id=1" cPar_Zdmc becomes "@wjnr" and the result is "Update t Set wjnr
        ' =@wjnr Where id=1".
        Dim n1 As Integer = cSqlCommand.IndexOf(cZf1, StringComparison.CurrentCultureIgnoreCase)
        If n1 < 0 Then Return cSqlCommand

        Dim cSql1 As String = cSqlCommand.Substring(n1 + cZf1.Length)
        Dim n2 As Integer = cSql1.IndexOf("=")
        If n2 < 0 Then Return cSqlCommand
        Dim cFieldName As String = cSql1.Substring(0, n2).Trim
        cPar_Zdmc = "@" & cFieldName

        Dim cZf3 As String = "= ?"
        n1 = cSqlCommand.IndexOf(cZf3)
        If n1 < 0 Then
            cZf3 = "=?"
            n1 = cSqlCommand.IndexOf(cZf3)
        End If
        ' Without "= ?" or "=?" the command is returned unchanged, even though cPar_Zdmc has
        ' already been set.
        If n1 < 0 Then Return cSqlCommand

        Dim cResult As String = cSqlCommand.Substring(0, n1 + 1) & cPar_Zdmc & cSqlCommand.Substring(n1 + cZf3.Length)
        Return cResult
    End Function
#End Region

#Region "获取指定的wj2文件夹分类范围"
    ''' <summary>
    ''' 删除wj2中文件夹代码在aFlfw_m中的记录，aFlfw_m是以逗号分开的文件夹代码
    ''' </summary>
    ''' <param name="oWj2Table"></param>
    ''' <param name="cFlfw_m">如400，,403,</param>
    ''' <remarks></remarks>
    Public Shared Sub GetWj2_flfw(ByVal oWj2Table As DataTable, ByVal cFlfw_m As String)
        ' Row matching uses the same ",code" prefix rule as GetWj1SqlComm_2. Select skips rows
        ' already marked Deleted, so a row matched by two codes is deleted once.
        Dim aFlfw() As String = StrToArr(cFlfw_m, False)
        If Not aFlfw Is Nothing AndAlso aFlfw.Length > 0 Then
            For i = 0 To aFlfw.Length - 1
                Dim cWjfl_like As String = "," & aFlfw(i)
                Dim cFilter As String = "','+wjfl Like '%" & cWjfl_like & "%'"
                Dim aRow() As DataRow = oWj2Table.Select(cFilter)
                If Not aRow Is Nothing AndAlso aRow.Length > 0 Then
                    For j = 0 To aRow.Length - 1
                        aRow(j).Delete()
                    Next
                End If
            Next
            ' AcceptChanges turns the Deleted rows into removed rows, so they are dropped from the
            ' table and not sent as deletes.
            oWj2Table.AcceptChanges()
        End If
    End Sub
#End Region

    Public Shared Function ExtractFromSQL(ByVal cCommand As String, ByVal nFlag As Integer) As String
        Dim cResult As String = ""
        ' nFlag 1 keeps each quoted literal with its quotes, and nFlag 2 keeps only the text
        ' outside quotes; other values give "". For "a='x' b='y'", flag 1 gives "'x''y'" and flag
        ' 2 gives "a= b=". An unmatched quote clears the whole result.
        If nFlag < 1 OrElse nFlag > 2 Then Return cResult
        Do
            Dim n1 As Integer = cCommand.IndexOf("'")
            Dim n2 As Integer
            If n1 >= 0 Then
                n2 = cCommand.IndexOf("'", n1 + 1)
                If n2 < 0 Then
                    cResult = ""
                    Exit Do
                End If
            End If
            If nFlag = 1 Then '取单引弧中的文字
                If n1 < 0 Then Exit Do
                cResult = cResult & cCommand.Substring(n1, n2 + 1 - n1)
            Else '去单引弧中的文字
                If n1 < 0 Then
                    cResult = cResult & cCommand
                    Exit Do
                End If
                cResult = cResult & cCommand.Substring(0, n1)
            End If
            ' After each literal the loop continues on the text after its closing quote and stops
            ' when nothing follows.
            If cCommand.Length > n2 + 1 Then
                cCommand = cCommand.Substring(n2 + 1)
            Else
                Exit Do
            End If
        Loop
        Return cResult
    End Function

    ''' <summary>
    ''' 检测权限是否包含指定的输出范围
    ''' </summary>
    ''' <param name="cXxklj">输出的目标库路径</param>
    ''' <param name="cOutputQx">用户权限中的输出范围，格式：\Data\2010库\子信息库\999库;C:\</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_hasOutputQx(ByVal cXxklj As String, ByVal cOutputQx As String) As Boolean
        ' Nothing means no restriction and allows everything. An empty or all-blank string yields
        ' no paths and returns False.
        If cOutputQx Is Nothing Then Return True

        Dim aPath() As String = Nothing
        Dim nPCount As Integer = 0 '路径数
        Dim cFzf As String = ";"
        Dim cString1 As String = cOutputQx
        ' Splits on ";" and trims each part, skipping blank parts, so "\Data\A; ;C:\" gives two
        ' entries.
        Do
            Dim nFzf As Integer = cString1.IndexOf(cFzf)
            If nFzf >= 0 Then
                Dim cFgfL As String = GetFgfLeft(cString1, cFzf)
                If Not cFgfL Is Nothing AndAlso cFgfL.Trim <> "" Then
                    ReDim Preserve aPath(nPCount)
                    aPath(nPCount) = cFgfL.Trim
                    nPCount = nPCount + 1
                End If
                Dim cFgfR As String = GetFgfRight(cString1, cFzf)
                If cFgfR Is Nothing OrElse cFgfR.Trim = "" Then Exit Do
                cString1 = cFgfR
            Else
                If cString1.Trim = "" Then Exit Do
                ReDim Preserve aPath(nPCount)
                aPath(nPCount) = cString1.Trim
                nPCount = nPCount + 1
                Exit Do
            End If
        Loop
        If aPath Is Nothing OrElse aPath.Length <= 0 Then Return False
        For i = 0 To aPath.Length - 1
            ' Each entry is tested as a case-insensitive substring anywhere in the target path, so
            ' an entry "C:\" allows any path that contains it.
            If cXxklj.IndexOf(aPath(i), StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 检测表cTbName1是否存在
    ''' </summary>
    ''' <param name="oXxkTables1"></param>
    ''' <param name="cTbName1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TbExist_n(ByVal oXxkTables1 As DataTable, ByVal cTbName1 As String) As Boolean
        ' The name is placed between quotes in the filter expression without escaping. Any
        ' matching row counts as existing.
        Dim aRow() As DataRow = oXxkTables1.Select("Table_Name = '" & cTbName1 & "'")
        If Not aRow Is Nothing AndAlso aRow.Length > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' 执行附件操作，并返加操作信息(复制、移动、删除)
    ''' </summary>
    ''' <param name="enXmQx">项目权限:0无,同组或隐含全部,2本人,3复制附件最大，移动有限制 4对所有资料有完全的附件移动及删除权限;</param>
    ''' <param name="cFjOper_jh">"源文件路径~,~目标文件路径"</param>
    ''' <param name="nDetail">操作代号：DeleteFile、DeleteFolder、RenameFile、RenameFolder，其余不操作</param>
    ''' <returns>返回：文件复制只传入cSouPath1,cTarPath2</returns>
    ''' <remarks>详情请参见FileSysOperation:
    ''' 如果nOper2>0,返回无意义文字,nOper2<=0,返回主要操作信息
    ''' 否则返回Nothing</remarks>
    Public Shared Function z_FjOperat1(ByVal enXmQx As Enums.XmAccessQx, _
        ByRef cFjOper_jh As String, _
        ByVal nDetail As Enums.DatumOperDetail) As String

        If cFjOper_jh Is Nothing OrElse cFjOper_jh = "" Then Return ""

        Dim cResult As String = Nothing

        ' Only the delete and rename ranges of the enum are handled. Copy and move return Nothing
        ' here and go through z_FjOperat2.
        If nDetail >= Enums.DatumOperDetail.DeleteFile AndAlso nDetail <= Enums.DatumOperDetail.DeleteFolder _
            OrElse nDetail >= Enums.DatumOperDetail.RenameFile AndAlso nDetail <= Enums.DatumOperDetail.RenameFolder Then  '删除或重命名文件、文件夹

            Dim cSouPath1 As String '源文件位置，即本地路径，格式：C:\Temp\20080511002769\Slwl_fj\Ljwj_3\fj11.doc
            Dim cTarPath2 As String  '目标文件位置，格式：C:\Program Files\
            Dim n As Integer = cFjOper_jh.IndexOf("~,~")
            If n >= 0 Then
                cSouPath1 = GetFgfLeft(cFjOper_jh, "~,~")
                cTarPath2 = GetFgfRight(cFjOper_jh, "~,~")
            Else
                cSouPath1 = cFjOper_jh
                cTarPath2 = ""
            End If

            Dim bQxOk As Boolean = False
            ' 完全 allows any path. 修改 or higher needs "\Slwl_fj\Ljwj_" after position 0. 修改自建 also
            ' needs more than four characters after that marker, so "...\Ljwj_1234" is refused and
            ' "...\Ljwj_1234\a" passes. The >= tests rely on the enum's numeric order.
            If enXmQx = Enums.XmAccessQx.完全 Then
                bQxOk = True
            ElseIf enXmQx >= Enums.XmAccessQx.修改 AndAlso cSouPath1.IndexOf("\Slwl_fj\Ljwj_", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                bQxOk = True
            ElseIf enXmQx >= Enums.XmAccessQx.修改自建 Then
                Dim n_d1 As Integer = cSouPath1.IndexOf("\Slwl_fj\Ljwj_", StringComparison.CurrentCultureIgnoreCase)
                If n_d1 > 0 AndAlso cSouPath1.Length > n_d1 + "\Slwl_fj\Ljwj_".Length + 4 Then
                    bQxOk = True
                End If
            End If

            If bQxOk = True Then
                cResult = FileSysOperation(cSouPath1, cTarPath2, nDetail, True)
            Else
                ' When refused, the ByRef input is cleared and Nothing is returned, which tells
                ' the caller that nothing was done.
                cFjOper_jh = ""
            End If
        End If
        Return cResult
    End Function

    Public Shared Function z_FjOperat2(ByVal enXmQx1 As Enums.XmAccessQx, _
                                       ByVal enXmQx2 As Enums.XmAccessQx, _
                                        ByVal cSourceF As String, _
                                        ByVal cTargetF As String, _
                                        ByVal nDetail As Enums.DatumOperDetail) As String
        Dim cResult As String = Nothing
        ' Only the copy-to-move range is handled. The target level enXmQx2 must be at least 修改自建
        ' before the source level is checked.
        If nDetail < Enums.DatumOperDetail.CopyFile OrElse nDetail > Enums.DatumOperDetail.MoveFolder Then Return Nothing
        If enXmQx2 >= Enums.XmAccessQx.修改自建 Then
            Dim bQxOk As Boolean = False
            If enXmQx1 = Enums.XmAccessQx.完全 Then
                bQxOk = True
            ElseIf enXmQx1 >= Enums.XmAccessQx.修改 AndAlso cSourceF.IndexOf("\Slwl_fj\Ljwj_", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                bQxOk = True
            ElseIf enXmQx1 >= Enums.XmAccessQx.修改自建 Then
                Dim n1 As Integer = cSourceF.IndexOf("\Slwl_fj\Ljwj_", StringComparison.CurrentCultureIgnoreCase)
                If n1 > 0 AndAlso cSourceF.Length > n1 + "\Slwl_fj\Ljwj_".Length + 4 Then
                    bQxOk = True
                End If
            ElseIf enXmQx1 >= Enums.XmAccessQx.只读 AndAlso nDetail <= Enums.DatumOperDetail.CopyFolder Then
                bQxOk = True
            End If
            If bQxOk = True Then
                cResult = FileSysOperation(cSourceF, cTargetF, nDetail, True)
            End If
        End If
        Return cResult
    End Function
End Class
