' namStrings: text helpers, part of the maker's common library dllCommon_cj, written from its callers.
Public Module namStrings
    '分隔符 cFgf 前的文本；没有时为整个文本
    Public Function GetFgfLeft(ByVal cText As String, ByVal cFgf As String) As String
        Return FgfPart(cText, cFgf, cText.IndexOf(cFgf, StringComparison.Ordinal), True)
    End Function

    '分隔符 cFgf 后的文本；没有时为 ""
    Public Function GetFgfRight(ByVal cText As String, ByVal cFgf As String) As String
        Return FgfPart(cText, cFgf, cText.IndexOf(cFgf, StringComparison.Ordinal), False)
    End Function

    '最后一个分隔符前的文本；没有时为整个文本
    Public Function GetLastFgfLeft(ByVal cText As String, ByVal cFgf As String) As String
        Return FgfPart(cText, cFgf, cText.LastIndexOf(cFgf, StringComparison.Ordinal), True)
    End Function

    '最后一个分隔符后的文本；没有时为 ""
    Public Function GetLastFgfRight(ByVal cText As String, ByVal cFgf As String) As String
        Return FgfPart(cText, cFgf, cText.LastIndexOf(cFgf, StringComparison.Ordinal), False)
    End Function

    ''' <summary>
    ''' Shared by the four Get*Fgf functions; nPos is the separator position or -1. On -1 the left
    ''' variants return the whole text and the right variants return "". Example with "a~,~b~,~c"
    ''' and "~,~": the first position is 1, which gives left "a" and right "b~,~c"; the last
    ''' position is 5, which gives left "a~,~b" and right "c".
    ''' </summary>
    Private Function FgfPart(ByVal cText As String, ByVal cFgf As String, ByVal nPos As Integer, ByVal lLeft As Boolean) As String
        If nPos < 0 Then Return If(lLeft, cText, "")
        Return If(lLeft, cText.Substring(0, nPos), cText.Substring(nPos + cFgf.Length))
    End Function

    '第 nOccur 次出现的位置（从 0 起），没有时为 -1
    Public Function AtC(ByVal cFind As String, ByVal cText As String, ByVal nOccur As Integer) As Integer
        ' Starting at -1 makes the first search begin at index 0. Each later search starts one
        ' past the previous hit, so overlapping matches count: "aa" in "aaa" is found at 0, then
        ' at 1. An nOccur of 0 or less returns -1.
        Dim nPos As Integer = -1
        For i As Integer = 1 To nOccur
            nPos = cText.IndexOf(cFind, nPos + 1, StringComparison.Ordinal)
            If nPos < 0 Then Exit For
        Next
        Return nPos
    End Function

    Public Function Replicate(ByVal cText As String, ByVal nTimes As Integer) As String
        ' An nTimes of 0 returns ""; Enumerable.Repeat throws for a negative count.
        Return String.Concat(Enumerable.Repeat(cText, nTimes))
    End Function

    '按 Encoding.Default 的字节数截取开头，不截断字符
    Public Function TextCut(ByVal cText As String, ByVal nBytes As Integer) As String
        ' Tries lengths from the longest candidate down and returns the first prefix whose
        ' Encoding.Default byte count fits. A prefix ending in a high surrogate is skipped, so a
        ' surrogate pair is never split. Example with a code page where each Chinese character
        ' takes two bytes: for "ab中文" and 3 bytes, length 3 is 4 bytes, so length 2, "ab", is
        ' returned.
        For nLen As Integer = Math.Min(cText.Length, nBytes) To 1 Step -1
            If Not Char.IsHighSurrogate(cText(nLen - 1)) AndAlso _
               Encoding.Default.GetByteCount(cText.Substring(0, nLen)) <= nBytes Then Return cText.Substring(0, nLen)
        Next
        ' Reached when even the first character does not fit, or when cText is empty or nBytes is
        ' 0 or less.
        Return ""
    End Function

    '读文件文本：有 BOM 时按其编码，否则按 Encoding.Default；失败为 ""
    Public Function FileToStr(ByVal cFile As String) As String
        Try
            ' GetTextEncoding returns Nothing when there is no BOM, so If falls back to
            ' Encoding.Default. A missing file or read error also gives "", the same result as an
            ' empty file.
            Return File.ReadAllText(cFile, If(GetTextEncoding(cFile), Encoding.Default))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function StrToFile(ByVal cText As String, ByVal cFile As String, ByVal lAppend As Boolean) As Boolean
        Return StrToFile(cText, cFile, lAppend, Encoding.Default)
    End Function

    '写（lAppend 时追加）文本；成功为 True
    Public Function StrToFile(ByVal cText As String, ByVal cFile As String, ByVal lAppend As Boolean, ByVal oEncoding As Encoding) As Boolean
        Try
            ' The Using block closes the writer, so the text is flushed before True is returned; a
            ' failure to open or write returns False.
            Using oWriter As New StreamWriter(cFile, lAppend, oEncoding)
                oWriter.Write(cText)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '由 BOM 判断文本编码；没有 BOM 为 Nothing
    Public Function GetTextEncoding(ByVal cFile As String) As Encoding
        ' aHead(3) declares four bytes, indexes 0 to 3. A file shorter than four bytes leaves
        ' nRead smaller, and the check below compares nRead with each BOM length.
        Dim aHead(3) As Byte, nRead As Integer
        Try
            Using oStream As FileStream = File.OpenRead(cFile)
                nRead = oStream.Read(aHead, 0, 4)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
        'UTF-32 在 UTF-16 前：其 BOM 以 FF FE 开头
        For Each oEnc As Encoding In New Encoding() {Encoding.UTF32, Encoding.UTF8, Encoding.Unicode, Encoding.BigEndianUnicode}
            Dim aBom() As Byte = oEnc.GetPreamble()
            ' UTF32 is tested first because its four-byte BOM begins with the two bytes of the
            ' UTF-16 little-endian BOM. A UTF-8 file with EF BB BF fails the UTF32 test and then
            ' matches UTF8.
            If nRead >= aBom.Length AndAlso aHead.Take(aBom.Length).SequenceEqual(aBom) Then Return oEnc
        Next
        Return Nothing
    End Function
End Module
