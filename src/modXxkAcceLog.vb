' Provides access-log entry points with matching signatures for SQL Server (SqlConnection) and SQL
' Server Compact (SqlCeConnection). In the shown code every method ignores its arguments: the
' AddAccessLog functions return 0 and the z_CountClear routines return at once.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe


Public Class modXxkAcceLog
    ''' <summary>
    ''' Callers get 0 whatever the key, connection or command text.
    ''' </summary>
    Public Shared Function AddAccessLog_mdf(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
                                   ByVal oConnObj As SqlConnection, _
                                   ByVal cCommStr1 As String) As Integer
        'do not

        Return 0
    End Function

    ''' <summary>
    ''' Nothing is deleted, whatever dLastDelTime, nKeepDayes or enSerOper hold.
    ''' </summary>
    Public Shared Sub z_CountClear_mdf(ByVal cConnPara_jh As String, _
                             ByVal oConnObj As SqlConnection, _
                             ByVal dLastDelTime As DateTime, _
                             ByVal nKeepDayes As Integer, _
                             ByVal enSerOper As Enums.ServOper)
        'do not
    End Sub

    Public Shared Function AddAccessLog_sdf(ByVal cXxkMm As String, ByVal cConnPara_jh As String, _
                                   ByVal oConnObj As SqlCeConnection, _
                                   ByVal cCommStr1 As String) As Integer
        'do not

        Return 0
    End Function

    Public Shared Sub z_CountClear_sdf(ByVal cConnPara_jh As String, _
                             ByVal oConnObj As SqlCeConnection, _
                             ByVal dLastDelTime As DateTime, _
                             ByVal nKeepDayes As Integer, _
                             ByVal enSerOper As Enums.ServOper)
        'do not 
    End Sub
End Class
