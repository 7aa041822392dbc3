' Holds the program's font size and font name as shared fields and keeps them in Pubunit.xml under
' shaDataConllPath. InitPropValue reads both from /BootNode, keeps the defaults when the file is
' absent or reading fails, and then replaces a font name that is not installed. SavePubunit
' creates the file with default values when it is missing and writes the current fields back.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Xml
Imports dllCommon_cj

Public Class claPubunit
    Public Shared cjFontSize As Single = 11
    Public Shared cjFontType As String = "宋体"

    '''<summary>创建Pubunit.xml文件.</summary>
    Private Shared Function CreaPubunitFile(ByVal cPubunitFile As String) As String
        Dim cPubunitDir, cXmlDeclar As String
        Dim oXmlDecl As XmlDeclaration, oXmlTemp As XmlDocument
        Dim oNodeBoot, oNodeSon As XmlElement
        ' Returns an empty string on success, or the exception message if creating the directory
        ' or saving fails.
        CreaPubunitFile = ""

        Try
            '生成文件
            cPubunitDir = Path.GetDirectoryName(cPubunitFile)
            If Not Directory.Exists(cPubunitDir) Then Directory.CreateDirectory(cPubunitDir)

            '生成xml文件声明行
            cXmlDeclar = "1.0"
            oXmlTemp = New XmlDocument()
            oXmlDecl = oXmlTemp.CreateXmlDeclaration(cXmlDeclar, "utf-8", "")
            oXmlTemp.AppendChild(oXmlDecl)

            '加入根节点
            oNodeBoot = oXmlTemp.CreateElement("BootNode")
            oXmlTemp.AppendChild(oNodeBoot)

            'XML文档中，其他所有的节点都是在根节点下，依次建立并添加。
            oNodeSon = oXmlTemp.CreateElement("cjFontSize")
            ' The values written match the shared fields' defaults.
            oNodeSon.InnerText = "11"
            oNodeBoot.AppendChild(oNodeSon)

            oNodeSon = oXmlTemp.CreateElement("cjFontType")
            oNodeSon.InnerText = "宋体"
            oNodeBoot.AppendChild(oNodeSon)
            oXmlTemp.Save(cPubunitFile)

        Catch oErr As Exception
            CreaPubunitFile = oErr.Message
        End Try
    End Function

    '''<summary>初始化当前类公共属性的值.</summary>
    '''<remarks>如果读取失败，则赋默认值： 11,宋体，不报错.</remarks>
    Public Shared Sub InitPropValue()
        Dim cFilepath As String, oXmlObj As claXmlOper
        cFilepath = shaDataConllPath & "\Pubunit.xml"

        ' The path is already built, but nothing is read while shaDataConllPath is empty; the
        ' defaults stay.
        If shaDataConllPath = "" Then
            MessageBox.Show("程序错误！，尚未给 .shaDataConllPath 赋值。", _
                            "claPubunit.InitPropValue --提示", MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        If File.Exists(cFilepath) = True Then
            Try
                oXmlObj = New claXmlOper(cFilepath)
                ' Val turns non-numeric text into 0, so a bad size entry gives 0 rather than an
                ' error.
                cjFontSize = Val(oXmlObj.GetNodeVal("/BootNode/cjFontSize"))
                cjFontType = oXmlObj.GetNodeVal("/BootNode/cjFontType")

            Catch oErr As Exception
                '程序不控制错误提示. 
            End Try
        End If

        'cjFontType 是否在系统中已安装的字体集中找得到.
        ChecFontName(cjFontType)
    End Sub

    '''<summary>保存Shared Fields的当前值.成功，则返回True,否则，返回False.
    ''' </summary>
    ''' <remarks>失败，不报错!不给出提示！</remarks>
    Public Shared Function SavePubunit() As Boolean
        Dim cFilepath, cErrMsg As String, oXmlObj As claXmlOper

        cFilepath = shaDataConllPath & "\Pubunit.xml"
        ' CreaPubunitFile's returned message is not checked here.
        If File.Exists(cFilepath) = False Then Call CreaPubunitFile(cFilepath)

        oXmlObj = New claXmlOper(cFilepath)
        oXmlObj.ChangeNodeVal("/BootNode/cjFontSize", cjFontSize.ToString, False)
        oXmlObj.ChangeNodeVal("/BootNode/cjFontType", cjFontType, False)
        cErrMsg = oXmlObj.UpdateXmlFile()

        ' UpdateXmlFile signals failure by returning a non-empty message.
        If cErrMsg <> "" Then Return False
        Return True
    End Function

    '''<summary>查询cFontName是否在系统中已安装的字体集中找得到.若找不到，则赋‘宋体’.</summary>
    '''<remarks>不管是输入的cFontName是否在系统中已安装的字体集中找得到，都会用cFontName接收最终的字体名称。
    ''' </remarks>
    Public Shared Sub ChecFontName(ByRef cFontName As String)
        Dim oFontFamily As System.Drawing.FontFamily, bFound As Boolean = False

        ' Matches the name exactly, case-sensitively, against every installed family; with no
        ' match the caller's variable receives the default font name.
        For Each oFontFamily In System.Drawing.FontFamily.Families
            If cFontName = oFontFamily.Name Then
                bFound = True
                Exit For
            End If
        Next

        If bFound = False Then cFontName = "宋体"
    End Sub
End Class
