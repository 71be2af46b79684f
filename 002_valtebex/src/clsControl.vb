''' <summary>
''' Gathers small Windows Forms helpers: the first selected ListView index, a depth-first flattening
''' of a TreeView into a TreeNode array, the window caption height from SystemInformation, and
''' moving or resizing a control while keeping any argument passed as -1. Flattening runs through
''' GetTreeViewAllNodes. It resets the per-instance counter mintNodeIndex, AddNodeRecursive stores
''' each node at that position and advances it, and the array is then trimmed to the count. The
''' public layout fields hold margin and button sizes for callers; no method here reads them.
''' </summary>
Public Class clsControl

    Private mintNodeIndex As Integer

    Public FORMMARGIN As Integer = 12
    Public FORMMARGIN_H As Integer = 6
    Public FORMMARGIN_W As Integer = 24
    Public BUTTONHEIGHT As Integer = 21
    Public BUTTONWIDTH As Integer = 88

    Public Function GetListViewSelectIndex(ByVal AListView As System.Windows.Forms.ListView) As Integer
        Dim intSelectId As Integer
        Dim objSelectedIndices As System.Windows.Forms.ListView.SelectedIndexCollection = Nothing

        objSelectedIndices = AListView.SelectedIndices
        ' Returns the first selected index. With nothing selected the loop never runs and the
        ' function ends without Return, giving the Integer default 0.
        For Each intSelectId In objSelectedIndices
            Return intSelectId
        Next

    End Function

    ''' <summary>
    ''' Flattens the whole tree depth-first, parent before children, into NodeNames; root A with
    ''' children B and C gives A, B, C. The index restarts at 0 on each call, so earlier contents
    ''' are overwritten from the start, and the array is cut to the nodes found.
    ''' </summary>
    Public Function GetTreeViewAllNodes(ByVal ATreeView As System.Windows.Forms.TreeView, ByRef NodeNames() As System.Windows.Forms.TreeNode) As Integer
        Dim objNode As System.Windows.Forms.TreeNode
        mintNodeIndex = 0
        For Each objNode In ATreeView.Nodes
            AddNodeRecursive(objNode, NodeNames)
        Next
        If NodeNames Is Nothing Then
            Return 0
        Else
            ' With an empty tree and a non-empty array passed in, mintNodeIndex is 0, so this
            ' leaves an empty array and returns 0.
            ReDim Preserve NodeNames(mintNodeIndex - 1)
            Return NodeNames.Length
        End If
    End Function

    Private Sub AddNodeRecursive(ByVal n As TreeNode, ByRef NodeNames() As TreeNode)
        Dim objNode As System.Windows.Forms.TreeNode
        ' Grows the array by one slot only when the index reaches its length. An array passed in
        ' larger than the tree is reused and then trimmed by GetTreeViewAllNodes.
        If NodeNames Is Nothing Then
            ReDim Preserve NodeNames(mintNodeIndex)
        ElseIf NodeNames.Length <= mintNodeIndex Then
            ReDim Preserve NodeNames(mintNodeIndex)
        End If
        NodeNames(mintNodeIndex) = n
        mintNodeIndex = mintNodeIndex + 1
        For Each objNode In n.Nodes
            AddNodeRecursive(objNode, NodeNames)
        Next
    End Sub


    Public Function GetFormTitleHeight() As Integer
        Return SystemInformation.CaptionHeight
    End Function

    ''' <summary>
    ''' An argument of -1 keeps the control's current value, so Move(c, -1, 10, -1, -1) changes only
    ''' the top edge. AControl is typed Object, so Location and Size are reached through late
    ''' binding.
    ''' </summary>
    Public Sub Move(ByVal AControl As Object, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Dim ALocation As System.Drawing.Point
        Dim ASize As System.Drawing.Size

        ALocation = New Point
        ASize = New Size

        ALocation.X = AControl.Location.X
        If X <> -1 Then
            ALocation.X = X
        End If
        ALocation.Y = AControl.Location.Y
        If Y <> -1 Then
            ALocation.Y = Y
        End If

        ASize.Width = AControl.Size.Width
        If Width <> -1 Then
            ASize.Width = Width
        End If

        ASize.Height = AControl.Size.Height
        If Height <> -1 Then
            ASize.Height = Height
        End If

        AControl.location = ALocation
        AControl.size = ASize

    End Sub

End Class
