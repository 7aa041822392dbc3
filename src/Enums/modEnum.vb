' Converts between enum member names and integer values by reflection, returning the caller's
' fallback when the name or value is not a member of the given enum type.
Namespace Enums
Public Module modEnum
    Public Function z_GetValue(ByVal oEnumType As System.Type, ByVal cMjmc As String, ByVal nInit As Integer) As Integer
        Dim nValue As Integer = nInit
        Dim cEnumNames() As String = System.Enum.GetNames(oEnumType)
        ' Array.IndexOf is an exact, case-sensitive match; the found index is reused in GetValues,
        ' which lists members in the same order as GetNames.
        Dim nEnumi As Integer = Array.IndexOf(cEnumNames, cMjmc)

        If nEnumi <> -1 Then
            Dim oEnunis As Array = System.Enum.GetValues(oEnumType)

            nValue = oEnunis(nEnumi)
        End If

        Return nValue
    End Function

    Public Function z_GetName(ByVal oEnumType As System.Type, ByVal nValue As Integer, ByVal cInit As String) As String
        Dim cEnumName As String = System.Enum.GetName(oEnumType, nValue)
        If cEnumName Is Nothing Then
            cEnumName = cInit
        End If

        Return cEnumName
    End Function

End Module
End Namespace
