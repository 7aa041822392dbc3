''' <summary>
''' Adds the trimmed typed text to the item list unless an item already matches it ignoring case,
''' then selects that item; empty text changes nothing.
''' </summary>
Public Class cjComboBox
    '与Items中字符一致，看大小写，提前或者不操作。
    Public Sub z_ItemAdd()
        Dim cText As String = Me.Text.Trim
        Dim i As Integer = 0
        If cText = "" Then Return
        If Me.Items.Count <= 0 Then
            Me.Items.Add(cText)
        Else
            For i = 0 To Me.Items.Count - 1
                If Me.Items(i).ToString.ToUpper = cText.ToUpper Then
                    Exit For
                End If
            Next
            ' If no match was found, i equals the old count, which becomes the index of the item
            ' added next.
            If i = Me.Items.Count Then
                Me.Items.Add(cText)
            End If
        End If
        Me.SelectedIndex = i
    End Sub
End Class
