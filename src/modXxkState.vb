' Reports a capacity state derived only from claZchm.IsRegist, ignoring the connection parameter;
' z_PutXxkIsFull stores nothing.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class modXxkState
    '''<summary>获取当前Xxkhost.nXxkIsFull的值.
    '''Enums.XxkIsFull.fullValue        已经满。
    '''Enums.XxkIsFull.Not_fullValue    不是满的.
    '''Enums.XxkIsFull.HasRegisted      未满，也已注册了.
    '''Enums.XxkIsFull.NullValue        未知状态，即此值还没有初始化.
    ''' </summary>
    Public Shared Function z_GetXxkIsFull(ByVal cConnPara_jh As String) As Enums.XxkIsFull
        ' Only HasRegisted or NullValue comes back from here; fullValue and Not_fullValue are
        ' never returned.
        If claZchm.IsRegist() = True Then
            z_GetXxkIsFull = Enums.XxkIsFull.HasRegisted
        Else
            z_GetXxkIsFull = Enums.XxkIsFull.NullValue
        End If
    End Function

    Public Shared Sub z_PutXxkIsFull(ByVal cConnPara_jh As String, ByVal nXxkFull As Enums.XxkIsFull)

    End Sub
End Class
