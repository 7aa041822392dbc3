' Converts between sort settings and a compact text form made of a column name plus a
' four-character suffix, "_ASC" or "_DES". SortToBpxzd and DvSortToBpxzd produce that form from a
' grid sort order or a DataView.Sort string, and BpxzdToSort reads it back into a struGridSort.
Imports System.ComponentModel
Imports System.Windows.Forms


Public Class modSortField
    Public Structure struGridSort
        Dim cColName As String
        Dim nSortDirection As ListSortDirection
    End Structure
    ''' <summary>
    ''' Anything whose suffix is not "_ASC" in any case sorts descending, and text of four
    ''' characters or fewer yields an empty column name; e.g. "xm_ASC" gives xm, Ascending.
    ''' </summary>
    Public Shared Function BpxzdToSort(ByVal cBpxzd As String) As struGridSort
        Dim struRtn As New struGridSort
        struRtn.cColName = ""
        struRtn.nSortDirection = ListSortDirection.Descending
        If cBpxzd Is Nothing OrElse cBpxzd.Length <= 4 Then
            Return struRtn
        End If
        struRtn.cColName = cBpxzd.Substring(0, cBpxzd.Length - 4)
        Dim cTmp As String = cBpxzd.Substring(cBpxzd.Length - 4)
        If cTmp.ToUpper() = "_ASC" Then
            struRtn.nSortDirection = ListSortDirection.Ascending
        End If
        Return struRtn
    End Function
    Public Shared Function SortToBpxzd(ByVal cColName As String, ByVal nSortOrder As SortOrder) As String
        Dim cRtn As String = ""
        If nSortOrder = SortOrder.Ascending Then
            cRtn = cColName & "_ASC"
        Else
            cRtn = cColName & "_DES"
        End If
        Return cRtn
    End Function
    ''' <summary>
    ''' Reads only the first bracketed column: "[ks] DESC" gives "ks_DES", while text without a
    ''' leading bracket gets "_ASC" appended to the whole string.
    ''' </summary>
    Public Shared Function DvSortToBpxzd(ByVal cDvSort As String) As String
        Dim cRtn As String = ""
        If cDvSort Is Nothing OrElse cDvSort.Trim = "" Then
            Return cRtn
        End If

        'nPos2指向后面的方括号位置
        Dim nPos2 As Integer = cDvSort.IndexOf("]")
        If cDvSort.Substring(0, 1) = "[" AndAlso nPos2 > 0 Then
            Dim cList As String
            Dim cDes As String
            Dim cDes1 As String

            cList = cDvSort.Substring(1, nPos2 - 1)
            If nPos2 < cDvSort.Length - 1 Then
                cDes = cDvSort.Substring(nPos2 + 1).Trim
            Else
                cDes = ""
            End If

            If cDes.ToUpper = "DESC" Then
                cDes1 = "_DES"
            Else
                cDes1 = "_ASC"
            End If
            cRtn = cList & cDes1
        Else
            cRtn = cDvSort & "_ASC"
        End If

        Return cRtn
    End Function
End Class
