Imports System.Management
Imports dllCommon_cj.namStrings
Imports dllCommon_cj.namArrays
Imports dllEvrerel_cj.Enums

''' <summary>
''' Derives six-digit codes from the machine's network hardware addresses, physical disk serial
''' numbers and the first processor ID, and uses them to decide whether a registration number is
''' valid. z_GetZchm reads the first line of LhRegister.ini under shaDefaultPath, checks it against
''' those codes and sets the shared registration state. When the machine is unregistered, it stores
''' a request string instead, which z_SoftSbm builds from the first two codes. z_SaveRegFile
''' validates a number the user enters and writes it to the same file. IsRegist and GetZCHM1 only
''' read the shared fields, so z_GetZchm or z_SaveRegFile must run first for them to return anything
''' meaningful.
''' </summary>
Public Class claZchm

    ''' <summary>
    ''' Holds the accepted registration number, or the request string when unregistered. It is
    ''' shared by all instances and stays Nothing until z_GetZchm or z_SaveRegFile sets it.
    ''' </summary>
    Private Shared zc_ZCHM1 As String = Nothing
    Private Shared zl_IsZchm As Boolean = False
    ''' <summary>
    ''' Filled only by z_GetDiskId_old, which pairs each drive's model and interface type with a
    ''' serial number.
    ''' </summary>
    Private Class z_DriveInfo
        Private _model As String
        Private _type As String
        Private _serialNumber As String
        Public Property Model() As String
            Get
                Return _model
            End Get
            Set(ByVal _value As String)
                _model = _value
            End Set
        End Property
        Public Property [Type]() As String
            Get
                Return _type
            End Get
            Set(ByVal _value As String)
                _type = _value
            End Set
        End Property
        Public Property SerialNumber() As String
            Get
                Return _serialNumber
            End Get
            Set(ByVal _value As String)
                _serialNumber = _value
            End Set
        End Property
    End Class

    Public Shared Function IsRegist() As Boolean
        Return zl_IsZchm
    End Function

    Public Shared Function GetZCHM1() As String
        Return zc_ZCHM1
    End Function

    ''' <summary>
    ''' The free version skips all hardware and file checks. Otherwise every path ends with both
    ''' shared fields assigned.
    ''' </summary>
    Public Sub z_GetZchm(ByVal IsFreeVersion As Boolean, ByVal nInsideVersion As Integer)
        If IsFreeVersion Then
            zc_ZCHM1 = "1234567890123456"
            zl_IsZchm = True
            Exit Sub
        End If
        Dim aZchmZz() As String
        Dim aZchmHz() As String
        Dim cFilegc As String
        aZchmHz = z_ZchmHz(nInsideVersion)
        cFilegc = shaDefaultPath & "\LhRegister.ini"
        aZchmZz = FileToArr(cFilegc, False)
        If Not aZchmZz Is Nothing AndAlso aZchmZz.Length > 0 Then
            ' A single code means no network or disk identifier was found and only the processor
            ' slot exists. The file's content is then not checked, and the stored number is built
            ' from that one code.
            If aZchmHz.Length = 1 Then
                zc_ZCHM1 = "1234567890" & aZchmHz(0)
                zl_IsZchm = True
                Exit Sub
            End If
            ' Only the first line of the file counts, and it is trimmed before matching.
            Dim cZchmRead As String = aZchmZz(0).Trim
            If z_IsZchm_a(cZchmRead, aZchmHz) Then
                zc_ZCHM1 = cZchmRead
                zl_IsZchm = True
                Exit Sub
            End If
        End If
        ' Reached when the file is missing or empty, or when its number matches no code.
        zc_ZCHM1 = z_SoftSbm(aZchmHz, nInsideVersion)
        zl_IsZchm = False
    End Sub

    Public Function z_IsZchm(ByVal cZchm As String, ByVal IsFreeVersion As Boolean, ByVal nInsideVersion As Integer) As Boolean
        If IsFreeVersion Then Return True
        Dim aZchmHz() As String
        aZchmHz = z_ZchmHz(nInsideVersion)
        Return z_IsZchm_a(cZchm, aZchmHz)
    End Function

    Public Function z_SaveRegFile(ByVal cZchm As String, ByVal IsFreeVersion As Boolean, ByVal nInsideVersion As Integer) As String
        Dim z_ As String = ""
        Dim cFileXm1 As String
        Dim IsRegFile As Boolean
        ' In the free version z_IsZchm accepts any number, so the number is stored as given.
        If Not z_IsZchm(cZchm, IsFreeVersion, nInsideVersion) Then
            Return "注册号码有误！"
        End If

        ' State is set before the write, so a failed write still leaves the program registered for
        ' this session. Only the returned message reports the failure, and an empty string means
        ' success.
        zl_IsZchm = True
        zc_ZCHM1 = cZchm
        cFileXm1 = shaDefaultPath & "\LhRegister.ini"
        IsRegFile = StrToFile(cZchm, cFileXm1, False)
        If Not IsRegFile Then
            z_ = "保存注册文件时有误！"
        End If
        Return z_
    End Function

    ''' <summary>
    ''' Codes are ordered as first network address, first disk serial, remaining network addresses,
    ''' remaining disk serials, then the processor ID last. z_SoftSbm reads slots 0 and 1, so this
    ''' order decides the request string. The processor slot is always added, so the array holds at
    ''' least one code.
    ''' </summary>
    Private Function z_ZchmHz(ByVal nInsideVersion As Integer) As String()
        Dim zArrDisk() As String
        Dim zArrNet() As String
        Dim zCpuId As String
        Dim nGetHzCount As Integer '可获取的号码个数
        Dim aZchmHz() As String  '返回的汇总号码
        Dim zI, zJ, zK As Integer
        Dim zStr0 As String
        Dim zNum As Long
        Dim nlen1 As Integer

        nGetHzCount = 0
        zArrNet = z_GetNetId()
        If Not zArrNet Is Nothing AndAlso zArrNet.Length > 0 Then nGetHzCount += zArrNet.Length
        zArrDisk = z_GetDiskId()
        If Not zArrDisk Is Nothing AndAlso zArrDisk.Length > 0 Then nGetHzCount += zArrDisk.Length
        zCpuId = z_CPUID()
        nGetHzCount += 1
        ReDim aZchmHz(nGetHzCount - 1)

        zK = -1
        If Not zArrNet Is Nothing AndAlso zArrNet.Length > 0 Then
            zK += 1
            aZchmHz(zK) = zArrNet(0)
        End If
        If Not zArrDisk Is Nothing AndAlso zArrDisk.Length > 0 Then
            zK += 1
            aZchmHz(zK) = zArrDisk(0)
        End If

        If Not zArrNet Is Nothing AndAlso zArrNet.Length > 1 Then
            For zI = 1 To zArrNet.Length - 1
                zK += 1
                aZchmHz(zK) = zArrNet(zI)
            Next
        End If
        If Not zArrDisk Is Nothing AndAlso zArrDisk.Length > 1 Then
            For zI = 1 To zArrDisk.Length - 1
                zK += 1
                aZchmHz(zK) = zArrDisk(zI)
            Next
        End If

        zK += 1
        aZchmHz(zK) = zCpuId

        ' Right(s, zI) takes the last zI characters and Asc reads the first of them, so each
        ' character is weighted by 2^(its position from the end). For example, with "AB": 66*2 +
        ' 65*4 = 392.
        For zJ = 0 To nGetHzCount - 1
            zNum = 0
            nlen1 = aZchmHz(zJ).Length
            If nlen1 > 0 Then
                For zI = 1 To nlen1
                    zNum += Asc(Right(aZchmHz(zJ), zI)) * (2 ^ zI)
                Next zI
            End If

            ' Continuing the example: 392+67890 = 68282, the rotation gives 82826, and dividing by
            ' 3 and truncating gives 27608. An empty ID yields 67890, then 78906, then 26302.
            zNum = zNum + 67890
            zStr0 = zNum.ToString
            zNum = Int(Val(zStr0.Substring(1) & Left(zStr0, 1)) / 3)

            ' The version number scales the code, so each product gets different codes on the same
            ' machine.
            If nInsideVersion > 0 Then
                zNum = zNum * nInsideVersion
            End If
            ' Keeps the last six digits and left-pads with zeros, so 27608 becomes "027608". Every
            ' code therefore has length 6.
            aZchmHz(zJ) = Right("00000" & zNum.ToString, 6)
        Next

        Return aZchmHz
    End Function

    ''' <summary>
    ''' A number is accepted if its last six characters, or the six just before those, equal any
    ''' hardware code. The length comes from the first code. The number must be longer than six
    ''' characters for the first test and longer than twelve for the second, so a bare code alone is
    ''' rejected.
    ''' </summary>
    Private Function z_IsZchm_a(ByVal cZchm As String, ByVal arrZchmHz() As String) As Boolean
        Dim nLenHz As Integer
        Dim nLenStr As Integer
        Dim cStrQy As String

        If arrZchmHz Is Nothing OrElse arrZchmHz.Length <= 0 Then Return False
        nLenStr = cZchm.Length
        nLenHz = arrZchmHz(0).Length
        If nLenStr > nLenHz Then
            cStrQy = cZchm.Substring(nLenStr - nLenHz)
            If System.Array.IndexOf(arrZchmHz, cStrQy) >= 0 Then Return True
        End If
        If nLenStr > 2 * nLenHz Then
            cStrQy = cZchm.Substring(nLenStr - (2 * nLenHz), nLenHz)
            If System.Array.IndexOf(arrZchmHz, cStrQy) >= 0 Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when no medium reports a serial number or when the query throws, because
    ''' exceptions are swallowed here.
    ''' </summary>
    Private Function z_GetDiskId() As String()
        Dim aHz() As String = Nothing
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
            Dim queryCollection As ManagementObjectCollection = searcher.Get()
            Dim m As ManagementObject
            Dim zI As Integer = 0
            Dim zit As Integer = -1
            For Each m In queryCollection
                If Not m("SerialNumber") Is Nothing Then
                    zit += 1
                    ReDim Preserve aHz(zit)
                    aHz(zit) = m("SerialNumber").ToString.Trim
                End If
                zI += 1
            Next    ' m
        Catch ex As Exception
        End Try
        Return aHz
    End Function

    ''' <summary>
    ''' Reads only the first processor returned. It returns an empty string if the query fails or
    ''' nothing is enumerated.
    ''' </summary>
    Private Function z_CPUID() As String
        Dim czchm As String = ""
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_Processor")
            Dim queryCollection As ManagementObjectCollection = searcher.Get()
            For Each m As ManagementObject In queryCollection
                czchm = m("ProcessorId").Trim
                Exit For
            Next    ' m
        Catch ex As Exception
        End Try
        Return czchm
    End Function

    ''' <summary>
    ''' Each interface's physical address becomes uppercase two-digit hex per byte. The enumeration
    ''' order determines which address lands in slot 0.
    ''' </summary>
    Private Function z_GetNetId() As String()
        Dim aHz() As String = Nothing
        Try
            Dim property1 As System.Net.NetworkInformation.IPGlobalProperties = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties()
            Dim czchm As String
            Dim nNum As Integer = -1
            Dim aNet() As System.Net.NetworkInformation.NetworkInterface = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            If aNet Is Nothing OrElse aNet.Length <= 0 Then Return aHz
            Dim zK As Integer
            For Each iface As System.Net.NetworkInformation.NetworkInterface In aNet
                czchm = ""
                Dim physicsAddress As System.Net.NetworkInformation.PhysicalAddress = iface.GetPhysicalAddress()
                Dim byte0 As Byte() = physicsAddress.GetAddressBytes()
                For zK = 0 To byte0.Length - 1
                    czchm += byte0(zK).ToString("X2")
                Next zK

                ' Skips addresses shorter than six bytes, such as an empty one, and those whose
                ' first six bytes are all zero.
                If czchm.Length < 12 OrElse czchm.Substring(0, 12) = Replicate("0", 12) Then GoTo zzx
                nNum += 1
                ReDim Preserve aHz(nNum)
                aHz(nNum) = czchm
zzx:
            Next iface
            Return aHz
        Catch ex As Exception
        End Try
        Return aHz
    End Function


    ''' <summary>
    ''' Joins the two WMI queries by position. The physical media must enumerate in the same order
    ''' as the drives, and no more of them may exist, for each serial to reach the right record.
    ''' </summary>
    Private Function z_GetDiskId_old() As String()
        Dim aHz() As String = Nothing
        Dim arrList As New ArrayList()
        Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
        Dim queryCollection As ManagementObjectCollection = searcher.Get()
        Dim m As ManagementObject
        Dim dri As z_DriveInfo
        For Each m In queryCollection
            dri = New z_DriveInfo()
            dri.Model = m("Model").ToString()
            dri.Type = m("InterfaceType").ToString()
            arrList.Add(dri)
        Next    ' m

        Dim d As z_DriveInfo

        ' Physical Media Serial No.
        searcher = New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
        queryCollection = searcher.Get()
        Dim zI As Integer = 0
        For Each m In queryCollection
            d = DirectCast(arrList(zI), z_DriveInfo)
            If m("SerialNumber") Is Nothing Then
                ' A medium without a serial is recorded as "None", so this function never yields a
                ' null entry.
                d.SerialNumber = "None"
            Else
                d.SerialNumber = m("SerialNumber").ToString()
            End If
            zI += 1
        Next

        Dim strInfo As String = ""
        ' Gets information from all disk(s)  
        Dim nNum As Integer = -1
        For Each di As z_DriveInfo In arrList
            strInfo += "Model" & vbTab & vbTab & ": " & di.Model & vbCrLf + "Type" & vbTab & vbTab & ": " & di.Type & vbCrLf & "Serial No." & vbTab & ": " & di.SerialNumber & vbCrLf & vbCrLf
            nNum += 1
            ReDim Preserve aHz(nNum)
            aHz(nNum) = di.SerialNumber.Trim
        Next
        Return aHz
    End Function

    ''' <summary>
    ''' Needs at least two codes, otherwise it returns an empty string. For each code: add its first
    ''' and last digits and keep the last digit as the key, then shift every digit by the key modulo
    ''' 10. Put the key, adjusted by the version, in front of the shifted code.
    ''' </summary>
    Private Function z_SoftSbm(ByVal aZchmHz() As String, ByVal nInsideVersion As Integer) As String
        Dim z_ As String = ""
        If aZchmHz Is Nothing OrElse aZchmHz.Length < 2 Then Return ""
        Dim zStrSbm As String = ""
        Dim zChar1 As Char
        Dim zChar2 As Char
        Dim zstr1 As String
        Dim zStr2 As String
        Dim zNum0 As Integer
        Dim zI As Integer

        For zI = 0 To 1
            zStr2 = aZchmHz(zI)
            zNum0 = Val(Left(zStr2, 1)) + Val(Right(zStr2, 1))
            zChar1 = Right(zNum0.ToString, 1)
            ' Zero becomes one, so the shift always changes the code. For example, "027608" gets
            ' key 0+8=8 and shifts to "805486". With version 1 the segment is "9805486".
            If zChar1 = "0" Then zChar1 = "1"
            zstr1 = z_StrChan_a(zStr2, Val(zChar1))
            zChar2 = z_CharChan_a(zChar1, nInsideVersion)
            zStrSbm &= zChar2 & zstr1
        Next

        Dim zPre As String = z_GetSbmPre_c(nInsideVersion)
        z_ = zPre & zStrSbm
        Return z_
    End Function

    ''' <summary>
    ''' Maps each listed product to a two-letter prefix, and any other value gives no prefix. The
    ''' Integer argument is taken as the enum.
    ''' </summary>
    Private Function z_GetSbmPre_c(ByVal nInsideVersion As InsideVersion) As String
        Dim zPre As String
        Select Case nInsideVersion
            Case InsideVersion.通用信息管理系统
                zPre = "LH"
            Case InsideVersion.学生成绩管理系统
                zPre = "CJ"
            Case InsideVersion.题库管理
                zPre = "TK"
            Case InsideVersion.学生档案管理
                zPre = "DA"
            Case InsideVersion.学校信息管理系统
                zPre = "ST"
            Case InsideVersion.Web服务
                zPre = "SV"
            Case Else
                zPre = ""
        End Select
        Return zPre
    End Function

    ''' <summary>
    ''' Val turns a non-digit into 0, and the output always has the input's length.
    ''' </summary>
    Private Shared Function z_StrChan_a(ByVal cStri_1 As String, ByVal nNum_2 As Integer) As String
        Dim z_ As String = ""
        Dim zI As Integer
        Dim zNumTmp As Integer
        For zI = 0 To cStri_1.Length - 1
            zNumTmp = Val(cStri_1.Substring(zI, 1)) + nNum_2
            z_ &= Right(zNumTmp.ToString, 1)
        Next
        Return z_
    End Function

    ''' <summary>
    ''' Versions above 10 are reduced to their last decimal digit, so 23 becomes 3. Only the last
    ''' digit of the sum is returned.
    ''' </summary>
    Private Shared Function z_CharChan_a(ByVal cChar1 As Char, ByVal nInsideVersion As InsideVersion) As Char
        Dim zChar As String
        Dim zNum, nInsideHz As Integer
        zNum = Val(cChar1)
        nInsideHz = nInsideVersion
        If nInsideHz > 10 Then
            Dim zXt As String = nInsideHz.ToString
            nInsideHz = Val(zXt.Substring(zXt.Length - 1))
        End If
        zChar = (zNum + nInsideHz).ToString
        Return zChar.Substring(zChar.Length - 1)
    End Function
End Class
