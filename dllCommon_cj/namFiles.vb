' namFiles: file name checks, part of the maker's common library dllCommon_cj, written from its callers.
Public Module namFiles
    '文件名是否可用：不为空，不含文件名不能有的字符；nFlag 调用者传 0
    Public Function FNameOk(ByVal cFName As String, ByVal nFlag As Integer, ByVal lShowMsg As Boolean) As Boolean
        Dim cMsg As String = ""
        If cFName = "" Then
            cMsg = "文件名不能为空！"
        Else
            Dim nPos As Integer = cFName.IndexOfAny(Path.GetInvalidFileNameChars().Concat("\/:*?""<>|").ToArray())
            If nPos >= 0 Then cMsg = cFName & vbCrLf & "文件名不能含有字符 " & cFName(nPos)
        End If
        If cMsg <> "" AndAlso lShowMsg Then MessageBox.Show(cMsg, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return cMsg = ""
    End Function
End Module
