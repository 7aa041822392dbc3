' Checks software identification codes and derives a registration string from them, working only
' on strings. z_ChecSbm validates the length and the two-letter prefix through z_GetSbmPre_i.
' z_GetRegiCode_o shifts the code's digits with z_StrChan_b and joins them to
' namEnvironment.UniqueStr_1, and z_CharChan_b applies the same modulo-10 shift to one digit keyed
' by an InsideVersion.
Imports System.Windows.Forms
Imports dllCommon_cj

Public Class modShoftRegi
    ''' <summary>
    ''' Returns an empty string when the code is acceptable, otherwise a message; the length check
    ''' runs before spaces are removed. Example: "CJ12345678" has prefix CJ and length 10, and Val
    ''' of the rest is positive, so it passes.
    ''' </summary>
    Public Shared Function z_ChecSbm(ByVal cSbm As String) As String
        Dim cRtn As String = ""

        If cSbm Is Nothing OrElse cSbm.Length < 10 Then
            Return ("‘软件识别码’缺少字符！")
        End If
        cSbm = cSbm.Replace(" ", "")
        Dim nV As Enums.InsideVersion = z_GetSbmPre_i(cSbm.Substring(0, 2))
        If nV = CType(0, Enums.InsideVersion) Then
            Return ("‘软件识别码’有误！")
        End If

        If cSbm.Length = 10 AndAlso Val(cSbm.Substring(0, 2)) = 0 _
        AndAlso Val(cSbm.Substring(2)) > 0 Then
            Return ""
        End If
        If cSbm.Length = 16 AndAlso Val(cSbm.Substring(0, 2)) = 0 _
        AndAlso Val(cSbm.Substring(2)) > 0 Then
            Return ""
        End If

        Return ("‘软件识别码’格式有误！" + vbCrLf _
        + "‘识别码’字符串长度为16位，前2位是字符，后14位是由数字组成。（忽略空格）")
    End Function
    Public Shared Function z_GetSbmPre_i(ByVal cSbmPre As String) As Enums.InsideVersion
        Select Case cSbmPre
            Case "LH"
                Return Enums.InsideVersion.通用信息管理系统
            Case "CJ"
                Return Enums.InsideVersion.学生成绩管理系统
            Case "TK"
                Return Enums.InsideVersion.题库管理
            Case "DA"
                Return Enums.InsideVersion.学生档案管理
            Case "ST"
                Return Enums.InsideVersion.学校信息管理系统
            Case "SV"
                Return Enums.InsideVersion.Web服务
            Case Else
                Return CType(0, Enums.InsideVersion)
        End Select
    End Function
    ''' <summary>
    ''' Subtracts nNum_2 from each digit modulo 10; characters Val cannot read count as 0. Example:
    ''' "815260" with 3 gives "582937".
    ''' </summary>
    Public Shared Function z_StrChan_b(ByVal cStri_1 As String, ByVal nNum_2 As Integer) As String
        Dim _cStriRtn As String = ""
        Dim _nNum As Integer
        For nTmp_i As Integer = 0 To cStri_1.Length - 1
            
            _nNum = Val(cStri_1.Substring(nTmp_i, 1))
            Dim nNum As Integer = IIf(_nNum >= nNum_2, _nNum - nNum_2, _nNum + 10 - nNum_2)
            _cStriRtn += nNum.ToString().Trim
        Next
        Return _cStriRtn
    End Function
    ''' <summary>
    ''' Example: '1' with 题库管理 (3) gives 1 + 10 - 3 = 8.
    ''' </summary>
    Public Shared Function z_CharChan_b(ByVal cChar1 As Char, _
        ByVal nInsideVersion As Enums.InsideVersion) As Char
        Dim nNum1 As Integer = Val(cChar1)
        Dim nVersion As Integer = nInsideVersion
        If nVersion > 10 Then
            Dim cTmp As String = nVersion.ToString
            nVersion = Val(cTmp.Substring(cTmp.Length - 1))
        End If
        
        Dim nNum As Integer = IIf(nNum1 >= nVersion _
        , nNum1 - nVersion, nNum1 + 10 - nVersion)
        Return nNum.ToString()
    End Function
    ''' <summary>
    ''' Needs exactly 10 characters, spaces included. Example: "CJ38152604" takes "3815260", shifts
    ''' "815260" down by 3 to "582937" and appends it to at most the last 10 characters of
    ''' UniqueStr_1; the code's final character is not used.
    ''' </summary>
    Public Shared Function z_GetRegiCode_o(ByVal cSbm As String) As String
        If cSbm Is Nothing OrElse cSbm.Length <> 10 _
        OrElse Val(cSbm.Substring(2)) = 0 Then
            MessageBox.Show("识别码有误！" + vbCrLf + "识别码必须是由2位字符和8位数字组成。", _
                "提示", MessageBoxButtons.OK)
            Return ""
        End If
        Dim cTmp1 As String = cSbm.Substring(2, 7)
        Dim cNum1 As String = Val(cTmp1.Substring(0, 1))
        Dim cNum2 As String = z_StrChan_b(cTmp1.Substring(1), Val(cNum1))

        Dim cRtn As String = namEnvironment.UniqueStr_1()
        If cRtn.Length > 10 Then
            cRtn = cRtn.Substring(cRtn.Length - 10)
        End If
        cRtn = cRtn & cNum2
        Return cRtn
    End Function
End Class
