' namArrays: list and array helpers, part of the maker's common library dllCommon_cj, written from its callers.
Public Module namArrays
    Private ReadOnly aLineBreaks() As String = {vbCrLf, vbLf, vbCr}

    '列表的各项：有换行或 "~,~" 时按行分，否则按逗号分；lKeepEmpty=False 时去掉空项
    Public Function StrToArr(ByVal cText As String, ByVal lKeepEmpty As Boolean) As String()
        If cText = "" Then Return New String() {}
        Dim aSep() As String = If(cText.IndexOfAny({ChrW(10), ChrW(13)}) >= 0 OrElse cText.Contains("~,~"), aLineBreaks, {","})
        Return cText.Split(aSep, If(lKeepEmpty, StringSplitOptions.None, StringSplitOptions.RemoveEmptyEntries))
    End Function

    '各项以 vbCrLf 连接；lEndSep 时最后一项后也加 vbCrLf
    Public Function ArrToStr(ByVal aStr() As String, ByVal lEndSep As Boolean) As String
        If aStr Is Nothing OrElse aStr.Length = 0 Then Return ""
        Return String.Join(vbCrLf, aStr) & If(lEndSep, vbCrLf, "")
    End Function

    '文件的各行；文件不存在时为 Nothing
    Public Function FileToArr(ByVal cFile As String, ByVal lKeepEmpty As Boolean) As String()
        If Not File.Exists(cFile) Then Return Nothing
        Return FileToStr(cFile).Split(aLineBreaks, If(lKeepEmpty, StringSplitOptions.None, StringSplitOptions.RemoveEmptyEntries))
    End Function
End Module
