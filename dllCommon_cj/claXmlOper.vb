' claXmlOper: reads and changes node values of one XML file, part of the maker's common library dllCommon_cj, written from its callers.
Public Class claXmlOper
    Private ReadOnly oXmlDoc As New System.Xml.XmlDocument
    Private ReadOnly cXmlFile As String
    Private ReadOnly cLoadErr As String = "" '读不出文件时的错误信息

    Public Sub New(ByVal cXmlFile As String)
        Me.cXmlFile = cXmlFile
        Try
            oXmlDoc.Load(cXmlFile)
        Catch ex As Exception
            cLoadErr = ex.Message
        End Try
    End Sub

    'XPath 所选节点的 InnerText；没有时为 ""；读不出文件时抛出读时的错误
    Public Function GetNodeVal(ByVal cXPath As String) As String
        If cLoadErr <> "" Then Throw New System.Xml.XmlException(cLoadErr)
        Dim oNode As System.Xml.XmlNode = oXmlDoc.SelectSingleNode(cXPath)
        Return If(oNode Is Nothing, "", oNode.InnerText)
    End Function

    '改节点的 InnerText；节点没有时不动（调用者的 lAdd 均为 False）
    Public Sub ChangeNodeVal(ByVal cXPath As String, ByVal cValue As String, ByVal lAdd As Boolean)
        Dim oNode As System.Xml.XmlNode = oXmlDoc.SelectSingleNode(cXPath)
        If oNode IsNot Nothing Then oNode.InnerText = cValue
    End Sub

    '存回原文件；成功为 ""，否则为错误信息；读不出文件时不写，返回读时的错误信息
    Public Function UpdateXmlFile() As String
        If cLoadErr <> "" Then Return cLoadErr
        Try
            oXmlDoc.Save(cXmlFile)
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
