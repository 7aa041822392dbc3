' namEnvironment: program paths, unique numbers and folder checks, part of the maker's common library dllCommon_cj, written from its callers.
Public Module namEnvironment
    '由调用程序赋值
    Public shaDefaultPath As String = ""
    Public shaDataConllPath As String = ""

    Private ReadOnly oLock As New Object
    ''' <summary>
    ''' Holds the last value handed out. It is read and written only inside SyncLock oLock, so calls
    ''' on different threads or in the same millisecond still get distinct, increasing values.
    ''' </summary>
    Private nLastUnique As Long = 0

    '当前时间 yyyyMMddHHmmssfff 的数；不大于上次时取上次 +1
    Public Function UniqueLong() As Long
        SyncLock oLock
            Dim nValue As Long = Long.Parse(Now.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture))
            ' If two calls read the same millisecond value N, the second returns N+1 and a third
            ' returns N+2. The values can therefore run ahead of the clock until time catches up.
            If nValue <= nLastUnique Then nValue = nLastUnique + 1
            nLastUnique = nValue
            Return nValue
        End SyncLock
    End Function

    Public Function UniqueStr_1() As String
        Return UniqueLong().ToString(CultureInfo.InvariantCulture)
    End Function

    '十进制转 nBase 进制（数字 0-9，A-Z）
    Public Function Base10ToBase(ByVal nValue As Long, ByVal nBase As Integer) As String
        Const cDigits As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Zero is returned directly because the loop below would otherwise leave cRtn empty.
        If nValue = 0 Then Return "0"
        Dim cRtn As String = ""
        Do While nValue > 0
            ' Each remainder is put in front of the digits found so far. For example, 35 in base
            ' 16 gives 35 Mod 16 = 3, then 2 Mod 16 = 2, which yields "23".
            cRtn = cDigits(CInt(nValue Mod nBase)) & cRtn
            nValue \= nBase
        Loop
        Return cRtn
    End Function

    '能否在 cDir 中建文件（建一个临时文件再删去）
    Public Function DirWriteOk(ByVal cDir As String, ByVal lShowMsg As Boolean) As Boolean
        Try
            ' The "~" prefix and the UniqueLong-based number keep the probe file apart from
            ' existing files and from other probes.
            Dim cTmpFile As String = Path.Combine(cDir, "~" & UniqueStr_1() & ".tmp")
            File.WriteAllText(cTmpFile, "")
            File.Delete(cTmpFile)
            Return True
        Catch ex As Exception
            ' Any failure returns False, including a missing folder; with lShowMsg False the
            ' caller gets only the result and no message box.
            If lShowMsg Then MessageBox.Show(cDir & vbCrLf & "该文件夹不能写入文件！" & vbCrLf & ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function
End Module
