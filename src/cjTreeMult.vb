' Builds a checkable WinForms tree of categories from a DataView whose rows carry a code (wjfl)
' and a text (flsm), naming each node "FL" plus its code so that every two more code characters
' mean one level deeper. z_New must run first: it clears the tree and the selection state, hangs
' each row under the node whose name is its own minus the last two characters, pre-checks the
' codes listed in a comma string and expands levels. While checks change, BeforeCheck keeps a
' running length total capped at 62, and AfterCheck unchecks the checked descendants and the
' nearest checked ancestor of a newly checked node. z_GetCheckedWjfl then reports the checked
' nodes, or the last selected node when checkboxes are off.
Imports System.Data
Imports System.Windows.Forms

Public Class cjTreeMult
    ''' <summary>
    ''' Running total kept by BeforeCheck: for each checked node, its code length plus one, never
    ''' allowed above 62.
    ''' </summary>
    Private zn_FlLens As Integer = 0
    ''' <summary>
    ''' Text of the row whose code is empty; z_GetCheckedWjfl returns it when nodes exist but none
    ''' is checked.
    ''' </summary>
    Private zc_RootName As String = ""
    ''' <summary>
    ''' Text and code of the last selected node, set by AfterSelect and returned as-is when
    ''' CheckBoxes is off.
    ''' </summary>
    Private za_wjfl() As String = {"", ""}

    Public Sub New()
        MyBase.New()

        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    '''<summary>初始化属性,打开或刷新.显示分类树、选中的分类和设置属性.
    ''' </summary>
    ''' <param name="nFlag">0:一般窗口，1:新条目窗口,2:动态删除，3动态导出</param>
    Public Sub z_New(ByVal oWj2View As DataView, ByVal nExpaChi As Integer, ByVal cWjfl_jh As String)
        ' Delegates with mode 0: checkboxes on, and rows with an empty code or code "zzzzzz" get
        ' no node.
        Me.z_New(oWj2View, nExpaChi, cWjfl_jh, 0)
    End Sub
    Public Sub z_New(ByVal oWj2View As DataView, ByVal nExpaChi As Integer, _
               ByVal cWjfl_jh As String, ByVal nFlag As Integer)
        Dim nFlag1 As Integer
        Dim cWjflSeal As String, oRowv As DataRowView, oHostNod, oSonsNod As TreeNode
        Dim cNodName, cFlsm, cWjfl, cNodNameSeal As String
        ' nFlag 2 and 3 turn checkboxes off and map to modes 0 and 1; any other value is used as
        ' the mode directly, and mode 4 builds every deeper row beneath Nodes(0) instead of
        ' beneath four-character prefixes.
        If nFlag = 2 Or nFlag = 3 Then
            Me.CheckBoxes = False
            nFlag1 = nFlag - 2
        Else
            Me.CheckBoxes = True
            nFlag1 = nFlag
        End If
        Me.za_wjfl(0) = ""
        Me.za_wjfl(1) = ""
        Me.Nodes.Clear()
        ' Reset before the pre-checking below, so the BeforeCheck count starts from zero for this
        ' load.
        Me.zn_FlLens = 0
        If oWj2View Is Nothing Then Exit Sub
        If oWj2View.Count = 0 Then Exit Sub

        ' Wrapping the list and each code in commas makes IndexOf match whole codes only: with
        ' cWjfl_jh "01,0203" the seal is ",01,0203,", so code "02" (",02,") is not pre-checked but
        ' "0203" is.
        oSonsNod = Nothing : cWjflSeal = "," & cWjfl_jh & ","
        For Each oRowv In oWj2View
            cFlsm = oRowv("flsm").Trim : cWjfl = oRowv("wjfl").Trim
            cNodName = "FL" & cWjfl : cNodNameSeal = "," & cWjfl & ","

            ' The row with an empty code is the root and sets zc_RootName. "zzzzzz" gets a
            ' top-level node only when nFlag1 is 1.
            If cWjfl.Length = 0 OrElse cWjfl = "zzzzzz" Then
                If cWjfl.Length = 0 Then Me.zc_RootName = cFlsm

                ' In mode 4 both the empty code and "zzzzzz" fall through and become top-level
                ' nodes; the empty-code node is Nodes(0) for the walks below only if its row comes
                ' first.
                If nFlag1 = 1 AndAlso cWjfl = "zzzzzz" Then
                ElseIf nFlag1 <> 4 Then
                    Continue For
                End If

                Me.Nodes.Add(cNodName, cFlsm)
                If cWjflSeal.IndexOf(cNodNameSeal) >= 0 Then _
                    Me.Nodes(cNodName).Checked = True

            ElseIf nFlag1 <> 4 AndAlso cNodName.Length <= 4 Then
                ' Outside mode 4, names of at most four characters ("FL" plus a two-character
                ' code) are top-level nodes.
                Me.Nodes.Add(cNodName, cFlsm)
                If cWjflSeal.IndexOf(cNodNameSeal) >= 0 Then _
                    Me.Nodes(cNodName).Checked = True

            Else
                If nFlag1 = 4 Then
                    ' z_GetPareNode steps by the length of its starting node's name, so here the
                    ' walk begins at the length of the name of Nodes(0).
                    oHostNod = Me.z_GetPareNode(Me.Nodes(0), cNodName)
                Else
                    ' Starts from the top-level node named by the first four characters; e.g.
                    ' "FL010203" starts at "FL01" and z_GetPareNode returns "FL0102". Parent rows
                    ' must come before their children in the view, since lookups by a missing key
                    ' yield no node.
                    oSonsNod = Me.Nodes(cNodName.Substring(0, 4))
                    oHostNod = Me.z_GetPareNode(oSonsNod, cNodName)
                End If

                oHostNod.Nodes.Add(cNodName, cFlsm)
                If cWjflSeal.IndexOf(cNodNameSeal) >= 0 Then _
                    oHostNod.Nodes(cNodName).Checked = True
            End If
        Next

        '是否展开
        If nExpaChi = 0 Then
            ' nExpaChi 0 expands every level; any other value goes through z_ExpanChi's depth
            ' rule.
            Me.ExpandAll()
        Else
            Me.z_ExpanChi(nExpaChi)
        End If

        '若有可能，则可见到第一个节点
        If Me.Nodes.Count > 0 Then Me.Nodes(0).EnsureVisible()
    End Sub

    '''<summary>获取选中的分类.
    ''' 成功，则返回：String(0)：选中的分类名称,用逗号分隔.
    '''               string(1)：选中的分类编号,用逗号分隔.
    '''返回：string(0)="",string(1)="":因下列情况之一:
    ''' 1.初始化属性，即首次调用了 z_New(...)方法,且用户还没有操作
    ''' 2.强制给了'未分类'.
    ''' </summary>
    Public Function z_GetCheckedWjfl() As String()
        ' With checkboxes off the field array itself is returned, holding the last selection or
        ' two empty strings after z_New, so the caller and this control share that array.
        If Me.CheckBoxes = False Then Return Me.za_wjfl
        Dim oNode0 As TreeNode, aCheckedWjfl(1) As String
        aCheckedWjfl(0) = "" : aCheckedWjfl(1) = ""

        For Each oNode0 In Me.Nodes
            Me.z_GetCheckNodes(oNode0, aCheckedWjfl)
        Next

        ' Strips the trailing "; " (two characters) and "," (one); e.g. checked nodes "A" (FL01)
        ' and "B" (FL0102) give "A; B" and "01,0102", in depth-first tree order.
        If aCheckedWjfl(1).Length > 0 Then
            aCheckedWjfl(0) = aCheckedWjfl(0).Substring(0, aCheckedWjfl(0).Length - 2)
            aCheckedWjfl(1) = aCheckedWjfl(1).Substring(0, aCheckedWjfl(1).Length - 1)
        ElseIf Me.Nodes.Count > 0 Then
            ' With nodes present but nothing checked, the root row's text is returned with an
            ' empty code list.
            aCheckedWjfl(0) = zc_RootName
        Else
            '没有任何分类类别.
        End If

        Return aCheckedWjfl
    End Function

    '''<summary>展开第n级子类.</summary>
    '''<remarks>层从0开始.0表示只展开xxk节点，不展开任何分类节点.</remarks>
    Private Sub z_ExpanChi(ByVal nExpaChi As Integer)
        Dim oTreeNode As TreeNode

        If Me.Nodes.Count <= 0 Then Exit Sub

        For Each oTreeNode In Me.Nodes
            Me.z_ExpanChi(oTreeNode, nExpaChi)
        Next
    End Sub

    '''<summary>展开第n级子类.</summary>
    '''<remarks>0表示只展开xxk节点，不展开任何分类节点.</remarks>
    Private Sub z_ExpanChi(ByVal oNod0 As TreeNode, ByVal nExpaChi As Integer)
        ' nNodChi is the node's code length. A node expands only when nExpaChi*2 exceeds it, and
        ' recursion stops at the first node that does not; so 1 expands only empty-code nodes, 2
        ' also expands two-character codes, and a negative value expands nothing.
        Dim oNodSon As TreeNode, nNodChi As Integer = oNod0.Name.Length - 2

        If nExpaChi * 2 > nNodChi Then
            oNod0.Expand()
            If oNod0.Nodes Is Nothing OrElse oNod0.Nodes.Count <= 0 Then Exit Sub

            For Each oNodSon In oNod0.Nodes
                Me.z_ExpanChi(oNodSon, nExpaChi)
            Next
        End If
    End Sub

    '''<summary>获取lpPareNode的cNodName节点的第一个父的节点.</summary>
    Private Function z_GetPareNode(ByVal oPareNode As TreeNode, ByVal cNodName As String) As TreeNode
        ' Walks down two code characters at a time, fetching each intermediate node by the
        ' matching prefix of cNodName; e.g. from "FL01" with "FL010203" it fetches "FL0102", whose
        ' length 6 is within 2 of 8, and returns it.
        Dim nPareLen As Integer = oPareNode.Name.Length, cSonName As String, oSonNode As TreeNode

        If cNodName.Length <= nPareLen + 2 Then
            Return oPareNode
        Else
            cSonName = cNodName.Substring(0, nPareLen + 2)
            oSonNode = oPareNode.Nodes(cSonName)

            Return Me.z_GetPareNode(oSonNode, cNodName)
        End If
    End Function

    '''<summary>获取cNodName节点.</summary>
    Private Function z_GetNode(ByVal cNodName As String) As TreeNode
        ' The top nodes "FL" and "FLzzzzzz" are fetched directly by key, compared
        ' case-insensitively; any other name is searched beneath the "FL" node.
        If cNodName.ToUpper = "FL" OrElse cNodName.ToUpper = "FLzzzzzz".ToUpper Then
            Return Me.Nodes(cNodName)
        Else
            Dim oHostPare As TreeNode = Me.Nodes("FL")
            Return Me.z_GetNode(oHostPare, cNodName)
        End If
    End Function

    '''<summary>获取lpPareNode的cNodName节点.</summary>
    Private Function z_GetNode(ByVal oPareNode As TreeNode, ByVal cNodName As String) As TreeNode
        ' For "FL0102" from "FL" it fetches "FL01", then "FL0102", and returns it. Any failure on
        ' the way, such as a missing intermediate node or a name shorter than the next prefix, is
        ' caught and gives Nothing.
        Try
            Dim nPareLen As Integer = oPareNode.Name.Length
            Dim cSonName As String = cNodName.Substring(0, nPareLen + 2)
            Dim oSonNode As TreeNode = oPareNode.Nodes(cSonName)

            If cNodName.Length <= nPareLen + 2 Then
                Return oSonNode
            Else
                Return Me.z_GetNode(oSonNode, cNodName)
            End If
        Catch oErr As Exception
        End Try

        Return Nothing
    End Function

    '''<summary>获取所有被选中的节点.对于节点c有两种管理思路:1.只选中c,不管c的任何子
    ''' 2.当c被选中，它的所有子孙都被选中；当c被取消选中，对于c的某孩子b来说，
    ''' 如果b也被选中，就取消b.
    ''' 这里，使用的思路二，示例如下：
    ''' 分类树:FL
    ''' 分类A    FLA
    '''     分类AA  FLAA
    '''     分类AB  FLAB
    ''' 分类B    FLB
    ''' 若选中了FL B，则出现下列情况：
    ''' 所有被选中的分类：
    ''' 分类树:FL
    ''' 分类A
    '''     分类AA
    '''     分类AB
    ''' 分类B</summary>
    Private Sub z_GetCheckNodes(ByVal oNode0 As TreeNode, ByVal aCheckedWjfl() As String)
        Dim oNodeI As TreeNode

        ' Appends the text plus "; " and the code plus "," of each checked node; children are
        ' visited whether or not their parent is checked.
        If oNode0.Checked Then
            aCheckedWjfl(0) += oNode0.Text + "; "
            aCheckedWjfl(1) += oNode0.Name.Substring(2) + ","
        End If

        If oNode0.Nodes Is Nothing OrElse oNode0.Nodes.Count <= 0 Then Exit Sub

        For Each oNodeI In oNode0.Nodes
            Me.z_GetCheckNodes(oNodeI, aCheckedWjfl)
        Next
    End Sub

    '''<summary>取消所有孩子的被选中状态.</summary>
    Private Sub z_CancChilChecked(ByVal oNode0 As TreeNode)
        Dim oNodeI As TreeNode
        If oNode0.Nodes Is Nothing OrElse oNode0.Nodes.Count <= 0 Then Exit Sub

        For Each oNodeI In oNode0.Nodes
            ' Clears checks on all descendants, not only direct children; each uncheck passes
            ' through BeforeCheck and so lowers zn_FlLens.
            If oNodeI.Checked Then oNodeI.Checked = False
            Me.z_CancChilChecked(oNodeI)
        Next
    End Sub

    '''<summary>若父节点的孩子都是未选中的，才取消选中其父节点，依次向上递归.</summary>
    Private Sub z_CancPareChecked(ByVal oNode0 As TreeNode)
        Dim oPareNode As TreeNode = oNode0.Parent
        ' Climbs the ancestors and unchecks only the nearest checked one, then stops; that uncheck
        ' re-enters AfterCheck, which does nothing for an unchecked node.
        If oPareNode Is Nothing OrElse oPareNode.Nodes.Count <= 0 Then Exit Sub

        If oPareNode.Checked Then
            oPareNode.Checked = False
        Else
            Me.z_CancPareChecked(oPareNode)
        End If
    End Sub

    '''<summary>设置被选中的分类个数  原因:
    '''控件的Text有长度限制：.Net 2003限制2048字节；.Net 2005下不存在此限制了。
    '''控件的属性,default=1024,最大=2048,MSDN中的帮助第134页 nMaxCheck参数的允许值：小于等于int.max若小于，则使用。
    '''另外，软件要求 每个的分类名称<=30个汉字(32字节)。
    ''' 因此，限制选中的分类个数int(2048/32)=62
    ''' 规则:1个汉字也算1个字节</summary>
    Private Sub cjTreeMult_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeCheck
        ' cFlsm holds the node's code, the name after "FL". Unchecking subtracts its length plus
        ' one; checking adds it only while the total stays at most 62, e.g. with 58 used a
        ' four-character code needs 5 and is refused through e.Cancel.
        Dim cFlsm As String = e.Node.Name.Substring(2)

        If e.Node.Checked Then
            Me.zn_FlLens -= cFlsm.Length + 1
        Else
            If Me.zn_FlLens + cFlsm.Length + 1 <= 62 Then
                Me.zn_FlLens += cFlsm.Length + 1
            Else
                MessageBox.Show("当前同时选中的‘分类’数量已经饱和，不能增加新的选中项！", "提示", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End If
        End If
    End Sub

    '''<summary>处理当节点被选中时,若其孩子或父是选中的,则取消孩子和父的选中状态 </summary>
    Private Sub cjTreeMult_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterCheck
        ' Only a newly checked node triggers the cleanup; unchecking leaves relatives as they are.
        If e.Node.Checked Then
            Call Me.z_CancChilChecked(e.Node)
            Call Me.z_CancPareChecked(e.Node)
        End If
    End Sub

    Private Sub cjTreeMult_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterSelect
        ' Recorded whether or not checkboxes are shown; z_GetCheckedWjfl returns it only when they
        ' are off.
        Me.za_wjfl(0) = e.Node.Text : Me.za_wjfl(1) = e.Node.Name.Substring(2)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
End Class
