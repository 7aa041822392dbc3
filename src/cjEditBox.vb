''' <summary>
''' Gives the box a gray background while it is read-only and a right-click menu of editing
''' commands. z_NewCMStrip must be called to build and attach the menu. After that, Opening enables
''' each item from the box's current state, Closing records which item was highlighted when the menu
''' shut, and Closed runs the matching command. All three handlers share zn_SelIndex and rely on the
''' item positions that z_NewCMStrip sets.
''' </summary>
Public Class cjEditBox

    Private Sub cjEditBox_ReadOnlyChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ReadOnlyChanged
        If Me.ReadOnly = True Then
            BackColor = Color.WhiteSmoke
        Else
            BackColor = Color.White
        End If
    End Sub


    '--------右键菜单-------------
    Public WithEvents zo_CMStrip As ContextMenuStrip

    Public Sub z_NewCMStrip()
        zo_CMStrip = New ContextMenuStrip
        zo_CMStrip.ShowImageMargin = False 'False时，遮罩不显示
        zo_CMStrip.Items.Add("撤消        Ctrl+Z")
        zo_CMStrip.Items.Add("重作        Ctrl+Y")
        zo_CMStrip.Items.Add("剪切        Ctrl+X")
        zo_CMStrip.Items.Add("复制        Ctrl+C")
        zo_CMStrip.Items.Add("粘贴        Ctrl+V")
        zo_CMStrip.Items.Add("清除        Delete")
        ' The separator takes position 6, so "select all" sits at index 7; Opening and Closed
        ' address items by these positions, so adding or reordering entries needs matching changes
        ' in both.
        zo_CMStrip.Items.Add(New ToolStripSeparator)
        zo_CMStrip.Items.Add("全部选定    Ctrl+A")
        ContextMenuStrip = zo_CMStrip
    End Sub
    Private Sub zo_CMStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles zo_CMStrip.Opening
        '设置每项菜单的可选性
        zo_CMStrip.Items.Item(0).Enabled = CanUndo
        zo_CMStrip.Items.Item(1).Enabled = CanRedo
        Dim strSel As String = SelectedText
        ' Cut, copy and clear need a non-empty selection, while paste depends only on whether the
        ' clipboard holds text.
        If strSel Is Nothing OrElse strSel = "" Then
            zo_CMStrip.Items.Item(2).Enabled = False
            zo_CMStrip.Items.Item(3).Enabled = False
        Else
            zo_CMStrip.Items.Item(2).Enabled = True
            zo_CMStrip.Items.Item(3).Enabled = True
        End If
        zo_CMStrip.Items.Item(4).Enabled = Clipboard.ContainsText
        If strSel Is Nothing OrElse strSel = "" Then
            zo_CMStrip.Items.Item(5).Enabled = False
        Else
            zo_CMStrip.Items.Item(5).Enabled = True
        End If

        zo_CMStrip.Items.Item(7).Enabled = CanSelect
    End Sub

    ''' <summary>
    ''' -1 means no item was chosen; Closed acts only on 0 or more and resets the value to -1 after
    ''' each run, so a later close with nothing highlighted does nothing.
    ''' </summary>
    Dim zn_SelIndex As Integer = -1
    Private Sub zo_CMStrip_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles zo_CMStrip.Closing
        For Each oItem As ToolStripItem In zo_CMStrip.Items
            If oItem.Selected Then
                zn_SelIndex = zo_CMStrip.Items.IndexOf(oItem)
            End If
        Next
    End Sub
    '-----菜单项执行操作-----
    Private Sub zo_CMStrip_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles zo_CMStrip.Closed
        If zn_SelIndex >= 0 Then
            Select Case zn_SelIndex
                Case 0
                    Undo()
                Case 1
                    Redo()
                Case 2
                    Cut()
                Case 3
                    Copy()
                Case 4
                    Paste()
                Case 5
                    ' Assigning an empty string replaces the selection with nothing, which deletes
                    ' the selected text.
                    SelectedText = ""
                Case 7
                    SelectAll()
            End Select
            zn_SelIndex = -1
        End If
    End Sub
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
    End Sub
End Class
