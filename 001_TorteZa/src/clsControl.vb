' Gives form-layout helpers: button and margin sizes scaled by SIZEPARAM, the first selected
' ListView index, a flat list of all TreeView nodes, the caption height, and a partial move/resize
' of a control. The node listing uses GetTreeViewAllNodes, which resets the shared counter
' mintNodeIndex, then calls PrintRecursive on each root, which writes into the array at that
' counter.
Option Explicit On

Public Class clsControl
    Private mintNodeIndex As Integer
    ''' <summary>
    ''' Multiplier for all five size properties; each result is converted back to Integer with
    ''' rounding, so at 1.5 the button height 21 gives 31.5, stored as 32.
    ''' </summary>
    Public SIZEPARAM As Double = 1
    Private mintFORMMARGIN As Integer = 12
    Private mintFORMMARGIN_H As Integer = 6
    Private mintFORMMARGIN_W As Integer = 24
    Private mintBUTTONHEIGHT As Integer = 21
    Private mintBUTTONWIDTH As Integer = 88

    Public ReadOnly Property BUTTONWIDTH() As Integer
        Get
            BUTTONWIDTH = mintBUTTONWIDTH * SIZEPARAM
        End Get
    End Property
    Public ReadOnly Property BUTTONHEIGHT() As Integer
        Get
            BUTTONHEIGHT = mintBUTTONHEIGHT * SIZEPARAM
        End Get
    End Property
    Public ReadOnly Property FORMMARGIN_W() As Integer
        Get
            FORMMARGIN_W = mintFORMMARGIN_W * SIZEPARAM
        End Get
    End Property
    Public ReadOnly Property FORMMARGIN_H() As Integer
        Get
            FORMMARGIN_H = mintFORMMARGIN_H * SIZEPARAM
        End Get
    End Property
    Public ReadOnly Property FORMMARGIN() As Integer
        Get
            FORMMARGIN = mintFORMMARGIN * SIZEPARAM
        End Get
    End Property


    '---------------------------------------------------------------------------
    'リストビューの選択位置を返す
    Public Function GetListViewSelectIndex(AListView As ListView) As Integer
        '---------------------------------------------------------------------------
        Dim ARetVal As Integer
        Dim I As Integer
        Dim AIndices As ListView.SelectedIndexCollection = Nothing

        ' With nothing selected the loop never runs and 0 is returned, the same value as when the
        ' first item is selected.
        AIndices = AListView.SelectedIndices
        For Each I In AIndices
            ARetVal = I
            Exit For
        Next
        GetListViewSelectIndex = ARetVal
    End Function

    Public Function GetTreeViewAllNodes(ATreeView As TreeView, ByRef NodeNames() As TreeNode) As Integer
        Dim Node As TreeNode

        ' Must be reset before each walk, because PrintRecursive writes the next node at this
        ' index.
        mintNodeIndex = 0
        For Each Node In ATreeView.Nodes
            ' ルートノードまで再帰処理
            PrintRecursive(Node, NodeNames)
        Next
        If NodeNames Is Nothing Then
            GetTreeViewAllNodes = 0
        Else
            ' The length of the array after the walk; it is 0 only when the array stayed Nothing
            ' because the tree had no nodes.
            GetTreeViewAllNodes = NodeNames.Length
        End If
    End Function

    Private Sub PrintRecursive(n As TreeNode, ByRef NodeNames() As TreeNode)
        Dim childNode As TreeNode

        '配列初期化
        If NodeNames Is Nothing Then
            ' Grows the array by one slot to hold index mintNodeIndex; nodes land in pre-order,
            ' with each parent placed before its children.
            ReDim Preserve NodeNames(mintNodeIndex)
        ElseIf NodeNames.Length <= mintNodeIndex Then
            ReDim Preserve NodeNames(mintNodeIndex)
        End If
        'データ設定
        NodeNames(mintNodeIndex) = n
        mintNodeIndex = mintNodeIndex + 1
        ' 子ノードに対して再帰処理。
        For Each childNode In n.Nodes
            PrintRecursive(childNode, NodeNames)
        Next
    End Sub

    Public Function GetFormTitleHeight() As Integer
        GetFormTitleHeight = SystemInformation.CaptionHeight
    End Function

    ''' <summary>
    ''' Passing -1 for X, Y, Width or Height keeps the control's current value, so Move(c, -1, 50,
    ''' -1, -1) changes only the top edge.
    ''' </summary>
    Public Sub Move(AControl As Object, X As Integer, Y As Integer, Width As Integer, Height As Integer)
        Dim ALocation As Point = New Point
        Dim ASize As Size = New Size

        ALocation.X = AControl.Location.X
        If X <> -1 Then ALocation.X = X
        ALocation.Y = AControl.Location.Y
        If Y <> -1 Then ALocation.Y = Y
        ASize.Width = AControl.Size.Width
        If Width <> -1 Then ASize.Width = Width
        ASize.Height = AControl.Size.Height
        If Height <> -1 Then ASize.Height = Height
        ' Location and size are set through late binding on Object, so any object exposing these
        ' members is accepted.
        AControl.location = ALocation
        AControl.size = ASize
    End Sub

End Class
