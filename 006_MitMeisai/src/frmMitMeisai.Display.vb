' Sets up and lays out the estimate-detail editing screen. On load, ResetAll applies the saved
' window geometry and fills the combo boxes. It then calls ClearMitMeisaiTmpTable and
' CopyTableFromMitMeisai before anything reads the working table tblMeisaiTmp. After that it fills
' the layer tree and the main grid dv1 from that table, loads the price list from t_Meisai and the
' phrase list from t_Teikei, and starts Timer1. DispDv1 stores the grid's column positions in the
' COL* fields that other code, including the closing handler, uses to address cells; its row
' styling works on row pairs, with even indexes as the upper row and odd as the lower.
' ResizeProcess stacks the side panels that the menu toggles show to the left of dv1, and the
' closing handler offers to save or commits a pending grid edit first.
Imports System.Data.SqlClient

Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Left edge of dv1 while any side panel (price list, tree or phrases) is shown; ResizeProcess
    ''' moves the grid to dvTanka.Left instead when none is.
    ''' </summary>
    Private Const DV1DEFLEFT As Integer = 275

    ''============================================================
    ''内容;階層数量取得
    ''--------------------------------------------------------------
    ''機能;階層数量取得
    ''============================================================
    Private Sub 階層数量取得(ByVal iMitID As Integer, ByRef dMitNum As Decimal, ByRef dGenNum As Decimal)
        ' Reads the quantities of the parent row (Category = MITMCAT_OYA) at the current layer
        ' position. Results come back through the ByRef arguments: a NULL column gives 0, and no
        ' matching row gives 1 for both. If an error occurs, a message is shown and both arguments
        ' keep the values the caller passed in.
        Dim iloopcount As Integer = 0
        Dim sySql As String = "SELECT MitNum, GenNum FROM t_MitMeisai " &
                        "WHERE MitID = " & iMitID.ToString & " AND Category = " & MITMCAT_OYA.ToString
        ' Only levels 1 to 6 with a positive igLayNo entry add a filter, so a zero entry means
        ' that level is unconstrained. For example, igLayNo(1)=3, igLayNo(2)=2 and the rest 0
        ' appends " AND LayNo1 = 3 AND LayNo2 = 2".
        For iloopcount = 1 To 6
            If igLayNo(iloopcount) > 0 Then
                sySql = sySql & " AND LayNo" & iloopcount.ToString & " = " & igLayNo(iloopcount).ToString
            End If
        Next
        Dim cn As SqlConnection = Nothing
        Try
            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            Dim cm As SqlCommand
            Dim ydr As SqlDataReader
            cm = New SqlCommand(sySql, cn)
            cn.Open()
            ydr = cm.ExecuteReader()
            ' Only the first matching row is used, even if the filters match several.
            If ydr.Read Then
                dMitNum = IIf(TypeOf (ydr("MitNum")) Is DBNull, 0, ydr("MitNum"))
                dGenNum = IIf(TypeOf (ydr("GenNum")) Is DBNull, 0, ydr("GenNum"))
            Else
                dMitNum = 1
                dGenNum = 1
            End If
            ydr.Close()
            cn.Close()
        Catch oExcept As Exception
            MsgBox("階層数量取得()に失敗しました", MsgBoxStyle.Exclamation, Nothing)
        Finally
            ' Closing again here covers the exception path; Close on an already closed
            ' SqlConnection does nothing.
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    Private Sub frmMitMeisai_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' bgmChgFlag marks unsaved changes to the estimate. Choosing No falls through and closes
        ' without saving, but still runs the XML write and edit-flag reset at the end.
        If bgmChgFlag = True Then
            Dim iRetu As Integer
            iRetu = MsgBox("変更を保存して閉じますか？", MsgBoxStyle.YesNoCancel, "変更の保存確認")
            If iRetu = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
            If iRetu = MsgBoxResult.Yes Then
                ' Both change flags are cleared after saving so that nothing later treats the
                ' saved data as still dirty.
                UpdateMitumoriData(True)
                bgmChgFlag = False
                dv1.bChgFlag = False
            End If
        ElseIf dv1.bChgFlag = True Then
            e.Cancel = True
            bgmChgFlag = True
            Dim iColNo As Integer
            Dim iRowNo As Integer
            iColNo = dv1.CurrentCell.ColumnIndex
            iRowNo = dv1.CurrentCell.RowIndex
            ' Moving the current cell to another column and back makes the grid finish the edit in
            ' that cell. The detour goes to COLMEISHO when the user is already on COLTANKA, so the
            ' current cell always really changes. This relies on the COL* indexes that DispDv1
            ' sets.
            If iColNo <> COLTANKA Then
                dv1.CurrentCell = dv1.Rows(iRowNo).Cells(COLTANKA)
            Else
                dv1.CurrentCell = dv1.Rows(iRowNo).Cells(COLMEISHO)
            End If
            dv1.CurrentCell = dv1.Rows(iRowNo).Cells(iColNo)
            ' Records that a close was requested while an edit was being committed.
            bgFormClosing = True
            Exit Sub
        End If
        ' Runs only when this handler has not cancelled the close.
        WriteMitMeisaiXml(Me)
        UpdateEditFlag(igMitID, False)
    End Sub

    Private Sub frmMitMeisai_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResetAll()
    End Sub

    ''============================================================
    ''内容;木入力のツリー表示
    ''============================================================
    Private Sub DispTv1()
        ' Builds tv1 from a single forward pass over the working rows in RowNo order. A Category 2
        ' row opens a node and a Category 4 row closes the current level, so the rows must nest
        ' like brackets. The first row has to be Category 2 to become the root; otherwise the tree
        ' stays empty.
        Dim ytn As TreeNode
        Dim ycn As SqlConnection = Nothing
        Try
            Dim ycm1 As SqlCommand
            Dim ydr1 As SqlDataReader
            Dim ySql As String
            Dim SelNode As TreeNode

            ' Only the two categories the tree needs are read. The working table is read through
            ' GetCnStringMitumori(True), whereas the t_ tables use bgServer.
            ySql = "SELECT * FROM tblMeisaiTmp WHERE MitID = " &
                        igMitID.ToString & " AND RowCat = " & ROWCAT_MIT.ToString &
                        " AND Category IN ( " & MITMCAT_OYA.ToString & ", " & MITMCAT_GOUKEI.ToString & ")  ORDER BY RowNo"
            ycn = New SqlConnection(GetCnStringMitumori(True))
            ycm1 = New SqlCommand(ySql, ycn)
            SelNode = Nothing
            tv1.Nodes.Clear()
            ycn.Open()
            ydr1 = ycm1.ExecuteReader()
            If ydr1.Read Then
                If ydr1("Category") = 2 Then
                    'ルートノードの追加
                    ytn = New TreeNode(LTrim(ydr1("Meisho").ToString))
                    ytn.Tag = ydr1("ID")
                    tv1.Nodes.Add(ytn)
                    ' The root is the default selection. It is replaced only if a deeper node's ID
                    ' equals igOyaMitMeisaiID; the root itself is never compared with that ID.
                    SelNode = ytn
                    Tv1AddNodeNew(ytn, ydr1, SelNode)
                End If
            End If
            ydr1.Close()
            ycn.Close()
            With tv1
                .BackColor = Color.LightGray
                .LabelEdit = False
                .AllowDrop = False
                .HideSelection = False
                .ExpandAll()
                ' SelNode is set whenever a root is added, so the Else branch runs only when no
                ' root node was created.
                If SelNode IsNot Nothing Then
                    .SelectedNode = SelNode
                Else
                    .SelectedNode = GetLowestNode(.TopNode)
                    igOyaMitMeisaiID = CInt(.SelectedNode.Tag)
                End If
            End With
        Catch oExcept As Exception

        Finally
            If ycn IsNot Nothing Then ycn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Adds nodes below OyaNode by reading on from the reader that DispTv1 shares with every
    ''' recursion level. For example, rows 2(A) 2(B) 4 2(C) 4 4 give root A with children B and C.
    ''' B's level ends at the first 4, C's at the second, and A's at the last. Rows with other
    ''' categories are skipped.
    ''' </summary>
    Private Sub Tv1AddNodeNew(ByRef OyaNode As TreeNode, ByRef rd As SqlDataReader, ByRef SelNode As TreeNode)
        Dim childnode As TreeNode
        While rd.Read
            Select Case rd("Category")
                Case 2
                    childnode = New TreeNode(LTrim(rd("Meisho").ToString))
                    childnode.Tag = rd("ID")
                    OyaNode.Nodes.Add(childnode)
                    ' Tracks the node whose ID equals igOyaMitMeisaiID so that DispTv1 can select
                    ' it after the load.
                    If igOyaMitMeisaiID = rd("ID") Then
                        SelNode = childnode
                    End If
                    ' The recursive call consumes the rows up to this child's closing Category 4.
                    ' Reading then resumes at the current level.
                    Tv1AddNodeNew(childnode, rd, SelNode)
                Case 4
                    ' Because OyaNode is passed ByRef, this assignment also changes the variable
                    ' the caller passed in. The callers shown do not read that variable again.
                    OyaNode = OyaNode.Parent
                    Exit While
            End Select
        End While
    End Sub

    ''============================================================
    ''内容;画面の初期化
    ''============================================================
    Private Sub ResetAll()
        ' Load sequence. The working-table refresh must come before DispTv1 and DispDv1, which
        ' read tblMeisaiTmp. DispTv1 must come before UpdateEditPcName, because it can set
        ' igOyaMitMeisaiID.
        bgmInitEnd = False
        ' A stored value of 0 or less keeps the form's designed position or size.
        If igLeft > 0 Then Left = igLeft
        If igTop > 0 Then Top = igTop
        If igWidth > 0 Then Width = igWidth
        If igHeight > 0 Then Height = igHeight
        With cmbTanka
            .Items.Clear()
            .Items.Add("単価１")
            .Items.Add("単価２")
            .Items.Add("単価３")
            ' igTankaNo 1 to 3 selects index 0 to 2. A value of 0 gives -1, meaning no selection.
            .SelectedIndex = igTankaNo - 1
        End With
        ' DataSet.Tables.Add throws if dsgDset already has a table with this name, so this runs
        ' once per dsgDset.
        dtgmLay = dsgDset.Tables.Add("Lay")
        dtgmLaySub = dsgDset.Tables.Add("LaySub")
        With dtgmLay
            .Columns.Add("ID", Type.GetType("System.Int32"))
            .Columns.Add("Name", Type.GetType("System.String"))
        End With
        With dtgmLaySub
            .Columns.Add("ID", Type.GetType("System.Int32"))
            .Columns.Add("Name", Type.GetType("System.String"))
        End With
        SetCmbBunrui(cmbBunrui, dtgmLay)
        SetCmbBunruiSub(cmbBunruiSub, dtgmLaySub)
        SetCmbUnit(cmbUnit)
        DispHyosiData()

        ' The cleared and recopied working table feeds the tree, the grid, and every later read in
        ' this file keyed by igMitID.
        ClearMitMeisaiTmpTable(igMitID)
        CopyTableFromMitMeisai(igMitID)
        CreateFntIniFileFromSqlData(igMitID)
        If bgLayerMitumori = True Then
            DispTv1() 'treeviewへの書き込み
        End If

        ' Passes igOyaMitMeisaiID after DispTv1, which may have set it from the tree's lowest
        ' node.
        UpdateEditPcName(igMitID, igOyaMitMeisaiID, GetHostName)

        bgmFontSetInd = GetFontSetInd(igMitID)
        ' Starts at row 0 with a full column setup. The timer is left alone here because it is
        ' switched on below, after every list is loaded.
        DispDv1(0, False, False)
        DispTanka()
        DispTeikei()
        dv1.ContextMenuStrip = cmPopup

        'タイマーオン
        With Timer1
            ' Timer1 starts every 100 ms only once the grids and lists are filled.
            .Interval = 100
            .Enabled = True
        End With
        bgBindEnd = False
    End Sub

    ''' <summary>
    ''' Lays out dv1 and the left-hand panels. The tree counts as shown only when its menu item is
    ''' checked and bgLayerMitumori is True. With no panel shown, dv1 takes the whole width;
    ''' otherwise dv1 starts at DV1DEFLEFT and the panels stack top to bottom in the order price
    ''' list, tree, phrases.
    ''' </summary>
    Private Sub ResizeProcess()
        If igRowDownBtnTanpyo > 0 Then SetBtnTanpyoPos(igRowDownBtnTanpyo)
        Dim iRightPos As Integer = 0
        Dim iwidth As Integer
        If 単価ﾘｽﾄTToolStripMenuItem.Checked = False And (ﾂﾘｰ表示RToolStripMenuItem.Checked = False Or bgLayerMitumori = False) And 定型句EToolStripMenuItem.Checked = False Then
            'dv1･ｾﾙ入力を一番左にする
            dv1.Left = dvTanka.Left
            iRightPos = dvTanka.Left
            cmbBunrui.Visible = False
            cmbBunruiSub.Visible = False
            cmbTanka.Visible = False
            dvTanka.Visible = False
            tv1.Visible = False
            dvTeikei.Visible = False
        Else
            dv1.Left = DV1DEFLEFT
            If 単価ﾘｽﾄTToolStripMenuItem.Checked = False Then
                cmbBunrui.Visible = False
                cmbBunruiSub.Visible = False
                cmbTanka.Visible = False
                dvTanka.Visible = False
            Else
                cmbBunrui.Visible = True
                cmbBunruiSub.Visible = True
                cmbTanka.Visible = True
                dvTanka.Visible = True
            End If
            If ﾂﾘｰ表示RToolStripMenuItem.Checked = False Or bgLayerMitumori = False Then
                tv1.Visible = False
            Else
                tv1.Visible = True
            End If
            If 定型句EToolStripMenuItem.Checked = False Then
                dvTeikei.Visible = False
            Else
                dvTeikei.Visible = True
            End If
        End If
        'dv1幅
        iwidth = ClientSize.Width - dv1.Left
        ' The width is changed, and columns resized, only while the client area is wider than
        ' dv1's left edge, so a very narrow window leaves the last width in place.
        If iwidth > 0 Then
            dv1.Width = iwidth
            SetDvColWidth()
        End If

        dv1.Top = MenuStrip1.Height
        Dim iHeight As Integer
        iHeight = ClientSize.Height - dv1.Top
        'dv1高さ
        If iHeight > 0 Then
            dv1.Height = iHeight
            Dim iTopPos As Integer
            ' iTopPos is where the next panel starts. Each panel that does not run to the bottom
            ' moves it down by its own height.
            iTopPos = DV1DEFTOP
            'dvTanka位置・高さ
            If 単価ﾘｽﾄTToolStripMenuItem.Checked = True Then
                dvTanka.Top = cmbBunruiSub.Top + cmbBunruiSub.Height
                ' From here on iHeight is the height left below the price list combos. For
                ' example, a client height of 700 with a 24-pixel menu gives 676, and with
                ' dvTanka.Top at 60 that leaves 616.
                iHeight = iHeight - dvTanka.Top
                If iHeight > 0 Then
                    If (ﾂﾘｰ表示RToolStripMenuItem.Checked = False Or bgLayerMitumori = False) And 定型句EToolStripMenuItem.Checked = False Then
                        dvTanka.Height = dv1.Top + dv1.Height - dvTanka.Top
                    Else
                        If (ﾂﾘｰ表示RToolStripMenuItem.Checked = False Or bgLayerMitumori = False) And 定型句EToolStripMenuItem.Checked = True Then
                            ' With only the phrases below, the price list takes 4/5 of the
                            ' remaining height. With the tree also shown it takes 3/5, so with 616
                            ' left it gets CInt(369.6) = 370.
                            dvTanka.Height = CInt(iHeight * 4 / 5)
                        Else
                            dvTanka.Height = CInt(iHeight * 3 / 5)
                        End If
                        iTopPos = dvTanka.Top + dvTanka.Height
                    End If
                Else
                    Exit Sub 'ｴﾗｰ
                End If
            Else
                ' Without the price list, the available height is taken from the outer form height
                ' minus DV1DEFTOP, the menu and the caption bar.
                iHeight = Me.Height - DV1DEFTOP - MenuStrip1.Height - SystemInformation.CaptionHeight
                ' Returns early when no height is left, leaving the tree and phrase positions
                ' unchanged.
                If iHeight <= 0 Then Exit Sub 'ｴﾗｰ
            End If
            'tv1高さ
            If ﾂﾘｰ表示RToolStripMenuItem.Checked = True And bgLayerMitumori = True Then
                tv1.Top = iTopPos
                If 単価ﾘｽﾄTToolStripMenuItem.Checked = False And 定型句EToolStripMenuItem.Checked = False Then
                    ' A panel that is last in the stack runs to dv1's bottom edge, not to a fixed
                    ' share of the height.
                    tv1.Height = dv1.Top + dv1.Height - tv1.Top
                Else
                    If 単価ﾘｽﾄTToolStripMenuItem.Checked = False Then
                        tv1.Height = CInt(iHeight * 1 / 2)
                    Else
                        If 定型句EToolStripMenuItem.Checked = False Then
                            tv1.Height = dv1.Top + dv1.Height - tv1.Top
                        Else
                            ' With all three panels shown, the tree gets 1/5 of the height; in the
                            ' 616 example that is CInt(123.2) = 123. The phrase list then fills
                            ' the rest.
                            tv1.Height = CInt(iHeight * 1 / 5)
                        End If
                    End If
                    iTopPos = iTopPos + tv1.Height
                End If
            End If
            '定型句
            If 定型句EToolStripMenuItem.Checked = True Then
                dvTeikei.Top = iTopPos
                dvTeikei.Height = dv1.Top + dv1.Height - dvTeikei.Top
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the price list dvTanka from t_Meisai for the category and subcategory chosen in the
    ''' combo boxes. The price set chosen in cmbTanka decides which price columns are read.
    ''' </summary>
    Private Sub DispTanka()
        Dim BunruiID As Integer
        Dim BunruiSubID As Integer
        BunruiID = GetTankaBunruiID(cmbBunrui.Text)
        BunruiSubID = GetTankaBunruiSubID(BunruiID, cmbBunruiSub.Text)
        Dim sSel As String = "Select ID, Name, Kikaku, Unit, "
        ' Whichever price set is chosen is aliased to Tanka and RomuTanka, so the grid's column
        ' names are the same for all three. With none chosen (a stored price-set number of 0) the
        ' list shows price set 1.
        Select Case cmbTanka.SelectedIndex
            Case -1, 0
                sSel = sSel & "Tanka1 AS Tanka, "
                sSel = sSel & "RomuTanka1 AS RomuTanka"
            Case 1
                sSel = sSel & "Tanka2 AS Tanka, "
                sSel = sSel & "RomuTanka2 AS RomuTanka"
            Case 2
                sSel = sSel & "Tanka3 AS Tanka, "
                sSel = sSel & "RomuTanka3 AS RomuTanka"
        End Select
        sSel = sSel & ", Genka, RomuGenka FROM t_Meisai " &
            "WHERE ID1 = " & BunruiID.ToString
        ' A subcategory ID of 0 or less shows every item in the category.
        If BunruiSubID > 0 Then
            sSel = sSel & " AND BunruiSubID = " & BunruiSubID.ToString
        End If
        sSel = sSel & " ORDER BY Code"
        Try
            With dvTanka
                'Gridの設定
                .AutoGenerateColumns = True
                bsTanka.DataSource = GetData(sSel, bgServer)
                .DataSource = bsTanka
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                .BorderStyle = BorderStyle.Fixed3D
                .Columns("ID").Visible = False
                .Columns("Unit").Visible = False
                .Columns("Genka").Visible = False
                .Columns("RomuTanka").Visible = False
                .Columns("RomuGenka").Visible = False
                .Columns("Name").HeaderText = "名称"
                .Columns("Kikaku").HeaderText = "規格"
                .Columns("Tanka").HeaderText = "単価"
                ' The format "#,###" shows 1234567 as 1,234,567 and shows 0 as an empty cell.
                .Columns("Tanka").DefaultCellStyle.Format = "#,###"
                .Columns("Tanka").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .EnableHeadersVisualStyles = False
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .ReadOnly = True
                '列幅
                .Columns("Name").Width = 100
                .Columns("Kikaku").Width = 100
                .Columns("Tanka").Width = 50
                '色設定
                .ColumnHeadersDefaultCellStyle.BackColor = Color.DarkCyan
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.BackColor = Color.FromArgb(240, 255, 240)
                .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(250, 255, 250)
            End With
        Catch ex As SqlException
            MsgBox("データの表示に失敗しました", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Loads every fixed phrase from t_Teikei into the read-only list dvTeikei, in ID order.
    ''' </summary>
    Private Sub DispTeikei()
        Dim sSel As String = "Select ID, Teikei FROM t_Teikei ORDER BY ID"
        Try
            With dvTeikei
                'Gridの設定
                .AutoGenerateColumns = True
                bsTeikei.DataSource = GetData(sSel, bgServer)
                .DataSource = bsTeikei
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                .BorderStyle = BorderStyle.Fixed3D
                .Columns("ID").Visible = False
                .Columns("Teikei").HeaderText = "定型句"
                .EnableHeadersVisualStyles = False
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowDrop = False
                .ReadOnly = True
                '列幅
                .Columns("Teikei").Width = dvTeikei.Width - 3
                '色設定
                .ColumnHeadersDefaultCellStyle.BackColor = Color.DarkCyan
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.BackColor = Color.FromArgb(250, 255, 250)
                .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 255, 240)
            End With
        Catch ex As SqlException
            MsgBox("データの表示に失敗しました", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds dv1 to this estimate's working rows. iSelRowIndex is stored in igSelRowIndex. When
    ''' bSetTimer is True, Timer1 is paused and then restarted on every exit path. The column setup,
    ''' COL* indexes and row styling are repeated only when bBindOnly is False.
    ''' </summary>
    Public Sub DispDv1(ByVal iSelRowIndex As Integer, ByVal bSetTimer As Boolean, ByVal bBindOnly As Boolean)
        igSelRowIndex = iSelRowIndex
        bgmInitEnd = False
        Cursor = Cursors.WaitCursor
        If bSetTimer = True Then Timer1.Enabled = False
        ' The aliases Num, Tanka, Kingaku and Biko are the names used by the COL* lookups and the
        ' styling code. Sorting by RowNo and then RowCat keeps rows that share a RowNo next to
        ' each other, which the even/odd row styling depends on.
        Dim ySql As String = "Select ID, LayNo1, LayNo2, LayNo3, LayNo4, LayNo5, LayNo6, LayNo, NoInLay, Category, RowNo, " &
            "Meisho, Kikaku, Unit, MitNum AS Num, MitTanka AS Tanka, MitKingaku AS Kingaku, Arari, " &
            "Tekiyo AS Biko, RowCat, Format, Align  " &
            "FROM tblMeisaiTmp  " &
            "WHERE MitID = " & igMitID.ToString & " ORDER BY RowNo, RowCat "
        Try
            With dv1
                'Gridの設定
                .AutoGenerateColumns = True
                ' Mono's grid would write a cell still being edited into the newly bound row at its
                ' index, so the edit is ended on the row it belongs to first.
                .EndEdit()
                BindingSource1.DataSource = GetData(ySql, True)
                .DataSource = BindingSource1
                ' With bBindOnly the method returns here, inside Try. The column setup, the COL*
                ' indexes and the row styles below are all skipped, but the cursor and timer are
                ' restored first.
                If bBindOnly = True Then
                    If bSetTimer = True Then Timer1.Enabled = True
                    Cursor = Cursors.Arrow
                    Exit Sub
                End If
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                .BorderStyle = BorderStyle.Fixed3D
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .Columns("ID").Visible = False
                .Columns("LayNo1").Visible = False
                .Columns("LayNo2").Visible = False
                .Columns("LayNo3").Visible = False
                .Columns("LayNo4").Visible = False
                .Columns("LayNo5").Visible = False
                .Columns("LayNo6").Visible = False
                .Columns("LayNo").Visible = False
                .Columns("NoInLay").Visible = False
                .Columns("Category").Visible = False
                .Columns("RowNo").Visible = False
                .Columns("RowCat").Visible = False
                .Columns("Format").Visible = False
                .Columns("Align").Visible = False
                .Columns("Kikaku").HeaderText = "規　　　格"
                .Columns("Unit").HeaderText = "単位" & vbCrLf & "-"
                ' Each header has two lines, one for the upper and one for the lower row of a
                ' pair.
                .Columns("Num").HeaderText = "見積数量" & vbCrLf & "原価数量"
                .Columns("Tanka").HeaderText = "見積単価" & vbCrLf & "原価単価"
                .Columns("Kingaku").HeaderText = "見積金額" & vbCrLf & "原価金額"
                .Columns("Arari").HeaderText = "粗利" & vbCrLf & "粗利率[%]"
                .Columns("Biko").HeaderText = "備　　　考" & vbCrLf & "-"
                .Columns("Num").DefaultCellStyle.Format = "#,###"
                .Columns("Tanka").DefaultCellStyle.Format = "#,###"
                .Columns("Kingaku").DefaultCellStyle.Format = "#,###"
                .Columns("Arari").DefaultCellStyle.Format = "#,###"
                .Columns("Unit").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns("Num").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Tanka").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Kingaku").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Arari").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .EnableHeadersVisualStyles = False
                .RowHeadersVisible = True
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .ReadOnly = False
                .EditMode = DataGridViewEditMode.EditOnEnter
                '色設定
                .ColumnHeadersDefaultCellStyle.BackColor = Color.DarkCyan
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.BackColor = Color.FromArgb(230, 230, 255)
                .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(250, 250, 255)
                Dim intloopcount As Integer = 0
                ' Every column is set to not sortable, because a user sort would break up the row
                ' pairs that the styling and index-based code rely on.
                For intloopcount = 0 To .ColumnCount - 1
                    .Columns(intloopcount).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                ' The COL* fields are refreshed on every full rebind. Other code, such as the
                ' closing handler's cell moves, uses them to address cells.
                COLID = .Columns("ID").Index
                COLLAYNO1 = .Columns("LayNo1").Index
                COLLAYNO2 = .Columns("LayNo2").Index
                COLLAYNO3 = .Columns("LayNo3").Index
                COLLAYNO4 = .Columns("LayNo4").Index
                COLLAYNO5 = .Columns("LayNo5").Index
                COLLAYNO6 = .Columns("LayNo6").Index
                COLLAYNO = .Columns("LayNo").Index
                COLNOINLAY = .Columns("NoInLay").Index
                COLCATEGORY = .Columns("Category").Index
                COLROWNO = .Columns("RowNo").Index
                COLMEISHO = .Columns("Meisho").Index
                COLKIKAKU = .Columns("Kikaku").Index
                COLUNIT = .Columns("Unit").Index
                COLNUM = .Columns("Num").Index
                COLTANKA = .Columns("Tanka").Index
                COLKINGAKU = .Columns("Kingaku").Index
                COLARARI = .Columns("Arari").Index
                COLBIKO = .Columns("Biko").Index
            End With
        Catch ex As SqlException
            MsgBox("データの表示に失敗しました", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            If bSetTimer = True Then Timer1.Enabled = True
            Cursor = Cursors.Arrow
            Exit Sub
        End Try
        ' The row styling runs only after a successful full bind; the SqlException path and the
        ' bBindOnly path both return before reaching it.
        SetDv1MeishoKikaku()
        SetDvAlign()
        SetDvFontBold()
        SetDv1小数点以下桁数設定()
        If bSetTimer = True Then Timer1.Enabled = True
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Applies the name/spec display mode igMeishoKikaku. Modes 1 and 3 hide the Kikaku column and
    ''' mode 2 shows it. Mode 1 also gives Meisho a two-line header for name and spec. Any other
    ''' value leaves the columns as they are. It then resizes the columns and recolours the lower
    ''' rows.
    ''' </summary>
    Public Sub SetDv1MeishoKikaku()
        With dv1
            Select Case igMeishoKikaku
                Case 1
                    .Columns("Kikaku").Visible = False
                Case 2
                    .Columns("Kikaku").Visible = True
                Case 3
                    .Columns("Kikaku").Visible = False
            End Select
            Select Case igMeishoKikaku
                Case 1
                    .Columns("Meisho").HeaderText = "名　　　称" & vbCrLf & "規　　　格"
                Case 2
                    .Columns("Meisho").HeaderText = "名　　　称"
                Case 3
                    .Columns("Meisho").HeaderText = "名　　　称"
            End Select
        End With
        SetDvColWidth()
        DvSetBackColorStatusAllRow()
    End Sub

    Private Sub DvSetBackColorStatusAllRow()
        Dim i As Integer
        ' Visits odd indexes only, the lower row of each pair. For example, 6 rows give rows 1, 3
        ' and 5, and a grid with 0 or 1 rows is left alone.
        For i = 1 To dv1.Rows.Count - 1 Step 2
            DvSetBackColorStatusRow(i)
        Next
    End Sub

    ''' <summary>
    ''' Greys the header, Unit and Biko cells of a lower row; an even index returns without changes.
    ''' In mode 1 the Meisho cell stays white. In mode 2 both Meisho and Kikaku are grey, and in
    ''' mode 3 Meisho is grey.
    ''' </summary>
    Private Sub DvSetBackColorStatusRow(ByVal Row As Integer)
        If Row Mod 2 = 0 Then Exit Sub 'ｾﾙ行数量
        With dv1
            .Rows(Row).HeaderCell.Style.BackColor = Color.Gray
            .Rows(Row).Cells("Unit").Style.BackColor = Color.Gray
            .Rows(Row).Cells("Biko").Style.BackColor = Color.Gray
            Select Case igMeishoKikaku
                Case 1
                    .Rows(Row).Cells("Meisho").Style.BackColor = Color.White
                Case 2
                    .Rows(Row).Cells("Meisho").Style.BackColor = Color.Gray
                    .Rows(Row).Cells("Kikaku").Style.BackColor = Color.Gray
                Case 3
                    .Rows(Row).Cells("Meisho").Style.BackColor = Color.Gray
            End Select
        End With
    End Sub

    Private Sub SetDvAlign()
        Dim i As Integer
        With dv1
            ' Visits even indexes only, the upper row of each pair. It stops at Count - 2, so with
            ' 5 rows it visits rows 0 and 2 and skips the unpaired row 4.
            For i = 0 To dv1.Rows.Count - 2 Step 2
                SetDvAlignRow(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets the Meisho cell alignment of one upper row from its hidden Align value: NULL or 1 gives
    ''' left, 2 gives centre and 3 gives right. Any other value leaves the current alignment
    ''' unchanged.
    ''' </summary>
    Public Sub SetDvAlignRow(ByVal iRowUp As Integer)
        With dv1
            If TypeOf (.Rows(iRowUp).Cells("Align").Value) Is DBNull Then
                .Rows(iRowUp).Cells("Meisho").Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            Else
                Select Case .Rows(iRowUp).Cells("Align").Value
                    Case 1
                        .Rows(iRowUp).Cells("Meisho").Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 2
                        .Rows(iRowUp).Cells("Meisho").Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case 3
                        .Rows(iRowUp).Cells("Meisho").Style.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
        End With
    End Sub

    Private Sub SetDvFontBold()
    End Sub
End Class
