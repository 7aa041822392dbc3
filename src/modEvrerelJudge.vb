Public Class modEvrerelJudge
    '功能：是否是网址（http:// 或 https:// 开头，不分大小写）
    Public Shared Function IsWebPath(ByVal cPath As String) As Boolean
        If cPath Is Nothing Then Return False
        Return cPath.StartsWith("http://", StringComparison.OrdinalIgnoreCase) _
            OrElse cPath.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
