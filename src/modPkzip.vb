' Packs files into a zip archive and unpacks an archive into a folder, both through claZipFile.
' The pattern overload of Compress lists the files that match under a folder and turns each full
' path into a path relative to that folder. It then passes both arrays to the array overload,
' which creates or overwrites the archive and adds each file under its relative name. Messages are
' appended to the caller's cErrMess, not written over it. Both Compress overloads return 0 when
' there is nothing to pack, and all three functions return -1 on failure.
Option Explicit On
Option Strict On

Public Class modPkzip
    '功能：压缩文件
    '参数：in cZipFile     压缩文件
    '      in ZipContent   要压缩的文件内容。
    '                      可包含多个文件，如桌面桌面上所有jpg文件。文件匹配符为*号和？
    '      in enSearchOption 搜索要压缩的文件：只搜索顶层或全部搜索子目录
    '      out cErrMess    返回的错误信息
    '返回：  0=没有要压缩的文件。>0=压缩完成；<0=查找或压缩文件出现错误
    Public Shared Function Compress(ByVal cZipFile As String, ByVal ZipContent As String, _
                                ByVal enSearchOption As System.IO.SearchOption, _
                                ByRef cErrMess As String) As Integer
        Dim strPath As String = ""
        Dim strFileAll() As String = Nothing
        Dim strFileRela() As String
        Try
            ' ZipContent is a folder plus a file pattern: C:\pics\*.jpg gives folder C:\pics and
            ' pattern *.jpg.
            strPath = System.IO.Path.GetDirectoryName(ZipContent)
            Dim strFileRadical As String = System.IO.Path.GetFileName(ZipContent)
            ' A missing folder counts as nothing to pack and gives 0, not an error.
            If System.IO.Directory.Exists(strPath) = False Then
                Return 0
            End If
            strFileAll = System.IO.Directory.GetFiles(strPath, strFileRadical, enSearchOption)
            If strFileAll Is Nothing OrElse strFileAll.Length <= 0 Then
                Return 0
            End If
        Catch ex As Exception
            ' A failure while searching leaves no archive created and returns -1.
            cErrMess = cErrMess & ex.Message & vbNewLine
            Return -1
        End Try
        Dim nPathLen As Integer
        nPathLen = strPath.TrimEnd("\"c, "/"c).Length
        ReDim strFileRela(strFileAll.Length - 1)
        Dim i As Integer
        For i = 0 To strFileAll.Length - 1
            ' This cuts off the folder and its separator so entries keep their subfolder paths.
            ' For example, folder C:\a (4 chars) and C:\a\b\x.jpg give b\x.jpg. A root folder such as C:\
            ' already ends with its separator, which is not counted.
            strFileRela(i) = strFileAll(i).Substring(nPathLen + 1)
        Next
        ' The array overload's result of 1, 0 or -1 is returned unchanged.
        Return Compress(cZipFile, strFileAll, strFileRela, cErrMess)
    End Function
    '功能：压缩文件
    '参数：in cZipFile     压缩文件
    '      in arrFiles   要压缩的文件数组
    '      in arrRelaFiles 要压缩的文件数组
    '      out cErrMess    返回的错误信息
    '返回：  1=压缩完成，0=没有要压缩的文件，<0=失败
    Public Shared Function Compress(ByVal cZipFile As String, _
                                            ByVal arrFiles() As String, _
                                            ByVal arrRelaFiles() As String, _
                                            ByRef cErrMess As String) As Integer
        Dim zipFile As claZipFile
        Dim nResult As Integer
        Dim nRET As Integer = 1
        If cZipFile Is Nothing OrElse cZipFile = "" Then
            cErrMess = cErrMess & "压缩包文件名不能为空值或Nothing 。" & vbNewLine
            Return -1
        End If
        If arrFiles Is Nothing OrElse arrFiles.Length <= 0 Then
            Return 0
        End If
        ' Arrays of different lengths return 0 with no message, just like an empty list.
        If arrRelaFiles Is Nothing OrElse _
            arrRelaFiles.Length <> arrFiles.Length Then
            Return 0
        End If
        ' A bare name is placed in the first file's folder: out.zip with C:\pics\a.jpg first
        ' becomes C:\pics\out.zip; only a backslash counts as a path separator here.
        If cZipFile.IndexOf("\") < 0 Then
            'cZipFile只有名称
            Dim cPath As String
            cPath = System.IO.Path.GetDirectoryName(arrFiles(0))
            cZipFile = cPath & "\" & cZipFile
        End If
        zipFile = Nothing
        ' nResult is the loop index, so the handler can name the file that failed. At -1 no file
        ' was reached yet; past the last file the loop had finished.
        nResult = -1

        Try
            Dim cZipPath As String = System.IO.Path.GetDirectoryName(cZipFile)
            If System.IO.Directory.Exists(cZipPath) = False Then
                System.IO.Directory.CreateDirectory(cZipPath)
            End If
            '未存在文件和创建，存在文件且覆盖
            Dim enFileMode As System.IO.FileMode = IO.FileMode.CreateNew
            ' CreateNew would fail on an existing file, so Truncate is used instead; it empties
            ' the old archive, and the new one replaces its contents rather than adding to them.
            If System.IO.File.Exists(cZipFile) = True Then
                enFileMode = IO.FileMode.Truncate
            End If
            Dim comLevel As Byte = 6
            zipFile = New claZipFile(cZipFile, comLevel, enFileMode)
            For nResult = 0 To arrFiles.Length - 1
                ' Files that no longer exist are skipped without a message and do not change the
                ' result.
                If System.IO.File.Exists(arrFiles(nResult)) = True Then
                    zipFile.Add(arrFiles(nResult), arrRelaFiles(nResult))
                    ' An error that Add records in zo_ErrMess does not stop the loop or change the
                    ' result from 1; it is appended under the file name, indented by three spaces,
                    ' and then cleared so the next file's check starts empty.
                    If zipFile.zo_ErrMess.zc_ErrMess <> "" Then
                        cErrMess = cErrMess & arrFiles(nResult) & vbNewLine & _
                                                  Space(3) & zipFile.zo_ErrMess.zc_ErrMess & vbNewLine
                        zipFile.zo_ErrMess.zc_ErrMess = ""
                    End If
                End If
            Next
            zipFile.Close()
            zipFile = Nothing
        Catch ex As Exception
            ' An exception thrown by Close arrives with nResult past the last index, so only its
            ' message is added.
            If nResult >= 0 AndAlso nResult < arrFiles.Length Then
                cErrMess = cErrMess & arrFiles(nResult) & vbNewLine & _
                           Space(3) & ex.Message & vbNewLine
            Else
                cErrMess = cErrMess & ex.Message & vbNewLine
            End If
            nRET = -1
            ' This releases the archive when the failure came after it was opened.
            If zipFile IsNot Nothing Then
                zipFile.Close()
                zipFile = Nothing
            End If
        End Try
        Return nRET
    End Function
    '功能：解压文件到指定目录,所有文件，所有目录
    Public Shared Function DeCompress(ByVal cZipFile As String, _
                                            ByVal UnzipPath As String, _
                                            ByVal nFlag As Integer) As Integer
        ' Returns 0 on success and -1 when opening or extracting throws or claZipFile records an
        ' error; the error text is not passed back to the caller.
        Dim nRET As Integer = 0
        Dim zipFile As claZipFile = Nothing
        Try
            zipFile = New claZipFile(cZipFile)
            zipFile.ExtractAll(UnzipPath)
            If zipFile.zo_ErrMess.zc_ErrMess <> "" Then
                nRET = -1
            End If
            zipFile.Close()
            zipFile = Nothing
        Catch ex As Exception
            nRET = -1
            If zipFile IsNot Nothing Then
                zipFile.Close()
                zipFile = Nothing
            End If
        End Try
        Return nRET
    End Function
End Class
