''' <summary>
''' Walks WinForms TreeNode hierarchies recursively: one helper tests whether any descendant is
''' checked, one descends to a leaf, and one flattens a node collection into a list.
''' </summary>
Module ModTree

    ''' <summary>
    ''' Searches depth-first and stops at the first checked node at any depth below node; node's own
    ''' Checked state is not considered.
    ''' </summary>
    Private Function HasCheckedChildNodes(ByVal node As TreeNode) As Boolean
        Dim checkNode As TreeNode

        ' Childノードを持っていないなら False を返す。
        ' （エンドノードで終了）
        If node.Nodes.Count = 0 Then Return False

        ' 子ノード
        For Each checkNode In node.Nodes

            ' Child ノードの Checked を調査
            If checkNode.Checked = True Then
                Return True
            End If

            ' さらに下位ノードを持っていたら、再起処理（循環処理）
            If HasCheckedChildNodes(checkNode) Then
                Return True
            End If
        Next checkNode

        ' どこでも引っかからなかったと言うことは、チェックされた子ノードを持っていない
        Return False
    End Function

    '----------------------------------------------------------------------
    ' 指定されたノードの子階層で最も深いノードを返す
    ' （エンドノードを優先的に END NODE を返す）
    '----------------------------------------------------------------------
    Public Function GetLowestNode(ByVal node As TreeNode) As TreeNode
        Dim checkNode As TreeNode

        ' Childノードを持っていないなら 自身のノードを返す。
        ' （エンドノードで終了）
        If node.Nodes.Count = 0 Then Return node

        ' Only the first child is examined because both branches return, so the result is the leaf
        ' reached by following first children. For A with children B(C) and D, it returns C, which
        ' is not necessarily the deepest leaf.
        For Each checkNode In node.Nodes

            ' 子ノードがもっているかチェック (第二次元目を深堀なし)
            If checkNode.Nodes.Count = 0 Then
                ' 第二次元目にて、子ノードを持っていないならそこでそのノードを返す
                Return checkNode
            End If

            ' 再帰処理により、その下がChildを持っているかしっかりとチェック
            ' 再帰処理で得られた最も深いノードを
            ' ここで返す
            Return GetLowestNode(checkNode)
        Next checkNode

        Return node
    End Function

    '----------------------------------------------------------------------
    ' ターゲットとなるノードからすべてのノードを平面的に取得（再帰処理）
    '----------------------------------------------------------------------
    Public Function GetAllNodes(ByVal Nodes As TreeNodeCollection) As List(Of TreeNode)
        ' すべてのノードを保持するためのList
        Dim l As New List(Of TreeNode)
        Dim n As TreeNode
        ' Pre-order: each node is followed by all of its descendants before its next sibling, so
        ' A(B(C)), D flattens to A, B, C, D.
        For Each n In Nodes
            ' 自分のノードを追加
            l.Add(n)

            ' 子ノードがあれば、ループ内で再帰呼び出しをし、GetAllNodes 自身を呼び出す。
            If n.GetNodeCount(False) > 0 Then
                l.AddRange(GetAllNodes(n.Nodes))
            End If
        Next n
        Return l
    End Function

End Module
