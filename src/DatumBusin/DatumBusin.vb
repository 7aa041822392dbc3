' Routes data requests either to an in-process DatumDeal handler or to a WebDatumDeal proxy,
' chosen once in the constructor by whether a URL string was supplied. The handler is held as a
' plain Object, and the integer mode flag tells each method which concrete type to cast it to
' before forwarding the arguments unchanged. Every method catches all exceptions. The three
' Integer-returning methods return -1001 on failure; the rest return Nothing, so callers cannot
' tell a failure from a Nothing result.
Imports dllEvrerel_cj.DatumDeal
Imports dllEvrerel_cj.DatumDealProxy
Imports dllEvrerel_cj.Enums
Imports System.Data
Namespace DatumBusin
Public Class DatumBusin
    ''' <summary>
    ''' Typed as Object so either handler fits; it must always match nDatumObjType, because a
    ''' subclass that replaces it with another type makes each DirectCast throw, and the call then
    ''' silently yields its default value.
    ''' </summary>
    Protected DatumDealObj As Object
    ''' <summary>
    ''' Set only in the constructor; every method branches on it, with 0 selecting the DatumDeal
    ''' cast and any other value the WebDatumDeal cast.
    ''' </summary>
    Private nDatumObjType As Integer = 0
    '0:本地, 1:web
    Public Sub New(ByVal cUrlFile As String)
        ' cUrlFile must not be Nothing, since its Length is read. A zero-length string keeps mode
        ' 0 and builds a local DatumDeal; any non-empty value, for example "x", sets mode 1 and is
        ' passed to the WebDatumDeal constructor.
        If cUrlFile.Length > 0 Then
            nDatumObjType = 1
        End If
        If nDatumObjType = 0 Then
            DatumDealObj = New DatumDeal.DatumDeal
        Else
            DatumDealObj = New DatumDealProxy.WebDatumDeal(cUrlFile)
        End If
    End Sub

    ''' <summary>
    ''' Has no local counterpart: in mode 0 nothing is called and 0 is returned.
    ''' </summary>
    Public Function ServerOper(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
        ByVal arrPara() As String, ByVal nServOper As Integer) As Integer
        ServerOper = 0
        Try
            ' Checks for a nonzero mode rather than equality with 1, unlike the other methods,
            ' which test for 0; both read the same flag.
            If nDatumObjType <> 0 Then
                ServerOper = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).ServerOper(cXxkMm, cConnPara_jh, arrPara, nServOper)
            End If
        Catch ex As Exception
            ' -1001 separates a thrown failure from the 0 that local mode returns, but it cannot
            ' be told apart from a remote result that happens to be -1001.
            ServerOper = -1001
        End Try
    End Function

    Public Function ServerPara(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String) As String
        ' Stays Nothing if the forwarded call throws, because the Catch block is empty.
        ServerPara = Nothing
        Try
            If nDatumObjType = 0 Then
                ServerPara = DirectCast(DatumDealObj, DatumDeal.DatumDeal).ServerPara(enServerPara, cPara1)
            Else
                ServerPara = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).ServerPara(enServerPara, cPara1)
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function GetDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
        ByVal aSqlComma() As String, ByVal nFlag As Integer) As DataSet
        ' The aSqlComma array and nFlag go to the handler as given, with no check on length or on
        ' Nothing elements here.
        GetDataSet = Nothing
        Try
            If nDatumObjType = 0 Then
                GetDataSet = DirectCast(DatumDealObj, DatumDeal.DatumDeal).GetDataSet(cXxkMm, cConnPara_jh, aSqlComma, nFlag)
            Else
                GetDataSet = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).GetDataSet(cXxkMm, cConnPara_jh, aSqlComma, nFlag)
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Forwards to the handler's GetXmDataSet with the same four arguments; any exception leaves
    ''' the result Nothing.
    ''' </summary>
    Public Function GetXmDataSet(ByVal cMima As String, ByVal cConnPara_jh As String, _
        ByVal cNoBmc_jh As String, ByVal nFlag As Integer) As DataSet
        GetXmDataSet = Nothing
        Try
            If nDatumObjType = 0 Then
                GetXmDataSet = DirectCast(DatumDealObj, DatumDeal.DatumDeal).GetXmDataSet( _
                    cMima, cConnPara_jh, cNoBmc_jh, nFlag)
            Else
                GetXmDataSet = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).GetXmDataSet( _
                    cMima, cConnPara_jh, cNoBmc_jh, nFlag)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Wraps the handler's DatumAccess_ds; the public name differs from the member it calls, so
    ''' search for DatumAccess_ds when tracing it.
    ''' </summary>
    Public Function DatumDealAcce_ds(ByVal cMima As String, ByVal cConnPara_jh As String, _
        ByVal cCommandStr As String, ByVal dsTbName As String) As DataSet
        ' dsTbName : "main",""
        DatumDealAcce_ds = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumDealAcce_ds = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumAccess_ds( _
                    cMima, cConnPara_jh, cCommandStr, dsTbName)
            Else
                DatumDealAcce_ds = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumAccess_ds( _
                    cMima, cConnPara_jh, cCommandStr, dsTbName)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same arguments as DatumDealAcce_ds, but calls DatumAccess and returns a DataTable rather
    ''' than a DataSet.
    ''' </summary>
    Public Function DatumDealAcce(ByVal cMima As String, ByVal cConnPara_jh As String, _
        ByVal cCommandStr As String, ByVal dsTbName As String) As DataTable
        ' dsTbName : "main",""
        DatumDealAcce = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumDealAcce = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumAccess( _
                    cMima, cConnPara_jh, cCommandStr, dsTbName)
            Else
                DatumDealAcce = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumAccess( _
                    cMima, cConnPara_jh, cCommandStr, dsTbName)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Takes the same eight arguments as GetWj1Table and differs only in returning a DataSet;
    ''' nStartNu and nRecCount are passed through without any range check.
    ''' </summary>
    Public Function GetWj1DataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
        ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, _
        ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataSet
        GetWj1DataSet = Nothing
        Try
            If nDatumObjType = 0 Then
                GetWj1DataSet = DirectCast(DatumDealObj, DatumDeal.DatumDeal).GetWj1DataSet( _
                    cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
            Else
                GetWj1DataSet = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).GetWj1DataSet( _
                    cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Mirror of GetWj1DataSet that calls the handler's GetWj1Table for a single DataTable;
    ''' failures yield Nothing.
    ''' </summary>
    Public Function GetWj1Table(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
    ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, _
    ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataTable
        GetWj1Table = Nothing
        Try
            If nDatumObjType = 0 Then
                GetWj1Table = DirectCast(DatumDealObj, DatumDeal.DatumDeal).GetWj1Table( _
                    cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
            Else
                GetWj1Table = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).GetWj1Table( _
                    cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function GetHbjsCount(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
        ByVal cWher_jh As String) As Integer
        ' Starts at 0, so a handler that returns normally overwrites it and only an exception
        ' changes it to -1001.
        GetHbjsCount = 0
        Try
            If nDatumObjType = 0 Then
                GetHbjsCount = DirectCast(DatumDealObj, DatumDeal.DatumDeal).GetHbjsCount(cXxkMm, cConnPara_jh, cWher_jh)
            Else
                GetHbjsCount = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).GetHbjsCount(cXxkMm, cConnPara_jh, cWher_jh)
            End If
        Catch ex As Exception
            ' Uses the same failure value as ServerOper and DatumDealPara, so callers can test for
            ' -1001 from any of the three.
            GetHbjsCount = -1001
        End Try
    End Function


    ''' <summary>
    ''' Calls the handler's DatumOperate; the Object result is returned uncast, so its runtime type
    ''' is whatever the chosen handler produces.
    ''' </summary>
    Public Function DatumDealOper(ByVal cMima As String, ByVal cConnPara_jh As String, _
                    ByVal cCommandStr As String, ByVal nDetail As DatumOperDetail) As Object
        DatumDealOper = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumDealOper = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumOperate( _
                        cMima, cConnPara_jh, cCommandStr, nDetail)
            Else
                DatumDealOper = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumOperate( _
                        cMima, cConnPara_jh, cCommandStr, nDetail)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Forwards a whole array of command strings in one call; the String result is Nothing when the
    ''' call throws.
    ''' </summary>
    Public Function DatumOpera2(ByVal cMima As String, ByVal cConnPara_jh As String, _
                    ByVal arrCommandStr() As String, ByVal nDetail As DatumOperDetail) As String
        DatumOpera2 = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumOpera2 = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumOpera2( _
                        cMima, cConnPara_jh, arrCommandStr, nDetail)
            Else
                DatumOpera2 = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumOpera2( _
                        cMima, cConnPara_jh, arrCommandStr, nDetail)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Like DatumOpera2 with an added arrParaStri array; nothing here checks that it lines up with
    ''' arrCommandStr.
    ''' </summary>
    Public Function DatumOpera3(ByVal cMima As String, ByVal cConnPara_jh As String, _
                    ByVal arrCommandStr() As String, ByVal arrParaStri() As String, _
                    ByVal nDetail As DatumOperDetail) As String
        DatumOpera3 = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumOpera3 = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumOpera3( _
                        cMima, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
            Else
                DatumOpera3 = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumOpera3( _
                        cMima, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends a source triple (cSourceMm, cConnPara_jh1, cSourceF) and a target triple (cTargetMm,
    ''' cConnPara_jh2, cTargetF) to one handler, so both sides are reached through the same local or
    ''' web mode.
    ''' </summary>
    Public Function DatumFjToFj(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, _
            ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, _
            ByVal cTargetF As String, ByVal nDetail As DatumOperDetail) As String
        DatumFjToFj = Nothing
        Try
            If nDatumObjType = 0 Then
                DatumFjToFj = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumFjToFj( _
                        cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, _
                                    cTargetF, nDetail)
            Else
                DatumFjToFj = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumFjToFj( _
                        cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, _
                                    cTargetF, nDetail)
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function DatumDealPara(ByVal cMima As String, ByVal cConnPara_jh As String, ByVal cCommandStr As String, _
                               ByVal cPara1 As String, ByVal nBh As Integer) As Integer
        ' Calls the handler's DatumParaExecute; the initial 0 is replaced by the handler's result
        ' or by -1001 below.
        DatumDealPara = 0
        Try
            If nDatumObjType = 0 Then
                DatumDealPara = DirectCast(DatumDealObj, DatumDeal.DatumDeal).DatumParaExecute( _
                    cMima, cConnPara_jh, cCommandStr, cPara1, nBh)
            Else
                DatumDealPara = DirectCast(DatumDealObj, DatumDealProxy.WebDatumDeal).DatumParaExecute( _
                    cMima, cConnPara_jh, cCommandStr, cPara1, nBh)
            End If

        Catch ex As Exception
            ' A caught exception of any type, including an InvalidCastException from a mismatched
            ' handler, ends up as this same value.
            DatumDealPara = -1001
        End Try
    End Function

End Class
End Namespace
