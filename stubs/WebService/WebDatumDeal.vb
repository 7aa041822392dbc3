' Exposes data web methods, and every one except ServerOper passes its arguments unchanged to a
' single DatumDeal object created with the service instance. ServerOper first turns its integer
' code into a ServOper value. For the keep-days and backup codes, it writes arrPara(0) into the
' Wj6 column named by that value and returns the row count. For the delete and restore codes, it
' acts on files through modFileSystem and returns 0 on an empty error text or -1 otherwise. Any
' other code returns -1.
Imports System.Web.Services

''' <summary>
''' 产品 Web 服务服务端的替身（stand-in for the product's web service server）：各数据调用及 ServerPara
''' 原样交给本项目的 dllEvrerel_cj.DatumDeal.DatumDeal；ServerOper 由本项目的代码完成。
''' </summary>
<WebService(Namespace:="http://tempuri.org/")>
Public Class WebDatumDeal
    Inherits System.Web.Services.WebService
    Private ReadOnly oDeal As New DatumDeal.DatumDeal

    ' nServOper: Enums.ServOper；0 完成，-1 未完成；保存天数、同步备份返回改动的行数
    <WebMethod()> Public Function ServerOper(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrPara() As String, ByVal nServOper As Integer) As Integer
        Dim enOper As ServOper = nServOper
        Dim cErr As String
        Select Case enOper
            Case ServOper.AcceKeepDays, ServOper.ModiKeepDays, ServOper.SynchroBack
                Return oDeal.DatumParaExecute(cXxkMm, cConnPara_jh, "Update Wj6 Set " & enOper.ToString & "=?", arrPara(0), DatumOperDetail.ExecuteNonQuery)
            Case ServOper.DeleteTmpFile, ServOper.DeleteFolder
                cErr = modFileSystem.FileSysOperation(arrPara(0), "", If(enOper = ServOper.DeleteTmpFile, DatumOperDetail.DeleteFile, DatumOperDetail.DeleteFolder), True)
            Case ServOper.RestoreXxk
                ' 以备份文件覆盖 cConnPara_jh 所指的信息库文件
                cErr = modFileSystem.FileSysOperation(arrPara(0), GetFgfLeft(cConnPara_jh, "~,~"), DatumOperDetail.CopyFile, True)
            Case Else
                ' SaveRegFile（注册）：替身一律拒绝，不写任何文件
                Return -1
        End Select
        Return If(cErr = "", 0, -1)
    End Function

    <WebMethod()> Public Function ServerPara(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String) As Object
        Return oDeal.ServerPara(enServerPara, cPara1)
    End Function

    <WebMethod()> Public Function GetDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer) As DataSet
        Return oDeal.GetDataSet(cXxkMm, cConnPara_jh, aSqlComma, nFlag)
    End Function

    <WebMethod()> Public Function GetXmDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer) As DataSet
        Return oDeal.GetXmDataSet(cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag)
    End Function

    <WebMethod()> Public Function DatumAccess_ds(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As DataSet
        Return oDeal.DatumAccess_ds(cXxkMm, cConnPara_jh, selCommandStr, dsTbName)
    End Function

    <WebMethod()> Public Function DatumAccess(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As DataTable
        Return oDeal.DatumAccess(cXxkMm, cConnPara_jh, selCommandStr, dsTbName)
    End Function

    <WebMethod()> Public Function GetWj1DataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataSet
        Return oDeal.GetWj1DataSet(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
    End Function

    <WebMethod()> Public Function GetWj1Table(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataTable
        Return oDeal.GetWj1Table(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
    End Function

    <WebMethod()> Public Function GetHbjsCount(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String) As Integer
        Return oDeal.GetHbjsCount(cXxkMm, cConnPara_jh, cWher_jh)
    End Function

    <WebMethod()> Public Function DatumOperate(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As DatumOperDetail) As Object
        Return oDeal.DatumOperate(cXxkMm, cConnPara_jh, selCommandStr, nDetail)
    End Function

    <WebMethod()> Public Function DatumOpera2(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As DatumOperDetail) As String
        Return oDeal.DatumOpera2(cXxkMm, cConnPara_jh, arrCommandStr, nDetail)
    End Function

    <WebMethod()> Public Function DatumOpera3(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As DatumOperDetail) As String
        Return oDeal.DatumOpera3(cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
    End Function

    ' nBh 按 Integer 传送（DatumBusin.DatumDealPara 传入的是 Integer）
    <WebMethod()> Public Function DatumParaExecute(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As Integer) As Integer
        Return oDeal.DatumParaExecute(cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh)
    End Function

    <WebMethod()> Public Function DatumFjToFj(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As DatumOperDetail) As String
        Return oDeal.DatumFjToFj(cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail)
    End Function
End Class
