Imports System.Runtime.InteropServices

Public Class CategorySelectionForm
    Inherits Utility.InteriorWizardPage

#Region "TreeView Notes"
    '   The ImageIndex and SelectedImageIndex properties determine the actual
    '   image that gets displayed to the left of the node.
    '   These states are available as constants further below
#End Region

#Region "TreeView Constants"
    ''' <summary>
    ''' Each value is both a check state and an index into CheckBoxImages, so the four images must
    ''' stay in this order.
    ''' </summary>
    Friend Const CHECK_NONE As Integer = 0
    Friend Const CHECK_NO_PARENT As Integer = 1
    Friend Const CHECK_PARENT_AND_SOME_CHILDREN As Integer = 2
    Friend Const CHECK_FULL As Integer = 3
#End Region

#Region "Private Declares"
    ''' <summary>
    ''' Field order and layout must match the native hit-test structure, since the control reads pt
    ''' from this buffer and writes flags and hItem back. It is a class, so PtrToStructure fills
    ''' this same instance.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Private Class TV_HITTESTINFO
        Public pt As Point
        Public flags As TVHit
        Public hItem As IntPtr
    End Class

    Private Enum TreeViewMessages
        TV_FIRST = 4352   ' 0x1100
        ''' <summary>
        ''' TV_FIRST + 17: 4352 + 17 = 4369.
        ''' </summary>
        TVM_HITTEST = 4369
    End Enum

    <Flags()> Private Enum TVHit
        NoWhere = 1
        OnItemIcon = 2
        OnItemLabel = 4
        OnItem = OnItemIcon Or OnItemLabel Or OnItemStateIcon
        OnItemIndent = 8
        OnItemButton = 16
        OnItemRight = 32
        OnItemStateIcon = 64
        Above = 256
        Below = 512
        ToRight = 1024
        ToLeft = 2048
    End Enum
#End Region

    'This form is resizable
    Private mOriginalHeight As Integer
    Private mOriginalWidth As Integer
    Private mOriginalOutcomesLeft As Integer
    Private mOriginalOutcomesWidth As Integer
    Private mOriginalOutcomesHeight As Integer
    Private mOriginalOutcomesLabelLeft As Integer
    Private mOriginalCategoriesWidth As Integer
    Private mOriginalCategoriesHeight As Integer

#Region "Private Property Declares"
    <DllImport("user32.dll")> Private Shared Function SendMessage( _
    ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, _
    ByVal lParam As IntPtr) As Integer
    End Function
#End Region

#Region "Treeview Code"
    ''' <summary>
    ''' Marks every descendant CHECK_FULL, whatever its state was. An empty collection does nothing.
    ''' </summary>
    Private Sub CheckSubtree(ByVal nodes As System.Windows.Forms.TreeNodeCollection)
        'Here's what I say in the help file:
        'If you select a category node that is not currently checked for inclusion, there is no child checkbox (not selected for inclusion), all children of that node will become selected for inclusion.

        Dim aNode As TreeNode
        For Each aNode In nodes
            aNode.ImageIndex = CHECK_FULL
            aNode.SelectedImageIndex = CHECK_FULL
            Me.CheckSubtree(aNode.Nodes)
        Next aNode
    End Sub

    ''' <summary>
    ''' A CHECK_NONE parent becomes CHECK_NO_PARENT before its own ancestors are updated. A
    ''' CHECK_FULL or CHECK_PARENT_AND_SOME_CHILDREN parent is recomputed from its direct children
    ''' only. A CHECK_NO_PARENT parent is left as is.
    ''' </summary>
    Private Sub CheckParent(ByVal node As TreeNode)
        Dim aNode As TreeNode

        node = node.Parent
        If Not node Is Nothing Then
            If node.ImageIndex = CHECK_NONE Then
                'If you select a category node that results in partial selection (not checkbox) of the parent category, then the parent category will change to selection while the category node that was selected goes in to partial selection (almost checkbox) mode.

                'This case is achieved by calling the CheckParent routine recursively for the ancestors of the parent.
                'the parent first gets changed to a CHECK_NO_PARENT (no parent, all children)
                node.ImageIndex = CHECK_NO_PARENT
                node.SelectedImageIndex = CHECK_NO_PARENT
                Me.CheckParent(node)
            ElseIf node.ImageIndex <> CHECK_NO_PARENT Then
                'this is the case where either the Parent and Some children are checked or Parent with all children are checked.  The easier of the two cases is when parent and some children
                'are checked.  This is not a design case that gets covered on it's own, but is covered after the other cases do a check on the child nodes.
                node.ImageIndex = CHECK_FULL
                node.SelectedImageIndex = CHECK_FULL
                For Each aNode In node.Nodes
                    If aNode.ImageIndex = CHECK_NONE Then
                        node.ImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                        node.SelectedImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                        Exit For
                    End If
                Next aNode
            End If
        End If
    End Sub

    Private Sub UncheckSubtree(ByVal nodes As System.Windows.Forms.TreeNodeCollection)
        Dim aNode As TreeNode

        'Here's what I say in the help file
        'Partial Selection Minor Outcome Categories
        'When your cursor is positioned over partial selection minor outcome categories, clicking the category item will deselect all unchecked minor outcome categories and partially check the parent major outcome category.

        For Each aNode In nodes
            aNode.ImageIndex = CHECK_NONE
            aNode.SelectedImageIndex = CHECK_NONE
            Me.UncheckSubtree(aNode.Nodes)
        Next aNode

    End Sub

    Private Sub tvCategories_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvCategories.Click
        Dim info As New TV_HITTESTINFO()
        info.pt = Me.tvCategories.PointToClient(MousePosition)
        Dim lParam As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(info))
        Marshal.StructureToPtr(info, lParam, False)
        SendMessage(Me.tvCategories.Handle, TreeViewMessages.TVM_HITTEST, 0, lParam)
        ' The control writes flags into the unmanaged copy, so it must be read back before the
        ' buffer is freed.
        Marshal.PtrToStructure(lParam, info)
        Marshal.FreeCoTaskMem(lParam)
        Dim node As TreeNode
        ' Only a click on the node image toggles the check; a click on the label only selects the
        ' node. The tree's own hit test decides, as Mono leaves TVM_HITTEST unanswered (flags 0).
        If Me.tvCategories.HitTest(info.pt).Location = TreeViewHitTestLocations.Image Then
            node = tvCategories.GetNodeAt(info.pt)
            If Not node Is Nothing Then
                ' Categories suppress the prompt; outcomes pass False so the major/minor question
                ' can appear.
                Me.ChangeNodeState(node, True)
                ' Expanding shows the children whose state was just changed.
                node.Expand()
            End If
        End If
    End Sub

    Private Sub tvCategories_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvCategories.KeyDown
        ' This raises the page's own KeyDown with the tree's key arguments.
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Space AndAlso tvCategories.SelectedNode IsNot Nothing Then
            Me.ChangeNodeState(tvCategories.SelectedNode, True)
        End If
    End Sub

    Private Sub tvOutcomes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvOutcomes.Click
        Dim info As New TV_HITTESTINFO()
        info.pt = Me.tvOutcomes.PointToClient(MousePosition)
        Dim lParam As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(info))
        Marshal.StructureToPtr(info, lParam, False)
        SendMessage(Me.tvOutcomes.Handle, TreeViewMessages.TVM_HITTEST, 0, lParam)
        Marshal.PtrToStructure(lParam, info)
        Marshal.FreeCoTaskMem(lParam)
        Dim node As TreeNode
        If Me.tvOutcomes.HitTest(info.pt).Location = TreeViewHitTestLocations.Image Then
            node = tvOutcomes.GetNodeAt(info.pt)
            If Not node Is Nothing Then
                Me.ChangeNodeState(node, False)
                node.Expand()
            End If
        End If
    End Sub

    Private Sub tvOutcomes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvOutcomes.KeyDown
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Space AndAlso tvOutcomes.SelectedNode IsNot Nothing Then
            Me.ChangeNodeState(tvOutcomes.SelectedNode, False)
        End If
    End Sub

    ''' <summary>
    ''' This is the core routine to changing states of the nodes in the treeview
    ''' Suppress flag is designed to be false on outcomes in order to prevent
    ''' prompting a double sense of what's being asked.  In the case of outcomes
    ''' asking what to do with selected minors, the state of the major is already 
    ''' altered by it being chosen.
    ''' </summary>
    Friend Sub ChangeNodeState(ByVal node As TreeNode, ByVal suppressPrompt As Boolean)
        Dim aNode As TreeNode
        Dim choice As DialogResult

        ' From CHECK_NONE, a node with children becomes CHECK_NO_PARENT (all children checked, the
        ' node itself not), and a leaf becomes CHECK_FULL. Either way every descendant is checked
        ' and the ancestors are then updated.
        If node.ImageIndex = CHECK_NONE Then
            'The Node isn't selected, therefore, it must be becoming selected

            If node.GetNodeCount(False) > 0 Then
                'In the case a node has children already index = 1
                node.ImageIndex = CHECK_NO_PARENT
                node.SelectedImageIndex = CHECK_NO_PARENT
            Else
                'In this case a node doesn't have children, but it is gaining selection.  It will appear partially checked only when it has children that become selected.
                node.ImageIndex = CHECK_FULL
                node.SelectedImageIndex = CHECK_FULL
            End If
            Me.CheckSubtree(node.Nodes)
            Me.CheckParent(node)
        Else
            'This is the case where the node is being deselected

            If node.GetNodeCount(False) > 0 Then
                'In the case a node has children already index = 1
                If node.ImageIndex = CHECK_FULL Or node.ImageIndex = CHECK_PARENT_AND_SOME_CHILDREN Then
                    'The child is checked, and must be deselected
                    node.ImageIndex = CHECK_NONE
                    node.SelectedImageIndex = CHECK_NONE
                    Me.UncheckSubtree(node.Nodes)
                ElseIf node.ImageIndex = CHECK_NO_PARENT Then

                    If Not suppressPrompt Then choice = MessageBox.Show("You are about to include a major outcome in your report." & vbCrLf & vbCrLf & _
                        "Would you like to clear all of its minors so that only the major summary is reported?", "LTAS.NET", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    'The child is partial and should be cleared
                    If suppressPrompt = True OrElse choice = DialogResult.No Then
                        'If No selection is passed, then the node gets checked automatically
                        node.ImageIndex = CHECK_FULL
                        node.SelectedImageIndex = CHECK_FULL
                        'This code is in place to "partially" check the major 
                        For Each aNode In node.Nodes
                            If aNode.ImageIndex = CHECK_NONE Then
                                node.ImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                                node.SelectedImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                                Exit For
                            End If
                        Next aNode
                    ElseIf choice = DialogResult.Yes Then
                        node.ImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                        node.SelectedImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                        Me.UncheckSubtree(node.Nodes)
                    End If
                End If
            Else
                'This is the case where the node is being deselected and the node has no children.
                node.ImageIndex = CHECK_NONE
                node.SelectedImageIndex = CHECK_NONE
                ' Every ancestor that is CHECK_FULL drops to CHECK_PARENT_AND_SOME_CHILDREN.
                ' Ancestors in any other state keep it.
                Do While Not node.Parent Is Nothing
                    node = node.Parent
                    If node.ImageIndex = CHECK_FULL Then
                        node.ImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                        node.SelectedImageIndex = CHECK_PARENT_AND_SOME_CHILDREN
                    End If
                Loop
            End If
        End If

    End Sub

    Private Sub listStratifiers_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        ' An indeterminate item cannot be changed by a click, because its new value is reset to
        ' the current one.
        If (e.CurrentValue = CheckState.Indeterminate) Then
            e.NewValue = e.CurrentValue
        End If
    End Sub

#End Region

#Region "Wizard Methods"
    Protected Overrides Function OnWizardNext() As String
        ' The parent must be an AnalyzeWizard; otherwise CType throws.
        Dim wizard As AnalyzeWizard = CType(Me.Parent, AnalyzeWizard)
        Dim nodeCount As Integer = 0

        ' Only root nodes are counted. Any state other than CHECK_NONE counts once, however many
        ' children are checked.
        For Each xNode As TreeNode In wizard.mCategorySelection.tvCategories.Nodes
            If xNode.ImageIndex > CHECK_NONE Then
                nodeCount += 1
            End If
        Next
        ' Outcome roots count only when that tree is shown and the report is a list, so a grid
        ' needs two stratifier roots.
        If wizard.mCategorySelection.tvOutcomes.Visible And Not wizard.mReportStyle.rbGrid.Checked Then
            For Each xNode As TreeNode In wizard.mCategorySelection.tvOutcomes.Nodes
                If xNode.ImageIndex > CHECK_NONE Then
                    nodeCount += 1
                End If
            Next
        End If
        If wizard.mReportStyle.rbGrid.Checked Then
            If nodeCount < 2 Then
                MsgBox("You must select at least two stratifiers for a Grid report.")
                ' Returning this page's name keeps the wizard on this page.
                Return Me.Name
            End If
        ElseIf nodeCount < 1 Then
            MsgBox("You must select at least one stratifier or cause for a List report.")
            Return Me.Name
        End If

        wizard.LoadHorizontalVertical()
        ' With no column width chosen, index 1 becomes the default.
        If wizard.mReportOptions.cmboColumnWidth.SelectedIndex = -1 Then
            wizard.mReportOptions.cmboColumnWidth.SelectedIndex = 1
        End If

        Return MyBase.OnWizardNext()
    End Function
#End Region

    Private Sub CategorySelectionForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'resize this piece, but only once the original sizes have been measured
        If mOriginalWidth = 0 Then Exit Sub

        Dim currentWidthDiff As Integer = Me.Width - mOriginalWidth
        Dim currentHeightDiff As Integer = Me.Height - mOriginalHeight
        ' Half the width change moves the outcomes tree and half widens each tree. For example,
        ' 497 to 597 moves the tree from 260 to 310 and widens both trees from 208 to 258. An odd
        ' change such as 101 gives 50.5, which CInt rounds to the even value 50.
        Me.tvOutcomes.Left = CInt(mOriginalOutcomesLeft + currentWidthDiff / 2)
        Me.tvOutcomes.Width = CInt(mOriginalOutcomesWidth + currentWidthDiff / 2)
        ' Both trees take the full height change.
        Me.tvOutcomes.Height = CInt(mOriginalOutcomesHeight + currentHeightDiff)
        Me.lblOutcomes.Left = CInt(mOriginalOutcomesLabelLeft + currentWidthDiff / 2)
        Me.tvCategories.Width = CInt(mOriginalCategoriesWidth + currentWidthDiff / 2)
        Me.tvCategories.Height = CInt(mOriginalCategoriesHeight + currentHeightDiff)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        'measure ourselves for when it's time to resize
        Me.mOriginalHeight = Me.Height
        ' The baseline is taken after InitializeComponent, so the designer layout is the reference
        ' for every later resize.
        Me.mOriginalWidth = Me.Width
        Me.mOriginalOutcomesLeft = Me.tvOutcomes.Left
        Me.mOriginalOutcomesWidth = Me.tvOutcomes.Width
        Me.mOriginalOutcomesHeight = Me.tvOutcomes.Height
        Me.mOriginalOutcomesLabelLeft = Me.lblOutcomes.Left
        Me.mOriginalCategoriesWidth = Me.tvCategories.Width
        Me.mOriginalCategoriesHeight = Me.tvCategories.Height

    End Sub


End Class
