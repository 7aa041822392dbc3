' Performs delete, copy, move, rename and create on files and folders, and keeps two kinds of
' companion data in step with file actions: the "_files" or ".files" folder beside an HTML file,
' and a ".htm" preview kept in a "_TempFjPreview" folder beside a Word-type file. FileSysOperation
' runs the main action, then calls CheckHtmChildDir and CheckFjPreview, which call
' FileSysOperation again for the companions. When a companion folder gets a new name, RenaChildDir
' rewrites the links in the tags of the HTML file. Helpers also list a folder's files relative to
' it and check a path for a new file through message boxes.
Imports System.IO
Imports System.Windows.Forms
Imports dllEvrerel_cj.Enums
Imports dllCommon_cj


Public Class modFileSystem

    '  lFlag: 同名时，是否覆盖已有文件/文件夹
    Public Shared Function FileSysOperation(ByVal cSourceF As String, ByVal cTargetF As String, ByVal nDetail As DatumOperDetail, ByVal lFlag As Boolean) As String
        ' Returns "" on success, otherwise a message; exceptions from the action or its companion
        ' steps are caught and returned as their Message. cTargetF is a full path for copy and
        ' move but only the new name for rename, and is unused for delete and create.
        Dim cErr As String = ""

        Try
            Select Case nDetail
                Case DatumOperDetail.DeleteFile
                    If System.IO.File.Exists(cSourceF) Then
                        My.Computer.FileSystem.DeleteFile(cSourceF)
                    End If
                Case DatumOperDetail.DeleteFolder
                    If System.IO.Directory.Exists(cSourceF) Then
                        My.Computer.FileSystem.DeleteDirectory(cSourceF, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If

                Case DatumOperDetail.CopyFile
                    ' With lFlag False an existing target stops the action with a message before
                    ' anything is touched; with lFlag True the same flag is passed on as the
                    ' overwrite argument.
                    If lFlag = False Then
                        If System.IO.File.Exists(cTargetF) Then
                            Return "目标已有同名文件！"
                        End If
                    End If
                    My.Computer.FileSystem.CopyFile(cSourceF, cTargetF, lFlag)
                Case DatumOperDetail.CopyFolder
                    If lFlag = False Then
                        If System.IO.Directory.Exists(cTargetF) Then
                            Return "目标已有同名文件夹！"
                        End If
                    End If
                    My.Computer.FileSystem.CopyDirectory(cSourceF, cTargetF, lFlag)

                Case DatumOperDetail.MoveFile
                    If lFlag = False Then
                        If System.IO.File.Exists(cTargetF) Then
                            Return "目标已有同名文件！"
                        End If
                    End If
                    My.Computer.FileSystem.MoveFile(cSourceF, cTargetF, lFlag)
                Case DatumOperDetail.MoveFolder
                    If lFlag = False Then
                        If System.IO.Directory.Exists(cTargetF) Then
                            Return "目标已有同名文件夹！"
                        End If
                    End If
                    My.Computer.FileSystem.MoveDirectory(cSourceF, cTargetF, lFlag)

                Case DatumOperDetail.RenameFile
                    ' Rename is the only case that reports failure through cErr instead of an
                    ' exception, so a failed rename also skips the companion steps below.
                    cErr = z_Rename(cSourceF, cTargetF, nDetail)
                Case DatumOperDetail.RenameFolder
                    cErr = z_Rename(cSourceF, cTargetF, nDetail)

                Case DatumOperDetail.CreateFile
                    ' FileMode.Create makes an empty file, truncating one that already exists; the
                    ' stream is closed at once so no handle stays open.
                    Dim fFile As New System.IO.FileStream(cSourceF, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    fFile.Close()
                Case DatumOperDetail.CreateDir
                    My.Computer.FileSystem.CreateDirectory(cSourceF)
            End Select

            ' Companion steps run after the main action, so for delete, move and rename the source
            ' file is already gone; they work only from path strings and whether companion folders
            ' exist. They always pass overwrite True, and an exception thrown in them is returned
            ' even though the main action has already completed.
            If cErr = "" Then
                Select Case nDetail
                    ' Folder actions never enter this branch, so the nested call made for a
                    ' companion folder does not recurse further.
                    Case DatumOperDetail.DeleteFile, DatumOperDetail.CopyFile, DatumOperDetail.MoveFile, DatumOperDetail.RenameFile
                        CheckHtmChildDir(cSourceF, cTargetF, nDetail, True)
                        CheckFjPreview(cSourceF, cTargetF, nDetail, True)
                End Select
            End If
        Catch ee As Exception
            cErr = ee.Message
        End Try

        Return cErr
    End Function


    ' 重命名
    Private Shared Function z_Rename(ByVal cSourceF As String, ByVal cTargName As String, ByVal nDetail As DatumOperDetail) As String
        ' Renaming to the identical name returns "" without touching the disk. When the names
        ' differ only in letter case, the item is renamed first to a random name and then to the
        ' target so the new casing is applied, e.g. "a.HTM" goes to a random name and then to
        ' "a.htm".
        Dim cSour2 As String = cSourceF
        Dim cNameOld As String = System.IO.Path.GetFileName(cSourceF)

        If cNameOld = cTargName Then
            Return ""
        End If

        If cNameOld.ToUpper = cTargName.ToUpper Then
            Dim cNameRand As String = System.IO.Path.GetRandomFileName
            Dim cErr As String = z_Renam2(cSourceF, cNameRand, nDetail)
            If cErr <> "" Then
                Return cErr
            End If
            ' The second step must start from the random name's full path in the same folder.
            cSour2 = System.IO.Path.GetDirectoryName(cSourceF) & "\" & cNameRand
        End If

        Return z_Renam2(cSour2, cTargName, nDetail)
    End Function

    ''' <summary>
    ''' Wraps the rename call, which takes a bare new name, and turns any exception into its
    ''' message; any nDetail other than RenameFile is treated as a folder rename.
    ''' </summary>
    Private Shared Function z_Renam2(ByVal cSourceF As String, ByVal cTargName As String, ByVal nDetail As DatumOperDetail) As String
        Try
            If nDetail = DatumOperDetail.RenameFile Then
                My.Computer.FileSystem.RenameFile(cSourceF, cTargName)
            Else
                My.Computer.FileSystem.RenameDirectory(cSourceF, cTargName)
            End If
        Catch ee As Exception
            Return ee.Message
        End Try

        Return ""
    End Function

    Private Shared Function CheckHtmChildDir(ByVal cSourceFile As String, ByVal cTargetFile As String, ByVal nDetail As DatumOperDetail, ByVal lFlag As Boolean) As String
        Dim cWjjer As String = ""
        ' Does nothing unless the source has a companion folder found by GetHtmChildWjj. Its
        ' target is built from the target path (or the bare new name for rename) via
        ' namStrings.GetLastFgfLeft with ".", plus the suffix the source folder uses, so a source
        ' folder ending in ".files" keeps ".files".
        Dim cWjj As String = GetHtmChildWjj(cSourceFile)

        If cWjj.Length > 0 AndAlso System.IO.Directory.Exists(cWjj) Then
            Dim cExten As String = GetHtmChildExten(cSourceFile)
            Dim cTargetWjj As String = namStrings.GetLastFgfLeft(cTargetFile, ".") & cExten

            ' nDetail + 1 is used as the folder action matching the file action, so this relies on
            ' the DatumOperDetail numbering placing each folder action right after its file
            ' action.
            cWjjer = FileSysOperation(cWjj, cTargetWjj, nDetail + 1, lFlag)
            If nDetail <> DatumOperDetail.DeleteFile Then
                If cWjjer.Length = 0 Then
                    Dim cWjjNameOld As String = System.IO.Path.GetFileName(cWjj)
                    Dim cWjjNameNew As String = System.IO.Path.GetFileName(cTargetWjj)
                    ' Links need rewriting only when the folder name really changes; a copy or
                    ' move that keeps the name, or a change in letter case only, leaves the HTML
                    ' untouched.
                    If cWjjNameOld.ToUpper <> cWjjNameNew.ToUpper Then
                        If nDetail = DatumOperDetail.RenameFile Then
                            ' For rename cTargetFile is only the new name, so it is joined to the
                            ' source folder to reach the renamed file whose links are rewritten.
                            cTargetFile = System.IO.Path.GetDirectoryName(cSourceFile) & "\" & cTargetFile
                        End If

                        RenaChildDir(cTargetFile, cWjjNameOld, cWjjNameNew)
                    End If
                End If
            End If
        End If

        Return cWjjer
    End Function

    Private Shared Function RenaChildDir(ByVal cSourceF As String, ByVal cWjjNameOld As String, ByVal cWjjNameNew As String) As Boolean
        Dim cStri As String = ""
        ' Returns True without doing anything when the HTML file is missing; otherwise the text is
        ' rebuilt tag by tag and written back in its detected encoding (Encoding.Default when none
        ' is found), returning the result of namStrings.StrToFile, or False when the rebuilt text
        ' is empty.
        If System.IO.File.Exists(cSourceF) = True Then
            cStri = namStrings.FileToStr(cSourceF)
        Else
            Return True
        End If

        Dim cWebChar As System.Text.Encoding = namStrings.GetTextEncoding(cSourceF)
        If cWebChar Is Nothing Then
            cWebChar = System.Text.Encoding.Default
        End If

        Dim cStriZz As String = ""
        Dim cStriZuo As String = ""     '取出左面的字符串
        Dim cStriYou As String = ""     '已有结果

        '-----------------------

        Dim cFg1 As String = "<"
        Dim cFg2 As String = ">"

        ' Each pass moves the text up to and including the next tag from cStri to cStriYou,
        ' rewriting only the tag. Example: for cStri x<a href="old_files/1.gif">y, cStriZuo is
        ' "x", cStriZz is the rewritten tag and cStri becomes "y"; the next pass finds no tag and
        ' appends "y".
        Do
            '开始下面的处理
            Dim nFg1Pos As Integer = -1 '第一字符的位置属性
            Dim nIndex1 As Integer = 0

            ' A '<' counts as a tag start only when followed by an ASCII letter (codes 65-90 or
            ' 97-122), so "< ", "</" and "<!" are passed over; nIndex1 is raised on each try and
            ' passed to namStrings.AtC.
            Do
                nIndex1 = nIndex1 + 1
                nFg1Pos = namStrings.AtC(cFg1, cStri, nIndex1)
                If nFg1Pos < 0 Then Exit Do

                'True代表英文字母
                Dim cZiMu1 As Char = cStri.Substring(nFg1Pos + 1, 1) '第一字符后面的一个字符
                If Asc(cZiMu1) >= 65 And Asc(cZiMu1) <= 90 Then
                    Exit Do
                ElseIf Asc(cZiMu1) >= 97 And Asc(cZiMu1) <= 122 Then
                    Exit Do
                End If
            Loop

            Dim nFg2Pos As Integer = -1 '第二字符的位置


            If nFg1Pos >= 0 Then
                Dim cStriFg1 As String = cStri.Substring(nFg1Pos)

                ' The '>' is searched for only in the text from the '<' on, so nFg2Pos is relative
                ' to that start, which is why the later offsets add nFg1Pos.
                nFg2Pos = cStriFg1.IndexOf(cFg2)
                If nFg2Pos >= 0 Then
                    cStriZuo = cStri.Substring(0, nFg1Pos)

                    ' Length nFg2Pos + 1 keeps the closing '>' inside the tag.
                    cStriZz = cStri.Substring(nFg1Pos, nFg2Pos + 1)
                    cStriZz = RenaChildDir_a(cStriZz, cWjjNameOld, cWjjNameNew)
                    cStri = cStri.Substring(nFg1Pos + nFg2Pos + 1)
                End If
            End If

            ' With no further tag start or no closing '>', the rest of the text is kept unchanged
            ' and the loop ends.
            If nFg1Pos < 0 OrElse nFg2Pos < 0 Then
                cStriZuo = cStri
                cStriZz = ""
                cStri = ""
            End If

            cStriYou = cStriYou & cStriZuo & cStriZz
            If cStri.Length = 0 Then Exit Do '没有一个<字符存在的话，php语法的可能

        Loop

        Dim lyes As Boolean = False
        If cStriYou.Length > 0 Then
            lyes = namStrings.StrToFile(cStriYou, cSourceF, False, cWebChar)
        End If
        Return lyes
    End Function

#Region "-----------"
    Private Shared Function RenaChildDir_a(ByVal cStri As String, ByVal cWjjNameOld As String, ByVal cWjjNameNew As String) As String
        Dim cResult As String = cStri

        ' Only the first case-insensitive occurrence of the old folder name is looked at. It is
        ' replaced only when it follows '=' or a quote and is followed by '/' or '\', so the name
        ' inside plain text or a longer word is left alone. Example: old "a_files", new "b_files":
        ' <img src="a_files/p.png"> becomes <img src="b_files/p.png">.
        Dim nOldLen As Integer = cWjjNameOld.Length
        Dim nOldPos As Integer = cStri.IndexOf(cWjjNameOld, StringComparison.CurrentCultureIgnoreCase)

        If nOldPos >= 0 Then
            Dim cChar1 As Char = cStri.Substring(nOldPos - 1, 1)
            Dim cChar2 As Char = cStri.Substring(nOldPos + nOldLen, 1)

            If cChar1 = "=" OrElse cChar1 = """" Then '="我的文件夹_files\1.htm"
                If cChar2 = "/" OrElse cChar2 = "\" Then
                    cResult = cStri.Substring(0, nOldPos) & cWjjNameNew & cStri.Substring(nOldPos + nOldLen)
                End If
            End If
        End If

        Return cResult
    End Function
#End Region

    ''' <summary>
    ''' The overloads default to every file ("*.*") in all subfolders.
    ''' </summary>
    Public Shared Function GetRelaFiles(ByVal DtSourcePath As String) As System.Array
        Return GetRelaFiles(DtSourcePath, "*.*")
    End Function
    Public Shared Function GetRelaFiles(ByVal cDirPath As String, ByVal cSearch As String) As System.Array
        Return GetRelaFiles(cDirPath, cSearch, SearchOption.AllDirectories)
    End Function
    Public Shared Function GetRelaFiles(ByVal cDirPath As String, ByVal cSearch As String, ByVal nSearOption As SearchOption) As System.Array
        Dim cFiles() As String = Nothing

        If System.IO.Directory.Exists(cDirPath) = True Then
            cFiles = System.IO.Directory.GetFiles(cDirPath, cSearch, nSearOption)

            If cFiles IsNot Nothing AndAlso cFiles.Length > 0 Then
                ' Returns Nothing when the folder is missing, otherwise paths made relative by
                ' cutting off cDirPath plus one separator, e.g. "C:\d" with a found "C:\d\s\x.png"
                ' gives "s\x.png"; a folder with no matches gives an empty array.
                Dim nLen As Integer = (cDirPath & "\").Length
                For zi As Integer = 0 To cFiles.Length - 1
                    cFiles(zi) = cFiles(zi).Substring(nLen)
                Next
            End If
        End If

        Return cFiles
    End Function

    ''' <summary>
    ''' Returns the expected preview path for a Word-type file, or "" for any other type, without
    ''' checking that it exists. Web paths are switched to '/' separators; a local "C:\docs\r.doc"
    ''' maps to "C:\docs\_TempFjPreview\r.doc.htm", keeping the original extension inside the name.
    ''' </summary>
    Public Shared Function z_GetPreview_htm(ByVal cFjFile As String) As String
        Dim cExt As String = System.IO.Path.GetExtension(cFjFile)
        If modEvrerelFunc.GetFileType(cExt) <> FileType.Word Then
            Return ""
        End If

        Dim cFjFile_Pre As String      '预览文件路径及文件名
        Dim cFjFileName As String
        Dim cFjFilePath As String

        If modEvrerelJudge.IsWebPath(cFjFile) Then
            cFjFile = cFjFile.Replace("\", "/")
            cFjFilePath = namStrings.GetLastFgfLeft(cFjFile, "/")
            cFjFileName = namStrings.GetLastFgfRight(cFjFile, "/")
            cFjFile_Pre = cFjFilePath & "/_TempFjPreview/" & cFjFileName & ".htm"
        Else
            cFjFilePath = System.IO.Path.GetDirectoryName(cFjFile)
            cFjFileName = System.IO.Path.GetFileName(cFjFile)
            cFjFile_Pre = cFjFilePath & "\_TempFjPreview\" & cFjFileName & ".htm"
        End If

        Return cFjFile_Pre
    End Function

    ''' <summary>
    ''' Appends ".htm" to the whole attachment name, matching the naming z_GetPreview_htm uses.
    ''' </summary>
    Private Shared Function z_GetPrevName(ByVal cFjName As String) As String
        Return cFjName & ".htm"
    End Function

    ' 功能：处理预览文件
    Private Shared Function CheckFjPreview(ByVal cSourceF As String, ByVal cTargetF As String, ByVal nDetail As DatumOperDetail, ByVal lFlag As Boolean) As String
        ' Repeats a Word-type file's action on its existing preview: for delete the target is
        ' unused, for rename the preview takes the new name plus ".htm" in its own folder, and for
        ' copy and move it goes into _TempFjPreview under the target folder. Because this is a
        ' file action, the nested FileSysOperation also carries the preview's companion folder;
        ' its result is ignored and "" is always returned.
        Dim cFjFile_Pre As String = z_GetPreview_htm(cSourceF)  '获取附件的预处理文件路径
        If cFjFile_Pre = "" OrElse (Not System.IO.File.Exists(cFjFile_Pre)) Then
            Return ""
        End If

        Dim cFjFile_Targe As String     '目标文件
        If nDetail = DatumOperDetail.DeleteFile Then
            cFjFile_Targe = ""
        ElseIf nDetail = DatumOperDetail.RenameFile Then
            cFjFile_Targe = z_GetPrevName(cTargetF)
        ElseIf nDetail = DatumOperDetail.CopyFile OrElse nDetail = DatumOperDetail.MoveFile Then
            Dim cFjFilePath As String = System.IO.Path.GetDirectoryName(cTargetF) '附件的路径
            Dim cFjName As String = System.IO.Path.GetFileName(cTargetF)
            Dim cFjName_Pre As String = z_GetPrevName(cFjName)
            cFjFile_Targe = cFjFilePath & "\_TempFjPreview\" & cFjName_Pre
        Else
            Return ""
        End If

        FileSysOperation(cFjFile_Pre, cFjFile_Targe, nDetail, lFlag)
        Return ""
    End Function

    ' 功能：获取 文档附件预处理子文件夹及文件
    Public Shared Function GetPrevAndChild(ByVal cDocFile As String) As String
        ' Builds a CRLF-separated list of relative names: "_TempFjPreview" first, then the preview
        ' file name, then each file of the preview's companion folder prefixed with that folder's
        ' name, e.g. a last line "r.doc_files\i.png". Returns Nothing when the document has no
        ' existing preview or anything throws.
        Dim cObjs As String = Nothing
        Dim cFil_pre As String = z_GetPreview_htm(cDocFile)
        If cFil_pre Is Nothing OrElse cFil_pre = "" Then
            Return Nothing
        End If

        If System.IO.File.Exists(cFil_pre) = False Then
            Return Nothing
        End If

        Try
            Dim cWjPre As String = "_TempFjPreview" '文件夹名在html文件前，避免下载同名文件
            cObjs = cWjPre & vbCrLf & System.IO.Path.GetFileName(cFil_pre)

            Dim cFils() As String
            Dim cWjj As String = GetHtmChildWjj(cFil_pre)
            If cWjj IsNot Nothing AndAlso cWjj.Length > 0 Then
                cFils = CType(GetRelaFiles(cWjj), String())

                If cFils IsNot Nothing AndAlso cFils.Length > 0 Then
                    Dim cWjjName As String = System.IO.Path.GetFileName(cWjj)
                    For zi As Integer = 0 To cFils.Length - 1
                        cFils(zi) = cWjjName & "\" & cFils(zi)
                    Next

                    cObjs = cObjs & vbCrLf & namArrays.ArrToStr(cFils, False)
                End If
            End If
        Catch ee As Exception
            cObjs = Nothing
        End Try
        Return cObjs
    End Function

    '功能：文件种类
    Public Shared Function GetFileType(ByVal cExtension As String) As FileType
        Return modEvrerelFunc.GetFileType(cExtension)
    End Function

    '功能：获取html的子文件夹名
    Public Shared Function GetHtmChildWjj(ByVal cHtmFile As String) As String
        ' Returns the full path of an HTML-type file's existing companion folder, built from its
        ' folder, its name without extension and the suffix GetHtmChildExten found; "" for other
        ' types or when no such folder exists.
        Dim cHtmChildWjj As String = ""
        Dim cExten As String = System.IO.Path.GetExtension(cHtmFile)
        Dim nFileType As FileType = GetFileType(cExten)

        If nFileType = FileType.Html Then
            Dim cHmtChildExten As String = GetHtmChildExten(cHtmFile)
            If cHmtChildExten IsNot Nothing AndAlso cHmtChildExten <> "" Then
                Dim cHtmPath As String = System.IO.Path.GetDirectoryName(cHtmFile)
                Dim cHtmFName As String = System.IO.Path.GetFileNameWithoutExtension(cHtmFile)

                cHtmChildWjj = cHtmPath & "\" & cHtmFName & cHmtChildExten
            End If
        End If

        Return cHtmChildWjj
    End Function

    '功能： 获取子文件夹名的后缀
    Public Shared Function GetHtmChildExten(ByVal cHtmFile As String) As String
        ' Tries "_files" before ".files" and returns the first suffix whose folder exists beside
        ' the file, or "" when neither does; the base name comes from namStrings.GetLastFgfLeft
        ' with ".".
        Dim cHtmChildExten As String = ""
        Dim cExtes() As String
        cExtes = New String() {"_files", ".files"}

        Dim cHtmNam As String = namStrings.GetLastFgfLeft(cHtmFile, ".")
        For Each exten2 As String In cExtes
            Dim cHtmChildWjj As String = cHtmNam & exten2
            If System.IO.Directory.Exists(cHtmChildWjj) Then
                cHtmChildExten = exten2
                Exit For
            End If
        Next

        Return cHtmChildExten
    End Function


    ''' <summary>
    ''' Returns 1 when cFPath may be used for a new file and 0 otherwise, telling the user why
    ''' through message boxes; an empty path, a name rejected by namFiles.FNameOk, a refused
    ''' overwrite, a failed delete or a folder failing namEnvironment.DirWriteOk each give 0.
    ''' </summary>
    Public Shared Function z_NewFileOk(ByVal cFPath As String) As Integer
        Dim lZer As Integer = 0

        If cFPath.Length = 0 Then
            MessageBox.Show("没有输入文件的路径名称！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return lZer
        End If

        Dim cFName As String = System.IO.Path.GetFileName(cFPath)
        If namFiles.FNameOk(cFName, 0, True) = False Then
            Return lZer
        End If

        ' Accepting the overwrite deletes the existing file at once, before any new file is
        ' written, and through FileSysOperation, so its companion folder and preview are deleted
        ' too.
        If System.IO.File.Exists(cFPath) Then
            Dim yn2 As DialogResult = MessageBox.Show(cFPath + vbCrLf + "该文件已经存在，是否覆盖该文件？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If yn2 <> DialogResult.Yes Then
                Return lZer
            Else
                Try
                    Dim cDelErr As String = FileSysOperation(cFPath, "", DatumOperDetail.DeleteFile, True)
                    If cDelErr <> "" Then
                        MessageBox.Show(cFPath + vbCrLf + "该文件正处于调用状态（请查看打开的窗口），不能被新文件覆盖！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return lZer
                    End If
                Catch ee As Exception
                    MessageBox.Show(cFPath + vbCrLf + "该文件正处于调用状态（请查看打开的窗口），不能被新文件覆盖！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return lZer
                End Try
            End If
        Else
            ' When the path has no backslash, or has one only at position 0, the folder write
            ' check is skipped.
            Dim n2 As Integer = cFPath.LastIndexOf("\")
            If n2 > 0 Then
                Dim cFDirPath As String = cFPath.Substring(0, n2)
                If namEnvironment.DirWriteOk(cFDirPath, True) = False Then
                    Return lZer
                End If
            End If
        End If

        Return 1
    End Function

End Class
