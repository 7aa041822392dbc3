' Provides modification-log functions for SQL Server and SQL Server Compact connections, taking
' command strings, content strings and a detail enum; both return 0 without using any argument.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class modXxkModiLog
    ''' <summary>
    ''' No log entry is written; the 0 result does not depend on arrCommStr, arrContent or nDetail.
    ''' </summary>
    Public Shared Function AddXxkModi_mdf(ByVal cXxkMm As String, _
                                          ByVal cConnPara_jh As String, _
                                          ByVal oConnObj As SqlConnection, _
                                          ByVal arrCommStr() As String, _
                                          ByVal arrContent() As String, _
                                          ByVal nDetail As Enums.DatumOperDetail) As Integer
        'do not 

        Return 0
    End Function

    Public Shared Function AddXxkModi_sdf(ByVal cXxkMm As String, _
                                          ByVal cConnPara_jh As String, _
                                          ByVal oConnObj As SqlCeConnection, _
                                          ByVal arrCommStr() As String, _
                                          ByVal arrContent() As String, _
                                          ByVal nDetail As Enums.DatumOperDetail) As Integer
        'do not

        Return 0
    End Function

End Class
