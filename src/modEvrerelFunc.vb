Imports dllEvrerel_cj.Enums

''' <summary>
''' Any extension not listed, including one with an inner dot such as "tar.gz", gives FileType.None.
''' </summary>
Public Class modEvrerelFunc
    '功能：由扩展名（带或不带点，不分大小写）得到文件种类
    Public Shared Function GetFileType(ByVal cExtension As String) As FileType
        ' A null extension is treated as empty and all leading dots are trimmed before lowering,
        ' so ".DOCX", "docx" and "..docx" all give Word, while null or "" gives None.
        Select Case If(cExtension, "").TrimStart("."c).ToLower
            Case "txt"
                Return FileType.Text
            Case "htm", "html"
                Return FileType.Html
            Case "doc", "docx", "rtf"
                Return FileType.Word
            Case "xls", "xlsx"
                Return FileType.Excel
            Case "ppt", "pptx"
                Return FileType.Powerpoint
            Case "wps"
                Return FileType.Wps
            Case "et"
                Return FileType.Et
            Case "zip"
                Return FileType.Zip
            Case "rar"
                Return FileType.Rar
            Case "jpg", "jpeg", "gif", "png", "bmp"
                Return FileType.Picture
            Case Else
                Return FileType.None
        End Select
    End Function
End Class
