' 文件及其附属（网页 _files/.files 文件夹、Word 预览）、压缩、未注册、字体设置文件、控件
Public Class FileZipControlTests
    Implements IDisposable
    ''' <summary>
    ''' Each instance gets its own uniquely named temp folder, and xUnit builds a new instance for
    ''' every test, so tests never see each other's files; Dispose removes the folder recursively.
    ''' </summary>
    Private ReadOnly cDir As String = Path.Combine(Path.GetTempPath(), "fzc_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(cDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(cDir) Then Directory.Delete(cDir, True)
    End Sub

    ''' <summary>
    ''' Joins with a literal "/" so that a relative name such as "b_files/p.png" works as written;
    ''' every path handed to the code under test is built this way.
    ''' </summary>
    Private Function P(ByVal cRela As String) As String
        Return cDir & "/" & cRela
    End Function

    ' 写文件（先建其文件夹）
    Private Sub Put(ByVal cRela As String, Optional ByVal cText As String = "x")
        ' Creating the parent folder first lets one call write a nested name like
        ' "_TempFjPreview/a.doc_files/x.png"; CreateDirectory does nothing when the folder already
        ' exists.
        Directory.CreateDirectory(Path.GetDirectoryName(P(cRela)))
        File.WriteAllText(P(cRela), cText)
    End Sub

    Private Function Has(ByVal cRela As String) As Boolean
        ' True for either a file or a folder, so one check covers both a page and its companion
        ' folder.
        Return File.Exists(P(cRela)) OrElse Directory.Exists(P(cRela))
    End Function

    ' 相对路径统一为 "\" 并排序（Linux 上 GetFiles 给 "/"）
    Private Shared Function Sorted(ByVal aFiles As IEnumerable(Of String)) As String()
        ' Ordinal ordering makes the expected arrays independent of culture and of GetFiles order;
        ' e.g. "a.doc_files/x.png" becomes "a.doc_files\x.png" and sorts after
        ' "a.doc_files\s\y.png" because "s" comes before "x".
        Return aFiles.Select(Function(c) c.Replace("/", "\")).OrderBy(Function(c) c, StringComparer.Ordinal).ToArray
    End Function

    ''' <summary>
    ''' Checks that an .htm page's "&lt;name&gt;_files" folder travels with the page: copy
    ''' duplicates the folder and rewrites the src in the copy only, rename and move carry the
    ''' folder along, and delete removes it.
    ''' </summary>
    <Fact> Public Sub FileSysOperation_PageFolderFollowsCopyRenameMoveDelete()
        Dim cPage As String = "<html><img src=""b_files/p.png"" alt=""b_files""></html>"
        Put("b.htm", cPage) : Put("b_files/p.png")
        ' An empty string is the success result of FileSysOperation; the last argument is the
        ' overwrite flag.
        Assert.Equal("", modFileSystem.FileSysOperation(P("b.htm"), P("c.htm"), DatumOperDetail.CopyFile, False))
        Assert.True(Has("c_files/p.png") AndAlso Has("b_files/p.png"))
        Assert.Equal(cPage, File.ReadAllText(P("b.htm")))
        ' Only the src attribute is rewritten; the alt value "b_files" keeps its old text, which
        ' is why the expectation replaces only the "src=" form.
        Assert.Equal(cPage.Replace("src=""b_files", "src=""c_files"), File.ReadAllText(P("c.htm")))

        ' For RenameFile the target is a bare file name, not a path; the folder is renamed to
        ' "d_files" and the src is rewritten to match.
        Assert.Equal("", modFileSystem.FileSysOperation(P("c.htm"), "d.htm", DatumOperDetail.RenameFile, False))
        Assert.True(Has("d.htm") AndAlso Has("d_files/p.png"))
        Assert.False(Has("c.htm") OrElse Has("c_files"))
        Assert.Equal(cPage.Replace("src=""b_files", "src=""d_files"), File.ReadAllText(P("d.htm")))

        ' MoveFile takes a full target path, and the companion folder moves into the same
        ' destination folder.
        Assert.Equal("", modFileSystem.FileSysOperation(P("d.htm"), P("sub/d.htm"), DatumOperDetail.MoveFile, False))
        Assert.True(Has("sub/d.htm") AndAlso Has("sub/d_files/p.png"))
        Assert.False(Has("d.htm") OrElse Has("d_files"))

        ' 删除带走 "_files" 与 ".files"；不存在的源不算错
        Put("e.html") : Put("e.files/q.png")
        For Each cFile As String In {"sub/d.htm", "e.html", "none.htm"}
            ' For DeleteFile the target argument is passed as an empty string.
            Assert.Equal("", modFileSystem.FileSysOperation(P(cFile), "", DatumOperDetail.DeleteFile, False))
        Next
        Assert.False(Has("sub/d.htm") OrElse Has("sub/d_files") OrElse Has("e.html") OrElse Has("e.files"))
        ' The page from the first copy survives, so a delete touches only the named page and its
        ' own folder.
        Assert.True(Has("b.htm") AndAlso Has("b_files/p.png"))
    End Sub

    ''' <summary>
    ''' A Word document has no sibling folder; its preview page "&lt;name&gt;.htm" and that page's
    ''' "&lt;name&gt;_files" folder sit in a "_TempFjPreview" folder beside the document and follow
    ''' each file operation.
    ''' </summary>
    <Fact> Public Sub FileSysOperation_WordPreviewFollowsCopyRenameMoveDelete()
        ' The preview page's src is relative to the preview folder, e.g. "a.doc_files/x.png".
        Put("a.doc") : Put("_TempFjPreview/a.doc.htm", "<img src=""a.doc_files/x.png"">") : Put("_TempFjPreview/a.doc_files/x.png")
        Assert.Equal("", modFileSystem.FileSysOperation(P("a.doc"), P("b.doc"), DatumOperDetail.CopyFile, False))
        Assert.True(Has("b.doc") AndAlso Has("_TempFjPreview/b.doc_files/x.png") AndAlso Has("_TempFjPreview/a.doc_files/x.png"))
        ' Copying rewrites the copied preview's src from "a.doc_files" to "b.doc_files" while the
        ' original preview stays.
        Assert.Equal("<img src=""b.doc_files/x.png"">", File.ReadAllText(P("_TempFjPreview/b.doc.htm")))

        Assert.Equal("", modFileSystem.FileSysOperation(P("b.doc"), "c.doc", DatumOperDetail.RenameFile, False))
        Assert.True(Has("c.doc") AndAlso Has("_TempFjPreview/c.doc_files/x.png"))
        Assert.False(Has("b.doc") OrElse Has("_TempFjPreview/b.doc.htm") OrElse Has("_TempFjPreview/b.doc_files"))
        Assert.Equal("<img src=""c.doc_files/x.png"">", File.ReadAllText(P("_TempFjPreview/c.doc.htm")))

        ' After the move the preview lands in "sub/_TempFjPreview", a preview folder beside the
        ' new location, which did not exist before.
        Assert.Equal("", modFileSystem.FileSysOperation(P("c.doc"), P("sub/c.doc"), DatumOperDetail.MoveFile, False))
        Assert.True(Has("sub/c.doc") AndAlso Has("sub/_TempFjPreview/c.doc.htm") AndAlso Has("sub/_TempFjPreview/c.doc_files/x.png"))
        Assert.False(Has("_TempFjPreview/c.doc.htm") OrElse Has("_TempFjPreview/c.doc_files"))
        ' Moving back puts c.doc beside a.doc again, so the delete below runs in the top folder.
        Assert.Equal("", modFileSystem.FileSysOperation(P("sub/c.doc"), P("c.doc"), DatumOperDetail.MoveFile, False))

        Assert.Equal("", modFileSystem.FileSysOperation(P("c.doc"), "", DatumOperDetail.DeleteFile, False))
        Assert.False(Has("c.doc") OrElse Has("_TempFjPreview/c.doc.htm") OrElse Has("_TempFjPreview/c.doc_files"))
        ' a.doc's preview survives, so the delete removes only the preview belonging to the
        ' deleted document.
        Assert.True(Has("a.doc") AndAlso Has("_TempFjPreview/a.doc.htm"))
    End Sub

    ''' <summary>
    ''' Checks the refusal messages for an existing target when overwrite is False, that a refused
    ''' operation leaves both sides unchanged, that overwrite replaces the page and brings its
    ''' folder, and a rename that differs only in case.
    ''' </summary>
    <Fact> Public Sub FileSysOperation_RefusesExistingTargetUnlessOverwriteAndRenamesByCase()
        Put("b.htm", "new") : Put("b_files/p.png") : Put("c.htm", "old") : Put("f1/x") : Put("f2/y")
        ' The exact message strings are compared, so any change of wording in FileSysOperation
        ' breaks these assertions.
        Assert.Equal("目标已有同名文件！", modFileSystem.FileSysOperation(P("b.htm"), P("c.htm"), DatumOperDetail.CopyFile, False))
        Assert.Equal("目标已有同名文件！", modFileSystem.FileSysOperation(P("b.htm"), P("c.htm"), DatumOperDetail.MoveFile, False))
        Assert.Equal("old", File.ReadAllText(P("c.htm")))
        Assert.True(Has("b.htm"))
        ' No "c_files" appears, so the refused copy and move did not carry the companion folder
        ' either.
        Assert.False(Has("c_files"))
        ' Folder operations report an existing folder target with a message of their own.
        Assert.Equal("目标已有同名文件夹！", modFileSystem.FileSysOperation(P("f1"), P("f2"), DatumOperDetail.CopyFolder, False))
        Assert.Equal("目标已有同名文件夹！", modFileSystem.FileSysOperation(P("f1"), P("f2"), DatumOperDetail.MoveFolder, False))
        ' f1 still holds x and f2 has not received it, so the refused folder copy and move changed
        ' nothing.
        Assert.True(Has("f1/x") AndAlso Not Has("f2/x"))

        ' With the overwrite flag True the same copy succeeds, replacing "old" with "new".
        Assert.Equal("", modFileSystem.FileSysOperation(P("b.htm"), P("c.htm"), DatumOperDetail.CopyFile, True))
        Assert.Equal("new", File.ReadAllText(P("c.htm")))
        Assert.True(Has("c_files/p.png"))

        ' 只差大小写的改名经随机名两步完成，页面的文件夹随之改名
        Assert.Equal("", modFileSystem.FileSysOperation(P("b.htm"), "B.htm", DatumOperDetail.RenameFile, False))
        ' GetFileSystemEntries gives names as stored on disk, so this checks the real letter case
        ' of the renamed entries.
        Dim aNames() As String = Directory.GetFileSystemEntries(cDir).Select(Function(c) Path.GetFileName(c)).ToArray
        ' "B.htm" and "B_files" both appear with a capital B and no leftover temporary name
        ' remains; ordinal order puts "B" before "c" and "." before "_".
        Assert.Equal({"B.htm", "B_files", "c.htm", "c_files", "f1", "f2"}, aNames.OrderBy(Function(c) c, StringComparer.Ordinal).ToArray)
    End Sub

    ''' <summary>
    ''' Each row pairs an input extension with the expected FileType, mixing a leading dot or none
    ''' and any letter case; the last three rows, an unknown extension, an empty string and Nothing,
    ''' all expect FileType.None.
    ''' </summary>
    <Fact> Public Sub GetFileType_MapsExtensionsWithOrWithoutDotInAnyCase()
        Dim aCases(,) As Object = {{".TXT", FileType.Text}, {"htm", FileType.Html}, {".Html", FileType.Html},
            {"doc", FileType.Word}, {".DOCX", FileType.Word}, {"rtf", FileType.Word}, {"xls", FileType.Excel}, {".xlsx", FileType.Excel},
            {"PPT", FileType.Powerpoint}, {"pptx", FileType.Powerpoint}, {".wps", FileType.Wps}, {"et", FileType.Et},
            {".zip", FileType.Zip}, {"RAR", FileType.Rar}, {"jpg", FileType.Picture}, {".JPEG", FileType.Picture},
            {"gif", FileType.Picture}, {"png", FileType.Picture}, {".bmp", FileType.Picture},
            {".pdf", FileType.None}, {"", FileType.None}, {Nothing, FileType.None}}
        For i As Integer = 0 To aCases.GetLength(0) - 1
            ' CStr(Nothing) yields Nothing in Visual Basic, so the last row passes a null
            ' reference to GetFileType.
            Assert.Equal(CType(aCases(i, 1), FileType), modEvrerelFunc.GetFileType(CStr(aCases(i, 0))))
        Next
    End Sub

    <Fact> Public Sub z_GetPreview_htm_BuildsWebAndLocalPreviewPaths()
        Assert.Equal("http://srv/fj/_TempFjPreview/a.doc.htm", modFileSystem.z_GetPreview_htm("http://srv/fj/a.doc"))
        Assert.Equal("HTTPS://srv/fj/_TempFjPreview/a.RTF.htm", modFileSystem.z_GetPreview_htm("HTTPS://srv\fj\a.RTF"))
        ' A local path comes back with "\" separators, so P("a.docx"), built with "/", yields cDir
        ' & "\_TempFjPreview\a.docx.htm".
        Assert.Equal(cDir & "\_TempFjPreview\a.docx.htm", modFileSystem.z_GetPreview_htm(P("a.docx")))
        ' An extension outside the Word group gives an empty string rather than a path.
        Assert.Equal("", modFileSystem.z_GetPreview_htm("http://srv/fj/a.pdf"))
    End Sub

    ''' <summary>
    ''' GetPrevAndChild returns lines joined by vbCrLf: the preview folder name, the preview page
    ''' name, then each file under the page's "_files" folder, at any depth, relative to the preview
    ''' folder.
    ''' </summary>
    <Fact> Public Sub GetPrevAndChild_ListsPreviewFolderFileAndChildFiles()
        Put("_TempFjPreview/a.doc.htm") : Put("_TempFjPreview/a.doc_files/x.png") : Put("_TempFjPreview/a.doc_files/s/y.png")
        Dim aLines() As String = modFileSystem.GetPrevAndChild(P("a.doc")).Split({vbCrLf}, StringSplitOptions.None)
        ' Only the first two lines have a fixed order; the rest follow GetFiles order and are
        ' compared after Sorted.
        Assert.Equal({"_TempFjPreview", "a.doc.htm"}, aLines.Take(2).ToArray)
        Assert.Equal({"a.doc_files\s\y.png", "a.doc_files\x.png"}, Sorted(aLines.Skip(2)))
        Put("_TempFjPreview/g.docx.htm")
        ' Without a "_files" folder only the two header lines come back, with no trailing line
        ' break.
        Assert.Equal("_TempFjPreview" & vbCrLf & "g.docx.htm", modFileSystem.GetPrevAndChild(P("g.docx")))
        ' A document with no preview page gives Nothing, not an empty string.
        Assert.Null(modFileSystem.GetPrevAndChild(P("e.doc")))
        ' The preview page itself, passed as a document, also gives Nothing.
        Assert.Null(modFileSystem.GetPrevAndChild(P("_TempFjPreview/a.doc.htm")))
    End Sub

    <Fact> Public Sub GetRelaFiles_GivesPathsRelativeToFolderByMaskAndDepth()
        Put("d/x.txt") : Put("d/s/y.png")
        ' With no mask or depth given, GetRelaFiles lists every file in all subfolders, each
        ' relative to the given folder.
        Assert.Equal({"s\y.png", "x.txt"}, Sorted(CType(modFileSystem.GetRelaFiles(P("d")), String())))
        Assert.Equal({"s\y.png"}, Sorted(CType(modFileSystem.GetRelaFiles(P("d"), "*.png"), String())))
        Assert.Equal({"x.txt"}, Sorted(CType(modFileSystem.GetRelaFiles(P("d"), "*.*", SearchOption.TopDirectoryOnly), String())))
        ' A missing folder gives Nothing rather than an empty array.
        Assert.Null(modFileSystem.GetRelaFiles(P("none")))
    End Sub

    ''' <summary>
    ''' Compress returns 1 when a package is written, 0 when nothing matched and -1 on error, as the
    ''' next test shows; DeCompress returns 0 on success.
    ''' </summary>
    <Fact> Public Sub Compress_KeepsSubfolderPathsAndDeCompressRestoresThem()
        Put("src/x.txt", "one") : Put("src/s/y.txt", "two") : Put("src/z.bin", "three")
        Dim cErr As String = ""
        ' The package path mixes "/" and "\", yet the package is read back at P("zip/pack.zip"),
        ' so "\" is taken as a separator and the zip folder is created.
        Assert.Equal(1, modPkzip.Compress(cDir & "/zip\pack.zip", P("src/*.txt"), SearchOption.AllDirectories, cErr))
        ' The mask "*.txt" with AllDirectories picks x.txt and s/y.txt; entries keep their path
        ' under src, so s/y.txt extracts to out/s/y.txt.
        Assert.Equal(0, modPkzip.DeCompress(P("zip/pack.zip"), P("out"), 0))
        Assert.Equal("one", File.ReadAllText(P("out/x.txt")))
        Assert.Equal("two", File.ReadAllText(P("out/s/y.txt")))
        ' z.bin does not match the mask, so it is absent from the package.
        Assert.False(Has("out/z.bin"))
        ' 不带 "\" 的包名放在第一个文件旁
        Assert.Equal(1, modPkzip.Compress("bare.zip", P("src/*.bin"), SearchOption.TopDirectoryOnly, cErr))
        ' "bare.zip" has no separator, so it lands in src beside the only matched file, z.bin.
        Assert.True(Has("src/bare.zip"))
        ' cErr stays empty after successful calls, so success appends nothing to it.
        Assert.Equal("", cErr)
        ' 根文件夹的路径已带分隔符，包内名称仍完整
        Dim cRootFile As String = "/fzc_" & Guid.NewGuid.ToString("N") & ".txt"
        File.WriteAllText(cRootFile, "root")
        Try
            Assert.Equal(1, modPkzip.Compress(cDir & "/zip\root.zip", cRootFile, SearchOption.TopDirectoryOnly, cErr))
        Finally
            File.Delete(cRootFile)
        End Try
        Assert.Equal(0, modPkzip.DeCompress(P("zip/root.zip"), P("out"), 0))
        ' Extraction yields P("out") & cRootFile, so the entry name is the whole file name.
        Assert.Equal("root", File.ReadAllText(P("out") & cRootFile))
    End Sub

    ''' <summary>
    ''' Separates the return codes: 0 when nothing matches or the source folder is missing, with no
    ''' package created, and -1 on errors, which append a line to cErr.
    ''' </summary>
    <Fact> Public Sub Compress_NothingToPackIsZeroAndErrorsAreMinusOne()
        Put("src/x.txt")
        ' cErr starts with earlier text to show that messages are appended after it, each ended by
        ' vbNewLine.
        Dim cErr As String = "earlier" & vbNewLine
        Assert.Equal(0, modPkzip.Compress(P("p.zip"), P("src/*.none"), SearchOption.AllDirectories, cErr))
        Assert.Equal(0, modPkzip.Compress(P("p.zip"), P("nodir/*.txt"), SearchOption.AllDirectories, cErr))
        Assert.False(Has("p.zip"))
        Assert.Equal(-1, modPkzip.Compress("", P("src/*.txt"), SearchOption.AllDirectories, cErr))
        ' Only the empty-name call added a message; the two calls that returned 0 added none.
        Assert.Equal("earlier" & vbNewLine & "压缩包文件名不能为空值或Nothing 。" & vbNewLine, cErr)
        ' 关包时写不下（磁盘满）
        Assert.Equal(-1, modPkzip.Compress("/dev\full", P("src/*.txt"), SearchOption.AllDirectories, cErr))
        ' A missing package gives -1 and the output folder is not created.
        Assert.Equal(-1, modPkzip.DeCompress(P("missing.zip"), P("out"), 0))
        Assert.False(Has("out"))
    End Sub

    ''' <summary>
    ''' With shaDefaultPath set to the empty temp folder, the program stays unregistered: an empty
    ''' and a malformed code are both rejected by z_IsZchm and z_SaveRegFile, and nothing is written
    ''' to that folder.
    ''' </summary>
    <Fact> Public Sub Unregistered_StaysUnregisteredAndWrongCodeIsRefused()
        ' shaDefaultPath is shared state, so Finally resets it to keep later tests out of this
        ' folder.
        namEnvironment.shaDefaultPath = cDir
        Try
            Dim oZchm As New claZchm()
            ' z_GetZchm runs before the checks, so IsRegist reflects the state it loaded.
            oZchm.z_GetZchm(False, InsideVersion.通用信息管理系统)
            Assert.False(claZchm.IsRegist())
            Assert.Equal(XxkIsFull.NullValue, modXxkState.z_GetXxkIsFull(""))
            For Each cCode As String In {"", "ABCDEFGHIJKLMNOP"}
                Assert.False(oZchm.z_IsZchm(cCode, False, InsideVersion.通用信息管理系统))
                Assert.Equal("注册号码有误！", oZchm.z_SaveRegFile(cCode, False, InsideVersion.通用信息管理系统))
            Next
            ' The folder stays empty, so a refused code writes no registration file.
            Assert.Empty(Directory.GetFileSystemEntries(cDir))
            Assert.False(claZchm.IsRegist())
        Finally
            namEnvironment.shaDefaultPath = ""
        End Try
    End Sub

    <Fact> Public Sub z_ChecSbm_ChecksLengthPrefixAndForm()
        ' The three messages report too few characters, a wrong code and a wrong form.
        Const cLack As String = "‘软件识别码’缺少字符！", cPre As String = "‘软件识别码’有误！", cForm As String = "‘软件识别码’格式有误！"
        Assert.Equal(cLack, modShoftRegi.z_ChecSbm(Nothing))
        ' "LH1234567" has 9 characters and gets the too-short message, while "LH12345678" with 10
        ' passes.
        Assert.Equal(cLack, modShoftRegi.z_ChecSbm("LH1234567"))
        Assert.Equal(cPre, modShoftRegi.z_ChecSbm("XX12345678"))
        ' The prefix check is case-sensitive: "lh" fails where "LH" passes.
        Assert.Equal(cPre, modShoftRegi.z_ChecSbm("lh12345678"))
        Assert.Equal("", modShoftRegi.z_ChecSbm("LH12345678"))
        ' Spaces are accepted in this "SV" form.
        Assert.Equal("", modShoftRegi.z_ChecSbm("SV 1234 5678 9012 34"))
        ' Form errors are matched with StartsWith, so the message may carry more text after the
        ' fixed part.
        Assert.StartsWith(cForm, modShoftRegi.z_ChecSbm("LH 1234567"))
        Assert.StartsWith(cForm, modShoftRegi.z_ChecSbm("CJ1234567890"))
        ' "TK00000000" gets past the length and prefix checks and fails only on form.
        Assert.StartsWith(cForm, modShoftRegi.z_ChecSbm("TK00000000"))
    End Sub

    <Fact> Public Sub z_StrChan_b_And_z_CharChan_b_ShiftDownWithWrap()
        ' z_StrChan_b shifts each digit down by the given amount and wraps below 0: "5921" by 3
        ' gives 5→2, 9→6, 2→9, 1→8, i.e. "2698"; a letter also maps to a digit, "a" giving "7".
        Assert.Equal("2698", modShoftRegi.z_StrChan_b("5921", 3))
        Assert.Equal("7", modShoftRegi.z_StrChan_b("a", 3))
        ' z_CharChan_b takes its shift from the InsideVersion value: "1"→"9", "8"→"3" and "1"→"0"
        ' are shifts of 2, 5 and 1 for the three versions shown.
        Assert.Equal("9"c, modShoftRegi.z_CharChan_b("1"c, InsideVersion.学生成绩管理系统))
        Assert.Equal("3"c, modShoftRegi.z_CharChan_b("8"c, InsideVersion.学校信息管理系统))
        Assert.Equal("0"c, modShoftRegi.z_CharChan_b("1"c, InsideVersion.共享权限设置))
    End Sub

    ''' <summary>
    ''' Round-trips the font settings through Pubunit.xml in shaDataConllPath, checks that an
    ''' unknown font name reads back as "宋体", and that a damaged file is neither read nor
    ''' overwritten.
    ''' </summary>
    <Fact> Public Sub Pubunit_SavesFontAndReadsItBackWithFallback()
        ' An installed family name is used so the saved name can survive the read-back.
        Dim cFont As String = System.Drawing.FontFamily.Families(0).Name
        namEnvironment.shaDataConllPath = cDir
        Try
            claPubunit.cjFontSize = 14.5F : claPubunit.cjFontType = cFont
            Assert.True(claPubunit.SavePubunit())
            ' SavePubunit writes exactly one file, Pubunit.xml, into the folder.
            Assert.Equal({"Pubunit.xml"}, Directory.GetFileSystemEntries(cDir).Select(Function(c) Path.GetFileName(c)).ToArray)
            ' The values are changed before InitPropValue so the asserts pass only if they are
            ' reread from the file.
            claPubunit.cjFontSize = 9 : claPubunit.cjFontType = "x"
            claPubunit.InitPropValue()
            Assert.Equal(14.5F, claPubunit.cjFontSize)
            Assert.Equal(cFont, claPubunit.cjFontType)

            claPubunit.cjFontType = "NoSuchFont_" & Guid.NewGuid.ToString("N")
            Assert.True(claPubunit.SavePubunit())
            claPubunit.InitPropValue()
            ' Saving a nonexistent font name succeeds, but reading it back falls back to "宋体".
            Assert.Equal("宋体", claPubunit.cjFontType)

            ' 文件坏了：不写、不报错，返回 False
            File.WriteAllText(P("Pubunit.xml"), "<BootNode>")
            claPubunit.InitPropValue()
            ' With a malformed file InitPropValue leaves the current values as they were.
            Assert.Equal(14.5F, claPubunit.cjFontSize)
            Assert.Equal("宋体", claPubunit.cjFontType)
            Assert.False(claPubunit.SavePubunit())
            Assert.Equal("<BootNode>", File.ReadAllText(P("Pubunit.xml")))
        Finally
            namEnvironment.shaDataConllPath = ""
            ' The shared properties go back to 11 and "宋体" so other tests start from the same
            ' values.
            claPubunit.cjFontSize = 11 : claPubunit.cjFontType = "宋体"
        End Try
    End Sub

    ''' <summary>
    ''' z_ItemAdd looks up the box's trimmed text among the items, ignoring case; a match is
    ''' selected, otherwise the trimmed text is added and selected, as " Gamma " becomes "Gamma" at
    ''' index 2.
    ''' </summary>
    <Fact> Public Sub cjComboBox_ItemAddSelectsExistingIgnoringCaseElseAddsText()
        Using oBox As New cjComboBox()
            ' The drop-down shows 18 items.
            Assert.Equal(18, oBox.MaxDropDownItems)
            oBox.Text = "new" : oBox.z_ItemAdd()
            Assert.Equal(0, oBox.SelectedIndex)
            oBox.Items.Add("Beta")
            ' "BETA" selects the existing "Beta" instead of adding a duplicate.
            oBox.Text = "BETA" : oBox.z_ItemAdd()
            Assert.Equal(1, oBox.SelectedIndex)
            oBox.Text = " Gamma " : oBox.z_ItemAdd()
            Assert.Equal({"new", "Beta", "Gamma"}, oBox.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
            Assert.Equal(2, oBox.SelectedIndex)
        End Using
    End Sub

    <Fact> Public Sub cjEditBox_ReadOnlyGreysAndHasItsContextMenu()
        Using oEdit As New cjEditBox()
            oEdit.CreateControl()
            ' ReadOnly switches BackColor between WhiteSmoke and White.
            oEdit.ReadOnly = True
            Assert.Equal(System.Drawing.Color.WhiteSmoke, oEdit.BackColor)
            oEdit.ReadOnly = False
            Assert.Equal(System.Drawing.Color.White, oEdit.BackColor)
            ' The box's own zo_CMStrip is the one set as ContextMenuStrip; it holds 8 items, a
            ' separator at index 6 and the select-all item last.
            Assert.Same(oEdit.zo_CMStrip, oEdit.ContextMenuStrip)
            Assert.Equal(8, oEdit.zo_CMStrip.Items.Count)
            Assert.IsType(Of System.Windows.Forms.ToolStripSeparator)(oEdit.zo_CMStrip.Items(6))
            Assert.StartsWith("全部选定", oEdit.zo_CMStrip.Items(7).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Builds a table from alternating values, each pair being a wjfl code and its flsm text, e.g.
    ''' ("01", "甲") is one row; callers must pass an even number of values.
    ''' </summary>
    Private Shared Function Wj2View(ByVal ParamArray aRows() As String) As DataView
        Dim oTable As New DataTable("Wj2")
        oTable.Columns.Add("wjfl") : oTable.Columns.Add("flsm")
        For i As Integer = 0 To aRows.Length - 1 Step 2
            oTable.Rows.Add(aRows(i), aRows(i + 1))
        Next
        Return oTable.DefaultView
    End Function

    ' 超过 62 时的提示框在 Xvfb 下会阻塞：计时器关掉它并计数，出错时测试失败而不挂起
    Private Shared Function Shown(ByVal oAct As Action) As Integer
        ' The WinForms timer ticks only while a message loop runs, such as a dialog's modal loop,
        ' so each open form is closed from inside that loop and counted; 0 means no form appeared
        ' while oAct ran.
        Dim nShown As Integer = 0
        Using oTimer As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler oTimer.Tick, Sub()
                                        ' ToArray copies OpenForms first because closing a form
                                        ' changes that collection during the loop.
                                        For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToArray
                                            nShown += 1 : oForm.Close()
                                        Next
                                    End Sub
            oTimer.Start() : oAct()
        End Using
        Return nShown
    End Function

    ''' <summary>
    ''' z_New builds a single root "FL" from the row with an empty wjfl and nests the other codes
    ''' beneath it; checking keeps at most one checked node on each root-to-leaf path.
    ''' </summary>
    <Fact> Public Sub cjTreeMult_BuildsTreeUnderRootAndKeepsOneCheckPerPath()
        Using oTree As New cjTreeMult()
            oTree.CreateControl()
            ' Node names are "FL" plus the code, and "0101" is placed under "01".
            oTree.z_New(Wj2View("", "全部", "01", "甲", "0101", "甲一", "02", "乙"), 0, "", 4)
            Dim oRoot As System.Windows.Forms.TreeNode = oTree.Nodes("FL")
            Assert.Equal(1, oTree.Nodes.Count)
            Assert.Equal("全部", oRoot.Text)
            Assert.Equal({"FL01", "FL02"}, oRoot.Nodes.Cast(Of System.Windows.Forms.TreeNode).Select(Function(o) o.Name).ToArray)
            Assert.Equal("FL0101", oRoot.Nodes("FL01").Nodes(0).Name)
            ' With no codes passed, z_GetCheckedWjfl returns the root's text and an empty code
            ' list.
            Assert.Equal({"全部", ""}, oTree.z_GetCheckedWjfl())

            oRoot.Nodes("FL01").Checked = True
            oRoot.Nodes("FL01").Nodes("FL0101").Checked = True
            oRoot.Nodes("FL02").Checked = True
            ' Checking the descendant FL0101 unchecks its ancestor FL01.
            Assert.False(oRoot.Nodes("FL01").Checked)
            ' The result holds the flsm texts joined with "; " and the codes joined with ",", in
            ' tree order.
            Assert.Equal({"甲一; 乙", "0101,02"}, oTree.z_GetCheckedWjfl())
            oRoot.Checked = True
            ' Checking the root unchecks every checked descendant.
            Assert.False(oRoot.Nodes("FL01").Nodes("FL0101").Checked OrElse oRoot.Nodes("FL02").Checked)
        End Using
    End Sub

    <Fact> Public Sub cjTreeMult_AllowsCheckedCodesUpTo62AndFreesOnUncheck()
        ' 19 个两位码各 3，加 "2001" 为 5：共 62
        Dim aRows As New List(Of String)
        For i As Integer = 1 To 20
            aRows.AddRange({i.ToString("00"), "n" & i.ToString})
        Next
        aRows.AddRange({"2001", "n2001"})
        Using oTree As New cjTreeMult()
            oTree.CreateControl()
            Assert.Equal(0, Shown(Sub()
                                      ' The initial list takes the codes at even indexes except
                                      ' "20", so 20 codes are checked: "01" to "19" plus "2001",
                                      ' reaching 62 without a dialog.
                                      oTree.z_New(Wj2View(aRows.ToArray), 0, String.Join(",", aRows.Where(Function(c, i) i Mod 2 = 0 AndAlso c <> "20")))
                                      Assert.Equal(20, oTree.z_GetCheckedWjfl()(1).Split(","c).Length)
                                      oTree.Nodes("FL01").Checked = False
                                      oTree.Nodes("FL20").Checked = True
                                  End Sub))
            ' Checking FL20 unchecks its descendant FL2001, so the list now holds "02" to "20", 19
            ' codes, and no dialog appeared.
            Assert.Equal("02,03,04,05,06,07,08,09,10,11,12,13,14,15,16,17,18,19,20", oTree.z_GetCheckedWjfl()(1))
            ' 刷新后重新计数：同样的 62 再次全部选中
            Assert.Equal(0, Shown(Sub() oTree.z_New(Wj2View(aRows.ToArray), 0, String.Join(",", aRows.Where(Function(c, i) i Mod 2 = 0 AndAlso c <> "20")))))
            Assert.Equal(20, oTree.z_GetCheckedWjfl()(1).Split(","c).Length)
        End Using
    End Sub
End Class
