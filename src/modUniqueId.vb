' Builds an identifier from three parts converted with Base10ToBase to base 36. The first is the
' last six characters of claZchm.GetZCHM1() read with Val, or a random number below 1000000 when
' that string is shorter. Then come nValue and a random number below 100000. Keeping only the
' first 18 characters means long leading parts can drop the random suffix.
Imports System.Windows.Forms
Imports dllCommon_cj


Public Class modUniqueId
    Public Shared Function UniqueStr() As String
        Return UniqueStr2(namEnvironment.UniqueLong)
    End Function
    Public Shared Function UniqueStr2(ByVal nValue As Long) As String
        Dim cRtn As String
        Dim cPre As String
        Dim cMid As String
        Dim cSuf As String
        Dim nPart As Integer = 0
        Dim cZchm As String = claZchm.GetZCHM1()
        If cZchm.Length >= 6 Then
            nPart = Val(cZchm.Substring(cZchm.Length - 6))
        Else
            nPart = Int(Rnd() * 1000000)
        End If
        cPre = namEnvironment.Base10ToBase(nPart, 36)
        cMid = namEnvironment.Base10ToBase(nValue, 36)

        nPart = Int(Rnd() * 100000)
        cSuf = namEnvironment.Base10ToBase(nPart, 36)
        cRtn = cPre & cMid & cSuf
        If cRtn.Length > 18 Then
            cRtn = cRtn.Substring(0, 18)
        End If
        Return cRtn
    End Function
End Class
