' Maps the automatic attributes of wj1Local between enuAutoValueSx codes, sx_zd column names and
' display names, and refreshes those columns on a data row. GetAutoSx holds the single table of
' pairs; AutoValSxZd reads a column name from it, optionally confirming it in a table, and
' GetEnuValue matches a column name back to its code. UpdaSqlCommand uses AutoValSxZd to find the
' user name, size and modified-date columns, writes new values into the row and returns matching
' SQL assignments, with GetLjwjSize supplying the size.
Imports System.Windows.Forms
Imports dllCommon_cj


''' <summary>
''' 自动值属性 [wj1Local]中的自动属性值名称及sx_zd属性字段名
''' </summary>
''' <remarks></remarks>
Public Class modSxAutoValue

    ''' <summary>
    ''' These constants repeat the sx_zd strings in GetAutoSx and the literals in GetEnuValue, so a
    ''' changed column name must be changed in all three places.
    ''' </summary>
    Public Structure Wj1
        Private note As String
        '[wj1Local]sx_name
        ''' <summary>
        ''' 自动生成，可手动导入/录入(文件保存的用户名称),sx_zd:WJ1_C99
        ''' 导入线程自动造[类型名称(新赋)]
        ''' </summary>
        ''' <remarks></remarks>
        Public Const yhmc As String = "WJ1_C99"
        Public Const RecnoId As String = "WJ1_C98"
        Public Const SoftZchm As String = "WJ1_Czcm"
        ''' <summary>
        ''' [文件尺寸],sx_zd=WJ1_I01
        ''' </summary>
        ''' <remarks></remarks>
        Public Const wjcc As String = "WJ1_I01"
        ''' <summary>
        ''' [自动编号],sx_zd=WJ1_I99
        ''' </summary>
        ''' <remarks></remarks>
        Public Const zdbh As String = "WJ1_I99"
        Public Const czcs As String = "WJ1_I98"
        Public Const scrq As String = "WJ1_T01"
        Public Const xgrq As String = "WJ1_T02"
        Public Const addtime As String = "WJ1_Tad"
        Public Const SoftZcTime As String = "WJ1_Tzc"


    End Structure

    ''' <summary>
    ''' Values are grouped: 13 and 14 map to WJ1_C columns, 21 to 23 to WJ1_I, and 31 to 38 to
    ''' WJ1_T, except SoftZchm (37), which maps to WJ1_Czcm; noAuto has no column.
    ''' </summary>
    Public Enum enuAutoValueSx
        noAuto = 0
        yhmc = 13
        RecnoId
        ''' <summary>
        ''' [文件尺寸],sx_zd=WJ1_I01
        ''' </summary>
        ''' <remarks></remarks>
        wjcc = 21
        zdbh
        czcs
        scrq = 31
        xgrq
        addtime = 36
        SoftZchm = 37
        SoftZcTime = 38

    End Enum
    ''' <summary>
    ''' The name argument is not used; the code comes from cSxZd alone.
    ''' </summary>
    Public Shared Function GetEnuValue(ByVal cSxMc As String, ByVal cSxZd As String) As enuAutoValueSx
        Return GetEnuValue(cSxZd)
    End Function
    ''' <summary>
    ''' 由[wj1Local]sx_zd获取其自动属性值
    ''' </summary>
    ''' <param name="cSxZd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEnuValue(ByVal cSxZd As String) As enuAutoValueSx
        ' cSxZd must be non-null and at least five characters after trimming, or Substring throws.
        ' Matching ignores case and surrounding spaces: " wj1_tad " becomes "WJ1_TAD", falls in
        ' the WJ1_T branch and gives addtime; an unmatched name stays noAuto.
        Dim nRtnEu As enuAutoValueSx = enuAutoValueSx.noAuto
        Dim cSxZdUp As String = cSxZd.ToUpper.Trim
        Select Case cSxZdUp.Substring(0, 5)
            Case "WJ1_C"
                If cSxZdUp = AutoValSxZd(enuAutoValueSx.yhmc, Nothing).ToUpper Then
                    nRtnEu = enuAutoValueSx.yhmc
                ElseIf cSxZdUp = AutoValSxZd(enuAutoValueSx.RecnoId, Nothing).ToUpper Then
                    nRtnEu = enuAutoValueSx.RecnoId
                ElseIf cSxZdUp = AutoValSxZd(enuAutoValueSx.SoftZchm, Nothing).ToUpper Then
                    nRtnEu = enuAutoValueSx.SoftZchm
                End If
            Case "WJ1_I"
                If cSxZdUp = "WJ1_I01" Then
                    nRtnEu = enuAutoValueSx.wjcc
                ElseIf cSxZdUp = AutoValSxZd(enuAutoValueSx.zdbh, Nothing).ToUpper Then
                    nRtnEu = enuAutoValueSx.zdbh
                ElseIf cSxZdUp = AutoValSxZd(enuAutoValueSx.czcs, Nothing).ToUpper Then
                    nRtnEu = enuAutoValueSx.czcs
                End If
            Case "WJ1_T"
                If cSxZdUp = "WJ1_T01" Then
                    nRtnEu = enuAutoValueSx.scrq
                ElseIf cSxZdUp = "WJ1_T02" Then
                    nRtnEu = enuAutoValueSx.xgrq
                ElseIf cSxZdUp = "WJ1_Tad".ToUpper Then
                    nRtnEu = enuAutoValueSx.addtime
                ElseIf cSxZdUp = "WJ1_Tzc".ToUpper Then
                    nRtnEu = enuAutoValueSx.SoftZcTime
                End If
        End Select
        Return nRtnEu
    End Function

    ''' <summary>
    ''' 获取 nSxEnuVal指定属性的 wj1Local标准自动sx_zd 字符串
    ''' </summary>
    ''' <param name="nSxEnuVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AutoValSxZd(ByVal nSxEnuVal As enuAutoValueSx, ByVal wj1bView As DataView) As String
        Dim cRtn As String = ""
        Dim struRtn As struAutoSx = GetAutoSx(nSxEnuVal)
        ' An empty display name means the code has no automatic column, as for noAuto, so the
        ' result is empty.
        If struRtn.sxmc.Length <= 0 Then Return cRtn

        If wj1bView Is Nothing Then
            cRtn = struRtn.sxzd
        Else
            ' Table.Select searches the whole underlying table, not only the rows the view's
            ' filter shows; the name is returned only if some row has this sx_zd.
            Dim cFind As String = "sx_zd='" & struRtn.sxzd & "'"
            Dim aRow() As DataRow = wj1bView.Table.Select(cFind)
            If aRow.GetUpperBound(0) >= 0 Then
                cRtn = struRtn.sxzd
            End If
        End If
        Return cRtn
    End Function
    Public Shared Function UpdaSqlCommand(ByVal oWj1Row As DataRow, ByVal cYhname As String) As String
        ' Each assignment is appended with a trailing ", ", so the result is empty or ends in a
        ' comma and space; each changed column is also written into oWj1Row.
        Dim cRtn As String = ""
        If cYhname IsNot Nothing Then
            Dim cXgSxZd As String = AutoValSxZd(enuAutoValueSx.yhmc, Nothing)
            If oWj1Row.Table.Columns.Contains(cXgSxZd) Then
                ' A column holding DBNull is left as it is; only a non-null value that differs
                ' from cYhname after trimming is replaced, with single quotes doubled, e.g. a'b
                ' gives WJ1_C99='a''b', .
                If oWj1Row(cXgSxZd) IsNot DBNull.Value Then
                    If oWj1Row(cXgSxZd).Trim <> cYhname Then
                        cRtn &= cXgSxZd & "='" & cYhname.Replace("'", "''") & "', "
                        oWj1Row(cXgSxZd) = cYhname
                    End If
                End If
            End If
        End If

        Dim cXg2SxZd As String = AutoValSxZd(enuAutoValueSx.wjcc, Nothing)
        If oWj1Row.Table.Columns.Contains(cXg2SxZd) _
        AndAlso oWj1Row(cXg2SxZd) IsNot DBNull.Value Then
            Dim nVal2 As Integer
            ' Reads the filenames column directly, so the table must have one whenever the size
            ' column is present and non-null.
            If oWj1Row("filenames").ToString.Length > 0 Then
                nVal2 = GetLjwjSize(oWj1Row("filenames"))
            Else
                nVal2 = 0
            End If
            If oWj1Row(cXg2SxZd) <> nVal2 Then
                cRtn &= cXg2SxZd & "=" & nVal2.ToString & ", "
                oWj1Row(cXg2SxZd) = nVal2
            End If
        End If
        Dim cXg3SxZd As String = AutoValSxZd(enuAutoValueSx.xgrq, Nothing)
        If oWj1Row.Table.Columns.Contains(cXg3SxZd) _
        AndAlso oWj1Row(cXg3SxZd) IsNot DBNull.Value Then
            ' The modified date is set to the current time whenever its column holds a value, even
            ' if nothing else changed.
            Dim dateVal As Date = Now()
            cRtn &= cXg3SxZd & "='" & namDates.DateToStr_s(dateVal) & "', "
            oWj1Row(cXg3SxZd) = dateVal
        End If

        Return cRtn
    End Function
    Public Shared Function GetLjwjSize(ByVal cFileNames As String) As Integer
        Dim nRtn As Integer = 0
        Dim strArr() As String = namArrays.StrToArr(cFileNames, False)
        Dim nCount As Integer = strArr.Length
        Dim cFgf As String = "~,~"
        ' Each entry contributes Val of the piece taken around the "~,~" separator, and a piece
        ' Val cannot read adds 0.
        For ni As Integer = 0 To nCount - 1
            Dim cFjTmp As String = namStrings.GetFgfRight(strArr(ni), cFgf)
            nRtn += Val(namStrings.GetFgfLeft(cFjTmp, cFgf))
        Next
        Return nRtn
    End Function
    ''' <summary>
    ''' 将字节转为   千字节（K)，不足1K按1K计，返回整数
    ''' </summary>
    ''' <param name="nNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function z_ByteToKB(ByVal nNum As Long) As Integer
        ' Divides by 1000 and rounds with Math.Round's default to-even rule: 1499 gives 1, 1500
        ' gives 2, 2500 gives 2, and 400 rounds to 0 and is raised to 1; results past
        ' Integer.MaxValue make Convert.ToInt32 throw.
        If nNum <= 0 Then
            Return 0
        End If
        Dim nVal As Integer = Convert.ToInt32(Math.Round(nNum / 1000, 0))
        If nVal = 0 Then
            nVal = 1
        End If
        Return nVal
    End Function

    ''' <summary>
    ''' Pairs a display name with its sx_zd column name.
    ''' </summary>
    Private Structure struAutoSx
        Dim sxmc As String
        Dim sxzd As String
    End Structure
    ''' <summary>
    ''' 根据属性value获取属性name,sx_zd
    ''' </summary>
    ''' <param name="nSxEnuVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetAutoSx(ByVal nSxEnuVal As enuAutoValueSx) As struAutoSx
        ' Both fields start empty, so noAuto and any unlisted value return empty strings, which
        ' AutoValSxZd treats as no automatic column.
        Dim struRtn As New struAutoSx
        struRtn.sxmc = ""
        struRtn.sxzd = ""
        Select Case nSxEnuVal
            Case enuAutoValueSx.yhmc
                struRtn.sxmc = "用户名称"
                struRtn.sxzd = "WJ1_C99"
            Case enuAutoValueSx.RecnoId
                struRtn.sxmc = "记录标识"
                struRtn.sxzd = "WJ1_C98"
            Case enuAutoValueSx.SoftZchm
                struRtn.sxmc = "注册号码"
                struRtn.sxzd = "WJ1_Czcm"
            Case enuAutoValueSx.wjcc
                struRtn.sxmc = "文件尺寸KB"
                struRtn.sxzd = "WJ1_I01"
            Case enuAutoValueSx.zdbh
                struRtn.sxmc = "自动编号"
                struRtn.sxzd = "WJ1_I99"
            Case enuAutoValueSx.czcs
                struRtn.sxmc = "操作次数"
                struRtn.sxzd = "WJ1_I98"
            Case enuAutoValueSx.scrq
                struRtn.sxmc = "生成日期"
                struRtn.sxzd = "WJ1_T01"
            Case enuAutoValueSx.xgrq
                struRtn.sxmc = "修改日期"
                struRtn.sxzd = "WJ1_T02"
            Case enuAutoValueSx.addtime
                struRtn.sxmc = "添加日期"
                struRtn.sxzd = "WJ1_Tad"
            Case enuAutoValueSx.SoftZcTime
                struRtn.sxmc = "注册日期"
                struRtn.sxzd = "WJ1_Tzc"
        End Select
        Return struRtn
    End Function

End Class
