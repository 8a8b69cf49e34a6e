''' <summary>
''' Lets the user build a tree of names up to six levels deep in tv1, starting from one of three
''' preset trees, then save it to or load it from a .lay XML file. Edits made through the buttons,
''' the context menu, label editing and drag-and-drop set bgChgFlag. The preset and load actions
''' check that flag and ask before they discard the current tree. Saving flattens the tree into one
''' DataTable row per node, each row holding its full path in columns Layer1 to Layer6, while
''' loading puts such a table into dv1 and rebuilds the tree from the row order. The six-level limit
''' matches those six columns and is enforced when adding a child and when dropping a node as a
''' child.
''' </summary>
Public Class frmLayer1
    ''' <summary>
    ''' Set by every editing path; cleared only when a preset is applied or a file is loaded, so
    ''' saving leaves it set.
    ''' </summary>
    Dim bgChgFlag As Boolean = False    '1=treeview内容が変更されている
    ''' <summary>
    ''' Path buffer shared by SaveLayer and AddLayerSub: slots 0 to 5 hold the names from the root
    ''' down to the node being written, matching Layer1 to Layer6.
    ''' </summary>
    Dim szgLayer(6) As String   '作業用　階層名

    Private Sub frmLayer1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' szNodeFullPathに渡されたツリーの階層番号を返す。最上位=1
    ''' </summary>
    Private Function GetNodeDepth(ByVal szNodeFullPath As String) As Integer
        ' Depth is one plus the number of backslashes in the full path, so "A\B\C" gives 3. A
        ' backslash typed into a node's own text also counts as a separator here.
        Dim iPos As Integer = 0
        Dim iDepth As Integer = 1
        Dim Str2 As String = szNodeFullPath

        Do
            iPos = InStr(Str2, "\")
            If iPos <= 0 Then
                Exit Do
            Else
                iDepth = iDepth + 1
                ' InStr is 1-based, so taking the last Length - iPos characters drops everything
                ' up to and including the separator just found.
                Str2 = Microsoft.VisualBasic.Right(Str2, Str2.Length - iPos)
            End If
        Loop
        Return iDepth
    End Function

    Private Sub btnAddNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNode.Click
        Dim frmA As frmMeisho
        Dim Str1 As String

        If tv1.SelectedNode Is Nothing Then
            MsgBox("追加する場所が選択されていません", MsgBoxStyle.Information, "追加")
            Exit Sub
        End If
        Dim selNode As TreeNode = tv1.SelectedNode
        ' A selected node at depth 6 would get a child at depth 7, which has no Layer column to be
        ' saved into.
        If GetNodeDepth(selNode.FullPath) >= 6 Then
            MsgBox("6階層以上は作成できません", MsgBoxStyle.Information, "追加")
            Exit Sub
        End If

        frmA = New frmMeisho    '階層名入力
        frmA.ShowDialog()

        ' Both Cancel and an empty name leave the tree unchanged and the flag untouched.
        If frmA.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Str1 = frmA.txtMeisho.Text()
        If Str1.Length = 0 Then
            Exit Sub
        End If

        ' The new child is appended after any existing children of the selected node.
        selNode.Nodes.Add(New TreeNode(Str1))
        selNode.Expand()
        bgChgFlag = True
    End Sub

    Private Sub btnDelNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelNode.Click
        If tv1.SelectedNode Is Nothing Then
            MsgBox("削除する場所が選択されていません", MsgBoxStyle.Information, "削除")
            Exit Sub
        End If
        ' Keeping the root undeletable guarantees tv1.Nodes(0) exists, which SaveLayer reads
        ' without checking.
        If tv1.SelectedNode.Parent Is Nothing Then    '最上位階層は削除できない
            MsgBox("最上位の階層は削除できません", MsgBoxStyle.Information, "削除")
            Exit Sub
        End If

        If MsgBox("「" & tv1.SelectedNode.Text & "」を削除していいですか？", MsgBoxStyle.OkCancel, "削除") = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' Remove takes the whole subtree of the selected node with it.
        tv1.SelectedNode.Remove()
        bgChgFlag = True
    End Sub

    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        tv1.ExpandAll()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Windows.Forms.Help.ShowHelp(Me, szgHelpFile, _
            HelpNavigator.Topic, szgHelpFolder & "File/mitnewlay1.html")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim frmA As frmLayer2

        ' The form is hidden, not closed, while frmLayer2 runs modally through its default
        ' instance; nothing here shows it again afterwards.
        Me.Hide()
        frmA = frmLayer2
        frmA.ShowDialog()
        frmA = Nothing
    End Sub

    Private Sub frmLayer1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResetAll()
    End Sub

    ''' <summary>
    ''' Runs once on load: applies the construction preset, then enables in-place label editing,
    ''' dropping, hiragana input and the context menu; bgChgFlag keeps its initial False.
    ''' </summary>
    Private Sub ResetAll()
        InitNode建設工事()

        With tv1
            .LabelEdit = True
            .AllowDrop = True
            .ImeMode = Windows.Forms.ImeMode.Hiragana
            .ContextMenuStrip = ContextMenuStrip1
        End With
        SaveInitFileMitID(0)
    End Sub

    ''' <summary>
    ''' Each preset clears the tree and builds a root with four or five children, so a fresh tree is
    ''' two levels deep.
    ''' </summary>
    Private Sub InitNode建設工事()
        With tv1
            .Nodes.Clear()
            .Nodes.Add(New TreeNode("○○ビル建設工事"))
            .Nodes(0).Nodes.Add("仮設工事")
            .Nodes(0).Nodes.Add("建築工事")
            .Nodes(0).Nodes.Add("電気設備工事")
            .Nodes(0).Nodes.Add("給排水工事")
            .ExpandAll()
        End With
    End Sub
    Private Sub InitNode電気工事()
        With tv1
            .Nodes.Clear()
            .Nodes.Add(New TreeNode("○○ビル電気設備工事"))
            .Nodes(0).Nodes.Add("電気幹線設備工事")
            .Nodes(0).Nodes.Add("照明器具取付工事")
            .Nodes(0).Nodes.Add("ネットワーク回線設備工事")
            .Nodes(0).Nodes.Add("火災報知器設備工事")
            .Nodes(0).Nodes.Add("電話配線工事")
            .ExpandAll()
        End With
    End Sub
    Private Sub InitNode物品販売()
        With tv1
            .Nodes.Clear()
            .Nodes.Add(New TreeNode("○○株式会社様事務用品等一式"))
            .Nodes(0).Nodes.Add("事務用品")
            .Nodes(0).Nodes.Add("作業用品")
            .Nodes(0).Nodes.Add("店舗用品")
            .Nodes(0).Nodes.Add("事務服")
            .Nodes(0).Nodes.Add("雑貨")
            .ExpandAll()
        End With
    End Sub

    Private Sub 編集EToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 編集EToolStripMenuItem.Click
        If tv1.SelectedNode Is Nothing Then
            MsgBox("編集する場所が選択されていません", MsgBoxStyle.Information, "編集")
            Exit Sub
        End If
        Dim selNode As TreeNode = tv1.SelectedNode
        ' Starts in-place editing; tv1_AfterLabelEdit then marks the tree as changed.
        selNode.BeginEdit()
    End Sub

    Private Sub 追加AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 追加AToolStripMenuItem.Click
        If tv1.SelectedNode Is Nothing Then
            MsgBox("追加する場所が選択されていません", MsgBoxStyle.Information, "追加")
            Exit Sub
        End If
        Dim selNode As TreeNode = tv1.SelectedNode
        If GetNodeDepth(selNode.FullPath) >= 6 Then
            MsgBox("6階層以上は作成できません", MsgBoxStyle.Information, "追加")
            Exit Sub
        End If

        Me.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        ' InputBox returns an empty string when cancelled, so the length test below covers both
        ' Cancel and blank input.
        Dim Str1 As String = InputBox("追加する子階層の名前を入力して下さい", "子階層名入力")
        If Str1.Length = 0 Then
            Exit Sub
        End If
        selNode.Nodes.Add(New TreeNode(Str1))
        selNode.Expand()
        bgChgFlag = True
    End Sub

    Private Sub 削除DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 削除DToolStripMenuItem.Click
        If tv1.SelectedNode Is Nothing Then
            MsgBox("削除する場所が選択されていません", MsgBoxStyle.Information, "削除")
            Exit Sub
        End If
        If tv1.SelectedNode.Parent Is Nothing Then
            MsgBox("最上位階層は削除できません", MsgBoxStyle.Information, "削除")
            Exit Sub
        End If

        If MsgBox("「" & tv1.SelectedNode.Text & "」を削除していいですか？", MsgBoxStyle.OkCancel, "削除") = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        tv1.SelectedNode.Remove()
        bgChgFlag = True
    End Sub

    Private Sub tv1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tv1.AfterLabelEdit
        ' Sets the flag without looking at e.Label, so a cancelled edit also counts as a change.
        bgChgFlag = True
    End Sub

    Private Sub tv1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv1.AfterSelect

    End Sub

    Private Sub tv1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv1.DragDrop
        Dim bgIsMove As Boolean = True   '引っ張った時の動作。T=移動　F=子階層に
        ' Bit 8 of KeyState is the Ctrl key. With Ctrl held, the dragged node becomes a child of
        ' the target; otherwise it is placed as a sibling just before the target.
        If (e.KeyState And 8) = 8 Then
            bgIsMove = False
        End If

        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            Dim tvFrom As TreeView = CType(sender, TreeView)
            Dim sourceNode As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
            ' The drop point arrives in screen coordinates and must be converted to client
            ' coordinates before GetNodeAt can find the node under it.
            Dim targetNode As TreeNode = tvFrom.GetNodeAt(tvFrom.PointToClient(New System.Drawing.Point(e.X, e.Y)))
            ' Refuses a drop on empty space, on the node itself, or on one of its own descendants.
            ' Since every other node lies under the root, this also means the root itself can
            ' never be moved.
            If Not targetNode Is Nothing AndAlso Not targetNode Is sourceNode AndAlso Not IsChildNode(sourceNode, targetNode) Then

                ' The clone carries the whole subtree, so it can be inserted before the original
                ' is removed below.
                Dim NewNode As TreeNode = CType(sourceNode.Clone(), TreeNode)   '移動先用新ノード
                If bgIsMove = True Then
                    ' A move onto the root is refused, because inserting beside the root would
                    ' create a second top-level node.
                    If NewNode Is tv1.TopNode OrElse targetNode.Parent Is Nothing Then
                        MsgBox("最上位階層は、移動できません", MsgBoxStyle.Information, "移動")
                        Exit Sub
                    Else
                        ' Inserting at the target's index puts the node before the target. With
                        ' siblings A, B, C, dragging C onto A gives C, A, B once the original C is
                        ' removed.
                        Dim newIndex As Integer = targetNode.Index
                        targetNode.Parent.Nodes.Insert(newIndex, NewNode)
                    End If
                Else
                    ' The whole moved subtree must fit. A target at depth 4 plus a subtree of
                    ' height 3 gives 7, so the drop is refused.
                    If GetNodeDepth(targetNode.FullPath) + GetSubtreeHeight(NewNode) > 6 Then
                        MsgBox("6階層以上は作成できません", MsgBoxStyle.Information, "移動")
                        Exit Sub
                    End If
                    targetNode.Nodes.Add(NewNode)
                End If
                targetNode.Expand()
                tvFrom.SelectedNode = NewNode
                ' The original is removed only after the clone is placed, so the source's old
                ' position can still shift the target's index without losing the node.
                sourceNode.Remove()

                bgChgFlag = True
            Else
                ' Marks a refused drop as having no effect.
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Walks up from childNode through every ancestor, so it returns True when parentNode is any
    ''' ancestor, not only the direct parent.
    ''' </summary>
    Private Function IsChildNode(ByVal parentNode As TreeNode, ByVal childNode As TreeNode) As Boolean
        If childNode.Parent Is parentNode Then
            Return True
        Else
            Return childNode.Parent IsNot Nothing AndAlso IsChildNode(parentNode, childNode.Parent)
        End If
    End Function

    ''' <summary>
    ''' Height counts the node itself: a leaf gives 1, and a node with a child that has its own
    ''' child gives 3.
    ''' </summary>
    Private Function GetSubtreeHeight(ByVal node As TreeNode) As Integer
        Dim iMax As Integer = 0
        For Each nd As TreeNode In node.Nodes
            iMax = Math.Max(iMax, GetSubtreeHeight(nd))
        Next
        Return iMax + 1
    End Function

    Private Sub tv1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv1.DragEnter
        ' Every drag entering the tree is accepted as a move; which drops are allowed is decided
        ' only in tv1_DragDrop.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub tv1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv1.DragOver
        With tv1
            ' Selecting the node under the cursor highlights the drop target. Over empty space
            ' GetNodeAt returns Nothing, which clears the selection.
            .SelectedNode = .GetNodeAt(.PointToClient(New System.Drawing.Point(e.X, e.Y)))
        End With
    End Sub

    Private Sub tv1_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles tv1.GiveFeedback
        e.UseDefaultCursors = False
        ' Shows the HSplit cursor while a move is possible and the hand cursor otherwise.
        If (e.Effect And DragDropEffects.Move) = DragDropEffects.Move Then
            Cursor.Current = Cursors.HSplit
        Else
            Cursor.Current = Cursors.Hand
        End If
    End Sub

    Private Sub tv1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tv1.ItemDrag
        ' DoDragDrop blocks until the drag ends. The flag is set afterwards even when the drop was
        ' refused or cancelled.
        Me.DoDragDrop(e.Item, DragDropEffects.Move)
        bgChgFlag = True
    End Sub

    Private Sub btnInitNode建設工事_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitNode建設工事.Click
        ' The user is asked for confirmation only when there are unsaved edits to lose.
        If bgChgFlag = True Then
            If MsgBox("変更内容がクリアされますが、続行しますか？", MsgBoxStyle.OkCancel, "「建設工事」用に初期設定") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        InitNode建設工事()
        bgChgFlag = False
    End Sub

    Private Sub btnInitNode電気工事_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitNode電気工事.Click
        If bgChgFlag = True Then
            If MsgBox("変更内容がクリアされますが、続行しますか？", MsgBoxStyle.OkCancel, "「電気設備工事」用に初期設定") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        InitNode電気工事()
        bgChgFlag = False
    End Sub

    Private Sub btnInitNode物品販売_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitNode物品販売.Click
        If bgChgFlag = True Then
            If MsgBox("変更内容がクリアされますが、続行しますか？", MsgBoxStyle.OkCancel, "「物品販売」用に初期設定") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        InitNode物品販売()
        bgChgFlag = False
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click

        LoadLayer()
    End Sub

    Private Sub LoadLayer()
        If bgChgFlag = True Then
            If MsgBox("変更内容がクリアされますが、続行しますか？", MsgBoxStyle.OkCancel, "階層構造　読み込み") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        With OpenFileDialog1
            .Title = "読み込むファイルを指定して下さい"
            .FileName = "*.lay"
            .Filter = "階層構造ファイル(*.lay)|*.lay|すべてのファイル(*.*)|*.*"
            .InitialDirectory = GetMitumoriLayerFolder()
            .CheckFileExists = True

            Dim strFileName As String
            Dim dtsMitumori5 As DataSet
            Dim r1 As System.IO.StreamReader

            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            strFileName = OpenFileDialog1.FileName
            If strFileName.Length = 0 Then
                Exit Sub
            End If

            dtsMitumori5 = New DataSet
            ' Encoding.Default is also used by SaveLayer, so files read back with the same code
            ' page they were written in.
            r1 = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
            Dim xr As System.Xml.XmlReader = Nothing
            Try
                Dim xs As New System.Xml.XmlReaderSettings
                ' DTDs are rejected and no resolver is set, so the reader fetches no external
                ' entities.
                xs.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                xs.XmlResolver = Nothing
                xr = System.Xml.XmlReader.Create(r1, xs)
                ' ReadXml builds the tables from the file's contents; a file written by SaveLayer
                ' yields the Element table with ID and Layer1 to Layer6.
                dtsMitumori5.ReadXml(xr)
            Catch ex As Exception
                ' On failure the tree and the flag are left as they were; the Finally block still
                ' closes both readers.
                MsgBox("読み込みに失敗しました", MsgBoxStyle.Information, "階層構造　読み込み")
                Exit Sub
            Finally
                If xr IsNot Nothing Then xr.Close()
                r1.Close()
            End Try

            ' The loaded rows go into the dv1 grid, and SetTv1Node then rebuilds the tree from
            ' that grid rather than from the DataSet.
            dv1.DataSource = dtsMitumori5.Tables(0).DefaultView
            dv1.AllowUserToAddRows = False
            SetTv1Node()
            bgChgFlag = False
        End With
    End Sub

    ''' <summary>
    ''' Row 0 supplies the root name from Layer1; all remaining rows, starting at row 1, are read by
    ''' AddNodeTv1 at depth 1. The Layer1 values of the later rows are never read.
    ''' </summary>
    Private Sub SetTv1Node()
        Dim iDsNo As Integer
        Dim iLayDepth As Integer
        Dim szPre(5) As String

        For iDsNo = 0 To 5
            szPre(iDsNo) = ""
        Next


        Dim Str1 As String
        tv1.Nodes.Clear()
        ' This needs at least one row with a Layer1 cell.
        Str1 = dv1.Rows(0).Cells("Layer1").Value.ToString
        szPre(0) = Str1

        Dim SubNode As TreeNode = New TreeNode(Str1)
        tv1.Nodes.Add(SubNode)

        iDsNo = 1
        iLayDepth = 1
        AddNodeTv1(SubNode, iDsNo, iLayDepth, szPre)
        tv1.ExpandAll()
    End Sub

    ''' <summary>
    ''' iLayDepth is ParentNode's depth, with the root at 1, and Row is shared by reference so each
    ''' recursive call consumes rows and the caller carries on after them. Example rows: 1 (A,B), 2
    ''' (A,B,C), 3 (A,D). At depth 1 it adds B, sees Layer3 of row 2 and recurses; the depth-2 call
    ''' adds C, finds Layer3 empty in row 3 and returns; then D is added under the root.
    ''' </summary>
    Public Sub AddNodeTv1(ByRef ParentNode As TreeNode, ByRef Row As Integer, ByRef iLayDepth As Integer, ByRef szLayer() As String)
        Dim Str1 As String
        Dim DsNode As TreeNode

        Str1 = ""
        Do While Row < dv1.Rows.Count
            If TypeOf (dv1.Rows(Row).Cells("Layer" & CStr(iLayDepth + 1)).Value) Is DBNull Then
                Str1 = ""
            Else
                Str1 = dv1.Rows(Row).Cells("Layer" & CStr(iLayDepth + 1)).Value.ToString
            End If

            ' An empty cell at this level means the row belongs to a shallower level, so control
            ' returns to the caller that handles that level.
            If Str1.Length = 0 Then
                szLayer(iLayDepth) = ""
                Exit Do
            End If

            DsNode = New TreeNode(Str1)
            ParentNode.Nodes.Add(DsNode)
            szLayer(iLayDepth) = Str1

            Row = Row + 1
            If Row >= dv1.Rows.Count Then
                Exit Do
            End If
            ' Looks ahead at the next row one column deeper; a value there means that row is a
            ' child of the node just added. At depth 5 there is no Layer7 column, so recursion
            ' stops at six levels.
            If iLayDepth + 2 > 6 OrElse TypeOf (dv1.Rows(Row).Cells("Layer" & CStr(iLayDepth + 2)).Value) Is DBNull Then
                Str1 = ""
            Else
                Str1 = dv1.Rows(Row).Cells("Layer" & CStr(iLayDepth + 2)).Value.ToString
            End If

            If Str1.Length > 0 Then
                iLayDepth = iLayDepth + 1
                AddNodeTv1(DsNode, Row, iLayDepth, szLayer)
                ' iLayDepth is ByRef and was raised for the recursive call, so it is restored
                ' before this level reads more rows.
                iLayDepth = iLayDepth - 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns the first name from "階層構造1.lay" to "階層構造99.lay" that is not yet in the layer folder;
    ''' if all 99 exist, the name with 100 is returned without checking.
    ''' </summary>
    Private Function GetDefault階層構造ファイル名() As String
        Dim dir1 As String
        Dim Str1 As String
        Dim iNo As Integer

        dir1 = GetMitumoriLayerFolder()
        Str1 = ""
        iNo = 0
        For iNo = 1 To 99
            Str1 = "階層構造" & iNo.ToString & ".lay"

            If IO.File.Exists(IO.Path.Combine(dir1, Str1)) = False Then
                Return Str1
            End If
        Next
        Return "階層構造100.lay"
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveLayer()
    End Sub

    Private Sub SaveLayer()

        Dim dtsMitumori5 As DataSet
        Dim dtb1 As DataTable
        Dim iAdrNo As Integer
        Dim iLayNo As Integer
        Dim iID As Integer
        Dim Str1 As String
        Dim Str2 As String
        Dim strFileName As String
        Dim w1 As System.IO.StreamWriter

        ' The root's text becomes the suggested file name; the numbered default is used only when
        ' the root text is empty.
        Str1 = tv1.Nodes(0).Text
        If Str1.Length > 0 Then
            Str2 = Str1 & ".lay"
        Else
            Str2 = GetDefault階層構造ファイル名()
        End If

        With SaveFileDialog1
            .Title = "階層構造を保存するファイルを指定して下さい"
            .FileName = Str2
            .Filter = "階層構造ファイル(*.lay)|*.lay|すべてのファイル(*.*)|*.*"
            .InitialDirectory = GetMitumoriLayerFolder()
            .OverwritePrompt = True
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
        End With

        strFileName = SaveFileDialog1.FileName
        If strFileName.Length = 0 Then
            Exit Sub
        End If

        ' The DataSet name becomes the XML root element and each row becomes an Element element,
        ' with columns matching what AddNodeTv1 reads back.
        dtsMitumori5 = New DataSet("階層構造")

        dtb1 = dtsMitumori5.Tables.Add("Element")
        With dtb1
            .Columns.Add("ID", Type.GetType("System.Int32"))
            .Columns.Add("Layer1", Type.GetType("System.String"))
            .Columns.Add("Layer2", Type.GetType("System.String"))
            .Columns.Add("Layer3", Type.GetType("System.String"))
            .Columns.Add("Layer4", Type.GetType("System.String"))
            .Columns.Add("Layer5", Type.GetType("System.String"))
            .Columns.Add("Layer6", Type.GetType("System.String"))
        End With

        ' Clears the path buffer so no names from an earlier save leak into the new rows.
        For iAdrNo = 0 To 5
            szgLayer(iAdrNo) = ""
        Next
        iID = 1
        iLayNo = 0
        ' iID and iLayNo are passed by reference and advanced by the recursive walk.
        AddLayerSub(dtb1, tv1.Nodes(0), iID, iLayNo)

        Try
            ' False truncates an existing file; the Catch also covers failure to open it.
            w1 = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.Default)
            Try
                dtsMitumori5.WriteXml(w1)
            Finally
                w1.Close()
            End Try
        Catch ex As Exception
            MsgBox("保存に失敗しました", MsgBoxStyle.Information, "階層構造　保存")
        End Try

    End Sub

    ''' <summary>
    ''' Writes rows in preorder, one per node, with the path filled up to the node's own level and
    ''' deeper columns empty. IDs run 1 to n across the walk. Root A with child B and grandchild C
    ''' gives (1,A), (2,A,B), (3,A,B,C), which is the order AddNodeTv1 needs to rebuild the tree.
    ''' </summary>
    Public Sub AddLayerSub(ByRef dtb1 As DataTable, ByRef Node1 As TreeNode, ByRef iID As Integer, ByRef iLayNo As Integer)
        szgLayer(iLayNo) = Node1.Text

        dtb1.Rows.Add(iID, szgLayer(0), szgLayer(1), szgLayer(2), szgLayer(3), szgLayer(4), szgLayer(5))
        iLayNo = iLayNo + 1
        iID = iID + 1
        If Node1.Nodes.Count > 0 Then
            Dim nd As TreeNode
            For Each nd In Node1.Nodes
                AddLayerSub(dtb1, nd, iID, iLayNo)
            Next
        End If

        ' Steps back to this node's level and clears its slot, so a later row at a shallower level
        ' does not carry this node's name. After C, the row for B's sibling D becomes (A,D) rather
        ' than (A,D,C).
        iLayNo = iLayNo - 1
        szgLayer(iLayNo) = ""
    End Sub

    Private Sub 全展開XToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全展開XToolStripMenuItem.Click
        tv1.ExpandAll()
    End Sub

    Private Sub 保存SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存SToolStripMenuItem.Click
        SaveLayer()
    End Sub

    Private Sub 読み込みRToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 読み込みRToolStripMenuItem.Click
        LoadLayer()
    End Sub
End Class
