' Returns an empty registration code for any input, including Nothing.
Imports System.Windows.Forms

Public Class modShoftZchm
    Public Shared Function z_GetRegiCode(ByVal cSbm1 As String) As String
        Return ""
    End Function
End Class
