' Routes data-access requests to one of two back-end modules, chosen by the database type held in
' the caller's cXxkMm string. Nearly every method reads the third field of cXxkMm through
' DatumDea_.z_SplitXxkMm and turns it into a number with Val. The call goes to DatumDeal0_m when
' that number equals Enums.SjkTYpe.mdf and to DatumDeal0_s otherwise, with all arguments passed
' through unchanged. The class keeps no state, so its calls need no particular order. ServerPara
' skips the type check, and DatumAccess_ds reuses DatumAccess instead of dispatching on its own.
Namespace DatumDeal
Public Class DatumDeal
    ''' <summary>
    ''' Delegates straight to DatumDea_ without reading any database type, so it behaves the same
    ''' whichever back end a caller uses.
    ''' </summary>
    Public Function ServerPara(ByVal enServerPara As Enums.ServerPara, ByVal cPara1 As String) As Object

        Return DatumDea_.ServerPara(enServerPara, cPara1)
    End Function
    Public Function GetDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal aSqlComma() As String, ByVal nFlag As Integer) As DataSet
        ' Val reads only a leading number and yields 0 for empty or non-numeric text, so a missing
        ' or malformed third field raises no error here and simply fails the mdf test below.
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        ' Only an exact match with Enums.SjkTYpe.mdf selects DatumDeal0_m, and every other value,
        ' 0 included, falls through to DatumDeal0_s. Each dispatching method below repeats this
        ' test, so a new database type would have to be handled in all of them.
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.GetDataSet(cXxkMm, cConnPara_jh, aSqlComma, nFlag)
        Else
            Return DatumDeal0_s.GetDataSet(cXxkMm, cConnPara_jh, aSqlComma, nFlag)
        End If

    End Function


    ''' <summary>
    ''' Uses the same dispatch as GetDataSet, and the result comes back unchanged from whichever
    ''' module is chosen.
    ''' </summary>
    Public Function GetXmDataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cNoBmc_jh As String, ByVal nFlag As Integer) As DataSet
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.GetXmDataSet(cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag)
        Else
            Return DatumDeal0_s.GetXmDataSet(cXxkMm, cConnPara_jh, cNoBmc_jh, nFlag)
        End If
    End Function
    ''' <summary>
    ''' Returns the DataSet that owns the table fetched by DatumAccess, so this method needs no
    ''' dispatch path of its own. A Nothing table gives Nothing, and a table that belongs to no
    ''' DataSet also gives Nothing, because DataTable.DataSet is then Nothing.
    ''' </summary>
    Public Function DatumAccess_ds(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As DataSet
        Dim oTable As DataTable
        oTable = DatumAccess(cXxkMm, cConnPara_jh, selCommandStr, dsTbName)
        If oTable Is Nothing Then Return Nothing Else Return oTable.DataSet
    End Function
    Public Function DatumAccess(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal dsTbName As String) As DataTable
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumAccess(cXxkMm, cConnPara_jh, selCommandStr, dsTbName)
        Else
            Return DatumDeal0_s.DatumAccess(cXxkMm, cConnPara_jh, selCommandStr, dsTbName)
        End If
    End Function

    ''' <summary>
    ''' Passes the start position and record count through untouched, so any paging or bounds
    ''' handling is left to the chosen module.
    ''' </summary>
    Public Function GetWj1DataSet(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataSet
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.GetWj1DataSet(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
        Else
            Return DatumDeal0_s.GetWj1DataSet(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
        End If
    End Function
    ''' <summary>
    ''' Takes the same arguments as GetWj1DataSet but asks the chosen module for a DataTable instead
    ''' of a DataSet.
    ''' </summary>
    Public Function GetWj1Table(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWj1Name As String, ByVal cFieldList As String, ByVal cWhere As String, ByVal cSortFD_jh As String, ByVal nStartNu As Integer, ByVal nRecCount As Integer) As DataTable
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.GetWj1Table(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
        Else
            Return DatumDeal0_s.GetWj1Table(cXxkMm, cConnPara_jh, cWj1Name, cFieldList, cWhere, cSortFD_jh, nStartNu, nRecCount)
        End If
    End Function
    ''' <summary>
    ''' Returns whatever integer the chosen module gives back, with no checking at this level.
    ''' </summary>
    Public Function GetHbjsCount(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal cWher_jh As String) As Integer
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.GetHbjsCount(cXxkMm, cConnPara_jh, cWher_jh)
        Else
            Return DatumDeal0_s.GetHbjsCount(cXxkMm, cConnPara_jh, cWher_jh)
        End If
    End Function
    ''' <summary>
    ''' Forwards the single command string and detail flag as given, and passes the Object result
    ''' back without conversion.
    ''' </summary>
    Public Function DatumOperate(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal nDetail As Enums.DatumOperDetail) As Object
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumOperate(cXxkMm, cConnPara_jh, selCommandStr, nDetail)
        Else
            Return DatumDeal0_s.DatumOperate(cXxkMm, cConnPara_jh, selCommandStr, nDetail)
        End If

    End Function
    ''' <summary>
    ''' Forwards the whole command array in one call, so any grouping or ordering of the commands is
    ''' up to the chosen module.
    ''' </summary>
    Public Function DatumOpera2(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal nDetail As Enums.DatumOperDetail) As String
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumOpera2(cXxkMm, cConnPara_jh, arrCommandStr, nDetail)
        Else
            Return DatumDeal0_s.DatumOpera2(cXxkMm, cConnPara_jh, arrCommandStr, nDetail)
        End If
    End Function

    ''' <summary>
    ''' Forwards arrCommandStr and arrParaStri as separate arrays, so any pairing between their
    ''' entries is up to the chosen module.
    ''' </summary>
    Public Function DatumOpera3(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal arrCommandStr() As String, ByVal arrParaStri() As String, ByVal nDetail As Enums.DatumOperDetail) As String
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumOpera3(cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
        Else
            Return DatumDeal0_s.DatumOpera3(cXxkMm, cConnPara_jh, arrCommandStr, arrParaStri, nDetail)
        End If
    End Function

    ''' <summary>
    ''' The last argument is named nBh but has the same enum type as nDetail in the other methods
    ''' and is forwarded the same way.
    ''' </summary>
    Public Function DatumParaExecute(ByVal cXxkMm As String, ByVal cConnPara_jh As String, ByVal selCommandStr As String, ByVal cPara1 As String, ByVal nBh As Enums.DatumOperDetail) As Integer
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cXxkMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumParaExecute(cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh)
        Else
            Return DatumDeal0_s.DatumParaExecute(cXxkMm, cConnPara_jh, selCommandStr, cPara1, nBh)
        End If
    End Function

    Public Function DatumFjToFj(ByVal cSourceMm As String, ByVal cConnPara_jh1 As String, ByVal cSourceF As String, ByVal cTargetMm As String, ByVal cConnPara_jh2 As String, ByVal cTargetF As String, ByVal nDetail As Enums.DatumOperDetail) As String
        ' Only the source's database type picks the module. cTargetMm is passed on but never
        ' examined here, so a source and target of different types still go to the source's
        ' module.
        Dim nSjkType As Integer = Val(DatumDea_.z_SplitXxkMm(cSourceMm, 3))
        If nSjkType = Enums.SjkTYpe.mdf Then
            Return DatumDeal0_m.DatumFjToFj(cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail)
        Else
            Return DatumDeal0_s.DatumFjToFj(cSourceMm, cConnPara_jh1, cSourceF, cTargetMm, cConnPara_jh2, cTargetF, nDetail)
        End If
    End Function

End Class
End Namespace
