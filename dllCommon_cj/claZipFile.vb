' claZipFile: zip archive reading and writing through System.IO.Compression, part of the maker's common library dllCommon_cj, written from its callers.
Imports System.IO.Compression

''' <summary>
''' Wraps one ZipArchive that is opened either for reading or for creating. Add and ExtractAll catch
''' their errors and store the message in zo_ErrMess instead of throwing, so callers check
''' zc_ErrMess after each call. Errors from the constructors are not caught and reach the caller.
''' </summary>
Public Class claZipFile
    '错误信息（Add、ExtractAll 失败时的文本，没有为 ""）
    Public Class claErrMess
        Public zc_ErrMess As String = ""
    End Class

    Public zo_ErrMess As New claErrMess
    Private ReadOnly oZip As ZipArchive
    ''' <summary>
    ''' Keeps Optimal for the reading constructor and for any nLevel other than 0; as a ReadOnly
    ''' field it can still be assigned in the constructor.
    ''' </summary>
    Private ReadOnly enLevel As CompressionLevel = CompressionLevel.Optimal

    '打开压缩包以读取
    Public Sub New(ByVal cZipFile As String)
        oZip = ZipFile.OpenRead(cZipFile)
    End Sub

    '新建或清空压缩包以写入；nLevel=0 只存储
    Public Sub New(ByVal cZipFile As String, ByVal nLevel As Byte, ByVal enFileMode As FileMode)
        ' In Create mode entries can only be written in order, and Entries cannot be read through
        ' this instance. The archive owns the FileStream, so disposing the archive in Close also
        ' closes the file.
        oZip = New ZipArchive(New FileStream(cZipFile, enFileMode), ZipArchiveMode.Create)
        If nLevel = 0 Then enLevel = CompressionLevel.NoCompression
    End Sub

    Public Sub Add(ByVal cFile As String, ByVal cEntryName As String)
        Try
            ' Backslashes become forward slashes so stored names use the zip path separator; for
            ' example, "sub\a.txt" is stored as "sub/a.txt".
            oZip.CreateEntryFromFile(cFile, cEntryName.Replace("\", "/"), enLevel)
        Catch ex As Exception
            zo_ErrMess.zc_ErrMess = ex.Message
        End Try
    End Sub

    '全部解压到 cDir 下：建文件夹，覆盖文件
    Public Sub ExtractAll(ByVal cDir As String)
        Try
            For Each oEntry As ZipArchiveEntry In oZip.Entries
                Dim cTarget As String = Path.Combine(cDir, oEntry.FullName.Replace("\", "/"))
                ' An entry with an empty Name ends in a slash and stands for a folder, so only the
                ' folder is created.
                If oEntry.Name = "" Then
                    Directory.CreateDirectory(cTarget)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(cTarget))
                    ' Any exception stops the whole loop, so later entries are not extracted; each
                    ' caught message replaces the earlier one.
                    oEntry.ExtractToFile(cTarget, True)
                End If
            Next
        Catch ex As Exception
            zo_ErrMess.zc_ErrMess = ex.Message
        End Try
    End Sub

    '关包；写包失败后再关不再写
    Private lClosed As Boolean
    Public Sub Close()
        ' In Create mode, disposing is the step that writes the archive's directory; lClosed stops
        ' a second Close from disposing again.
        If lClosed Then Exit Sub
        lClosed = True
        oZip.Dispose()
    End Sub
End Class
