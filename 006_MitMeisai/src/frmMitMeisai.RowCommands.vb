' Row commands for an estimate-detail grid, dv1, whose rows come in pairs: the even-indexed row
' holds the category, layer, name and specification, and ResetSpaceStringAll also writes the
' specification text into the name cell of the odd row below it. The insert, copy, paste and
' delete commands round the current row down to its pair's even index and pause Timer1. They then
' change the grid through InsertRowProcessAtBody or the copy-table helpers and save the rows with
' UpdateTblMeisaiTmpAllRow. Afterwards RowNo values are reassigned so the pairs keep their order,
' item numbers are rebuilt by UpdateAllRowItemNo and, when bgSetItemNo is set, by SetItemNo, and
' amounts are recalculated. ResetLayDepthAbsolute and ResetSpaceStringAll rebuild layer numbers
' and indentation from the row categories.
Option Strict Off
Option Explicit On

Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    Public Sub ResetLayDepthAbsolute()
        Dim laynext As Integer
        Dim rowcat As Object
        Dim i As Integer

        ' Layers are assigned by walking the pairs from the top. Categories 2, 10, 11 and 12 open
        ' a level, 4 and 13 close one, 1, 3 and 9 stay at the current level, and 5 to 8 are reset
        ' to igMinLayer; any other category keeps its LayNo. With igMinLayer 1, the categories 2,
        ' 1, 1, 4 get layers 1, 2, 2, 2 and the next row gets 1 again, so a closing total carries
        ' the inner level.
        laynext = igMinLayer

        With dv1
            For i = 0 To (.Rows.Count - 2) Step 2
                rowcat = .Rows(i).Cells(COLCATEGORY).Value
                If rowcat = 2 OrElse rowcat = 10 OrElse rowcat = 11 OrElse rowcat = 12 Then
                    .Rows(i).Cells(COLLAYNO).Value = laynext
                    laynext = laynext + 1
                ElseIf rowcat = 1 OrElse rowcat = 3 OrElse rowcat = 9 Then
                    .Rows(i).Cells(COLLAYNO).Value = laynext
                ElseIf rowcat = 4 OrElse rowcat = 13 Then
                    .Rows(i).Cells(COLLAYNO).Value = laynext
                    laynext = laynext - 1
                ElseIf rowcat = 5 OrElse rowcat = 6 OrElse rowcat = 7 OrElse rowcat = 8 Then
                    .Rows(i).Cells(COLLAYNO).Value = igMinLayer
                End If
            Next
        End With
    End Sub

    Public Sub ResetSpaceStringAll()
        Dim szMeisho As String
        Dim laynext As Integer
        Dim i As Integer
        Dim szMeishoStr As String
        Dim szKikakuStr As String
        Dim spacestring As String
        Dim cat As Integer = 0
        laynext = 0

        With dv1
            ' Step 2 with Count - 2 as the upper bound keeps i + 1 inside the grid when the rows
            ' come in pairs.
            For i = 0 To (.Rows.Count - 2) Step 2
                ' The first summary row (category 5 to 8) ends the walk, so it and every row after
                ' it keep their text unchanged.
                cat = Nz(.Rows(i).Cells(COLCATEGORY).Value)
                If cat = 5 Or cat = 6 Or cat = 7 Or cat = 8 Then
                    Exit For
                End If
                laynext = Nz(.Rows(i).Cells(COLLAYNO).Value)
                ' The name returned by GetMeishoNoBlank is prefixed with the space string for the
                ' pair's LayNo; an empty name is left untouched.
                spacestring = GetSpaceStringFromLayNo(laynext)
                szMeisho = GetMeishoNoBlank(.Rows(i).Cells(COLMEISHO).Value.ToString)
                If Len(szMeisho) > 0 Then .Rows(i).Cells(COLMEISHO).Value = spacestring & szMeisho
                szKikakuStr = GetMeishoNoBlank(.Rows(i).Cells(COLKIKAKU).Value.ToString)
                ' When igMeishoKikaku is 2 and bgKikakuTop is set, the specification gets no
                ' indent; otherwise it is indented to the layer plus igKikakuShiftCount extra
                ' spaces.
                If igMeishoKikaku = 2 And bgKikakuTop = True Then
                    szMeishoStr = ""
                Else
                    szMeishoStr = spacestring & Space(igKikakuShiftCount)
                End If
                If Len(szKikakuStr) > 0 Then
                    ' The same text goes to the specification cell of the first row and to the
                    ' name cell of the pair's second row, which is why the loop reads row i + 1.
                    .Rows(i).Cells(COLKIKAKU).Value = szMeishoStr & szKikakuStr
                    .Rows(i + 1).Cells(COLMEISHO).Value = szMeishoStr & szKikakuStr
                End If
            Next
        End With

        変更あり(True)
    End Sub

    ''' <summary>
    ''' Rewrites each name with an item number built from its depth relative to the first row and
    ''' its NoInLay. The leading blanks and the part that GetMeishoNoNumber returns are kept around
    ''' the number.
    ''' </summary>
    Public Sub SetItemNo()
        Const MAX_ITEM_INLAY As Integer = 10 '階層内項目番号の配列の数

        Dim szMeisho As String
        Dim szLeftMeisho As String
        Dim laynext As Integer
        Dim laynow As Integer
        Dim i As Integer
        ' One slot per relative depth holds the latest number issued at that depth, so a row can
        ' reuse its parent's number. The relative depth indexes this array, so it has to stay
        ' below MAX_ITEM_INLAY.
        Dim szLayItemNo(MAX_ITEM_INLAY - 1) As String '階層内項目番号
        Dim cat As Integer
        Dim navoffset As Integer

        Dim szItemNo As String

        laynext = igMinLayer
        navoffset = 0

        For i = 0 To MAX_ITEM_INLAY - 1
            szLayItemNo(i) = ""
        Next

        With dv1
            If .Rows.Count > 0 Then
                ' The first row's LayNo is the base depth and its NoInLay the starting offset. For
                ' example, with base 1 a row at LayNo 3 uses slot 2; a negative relative depth is
                ' clamped to 0.
                laynext = Nz(.Rows(0).Cells("LayNo").Value)
                navoffset = Nz(.Rows(0).Cells("NoInLay").Value)
            Else
                laynext = igMinLayer
                navoffset = 0
            End If

            For i = 0 To (.Rows.Count - 2) Step 2
                laynow = .Rows(i).Cells("LayNo").Value - laynext
                If laynow < 0 Then laynow = 0
                cat = .Rows(i).Cells("Category").Value

                If cat = 5 Then
                    '税抜合計行以降は処理しない
                    Exit For
                End If
                ' A parent row or a category 10 to 12 row resets the offset, so numbering in the
                ' new block starts from the raw NoInLay. Under an offset of 3, a NoInLay of 5
                ' would reach GetItemNumber as 2.
                Select Case cat
                    Case 2, 10, 11, 12
                        '親行、包括文字無し、改ページ行の時、項目番号クリア
                        navoffset = 0
                End Select
                szMeisho = .Rows(i).Cells("Meisho").Value.ToString
                If Len(szMeisho) = 0 Then
                    ' A blank name gets no number and leaves the slots unchanged.
                    Continue For
                End If
                szLeftMeisho = GetLeftSpaceString(szMeisho)
                szItemNo = GetMeishoNoNumber(szMeisho)
                ' A null NoInLay clears the slot, so the name is written without a number at that
                ' depth.
                If TypeOf .Rows(i).Cells("NoInLay").Value Is System.DBNull Then
                    szLayItemNo(laynow) = ""
                Else
                    szLayItemNo(laynow) = GetItemNumber(laynow, Nz(.Rows(i).Cells("NoInLay").Value) - navoffset)
                End If

                Select Case cat
                    ' A total carries the inner level, so it takes the number held one slot up,
                    ' which is its parent's number; at depth 0 it gets none.
                    Case 4 '合計の時は、一つ上の項目番号を割り振り
                        If Not laynow - 1 < 0 Then
                            szMeisho = szLeftMeisho & szLayItemNo(laynow - 1) & szItemNo
                        Else
                            szMeisho = szLeftMeisho & szItemNo
                        End If
                    Case 3, 14, 15
                        '項目番号無し（小計、値引、雑費）
                        szMeisho = szLeftMeisho & szItemNo
                    Case Else
                        szMeisho = szLeftMeisho & szLayItemNo(laynow) & szItemNo
                End Select
                .Rows(i).Cells("Meisho").Value = szMeisho

            Next
        End With

    End Sub

    ''' <summary>
    ''' Inserts a subtotal (category 3, align 2) above the current pair. Int(Index / 2) * 2 maps
    ''' either row of a pair to its even index: Index 7 gives Int(3.5) * 2 = 6. The scroll position
    ''' is stored in igTopRowIndexShow before the grid is rebuilt.
    ''' </summary>
    Private Sub InsertShoukei()
        If CheckInsertRow() = False Then Exit Sub
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        InsertRowProcessAt(Int(dv1.CurrentRow.Index / 2) * 2, Int(dv1.CurrentRow.Index / 2) * 2, _
            szgShokei, 3, "", 2)
        金額更新後処理()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Works like InsertShoukei, but the inserted row is category 16 with align 1.
    ''' </summary>
    Private Sub InsertRomu()
        If CheckInsertRow() = False Then Exit Sub
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        InsertRowProcessAt(Int(dv1.CurrentRow.Index / 2) * 2, Int(dv1.CurrentRow.Index / 2) * 2, _
            szgRomuhi, 16, "", 1)
        金額更新後処理()
        Timer1.Enabled = True
    End Sub

    Private Sub InsertNebiki(ByVal iNebiki As Integer)
        Dim fmtDiscount As String
        If CheckInsertRow() = False Then Exit Sub
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        fmtDiscount = ""
        ' The discount row is category 14; its format string is passed to SetNebikiFormatString
        ' together with iNebiki before the insert.
        SetNebikiFormatString(fmtDiscount, iNebiki)
        InsertRowProcessAt(Int(dv1.CurrentRow.Index / 2) * 2, _
            Int(dv1.CurrentRow.Index / 2) * 2, szgNebiki, 14, fmtDiscount, 2)
        金額更新後処理()
        Timer1.Enabled = True
    End Sub

    Private Sub InsertShoukeiZappi(ByVal iZappiRate As Integer)
        Dim rowcurrent As Integer
        Dim rowshokei As Integer
        Dim rowzappi As Integer
        Dim fmt As String

        If CheckInsertRow() = False Then Exit Sub
        rowcurrent = Int(dv1.CurrentRow.Index / 2) * 2
        rowshokei = rowcurrent
        rowzappi = rowcurrent
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        fmt = ""
        ' Both rows go in through the body routine, so renumbering, cursor placement and alignment
        ' run once for the two of them. The subtotal is inserted with bBindOnly True, so only the
        ' second insert sets bgBindEnd and bgInsertRow.
        InsertRowProcessAtBody(rowshokei, rowzappi, szgShokei, 3, fmt, 2, True)
        ' The subtotal now occupies rowcurrent, so the category 15 row goes in two rows lower,
        ' under it.
        rowshokei = rowcurrent + 2
        rowzappi = rowcurrent + 2
        fmt = ""
        SetZappiFormatString(fmt, iZappiRate)
        InsertRowProcessAtBody(rowshokei, rowzappi, szgZappi, 15, fmt, 2, False)
        UpdateAllRowItemNo()
        If bgSetItemNo = True Then SetItemNo()
        金額更新後処理()
        ' rowzappi - 2 is the subtotal's row, and it becomes the current row.
        If rowzappi - 2 < dv1.Rows.Count Then
            dv1.CurrentCell = dv1.Rows(rowzappi - 2).Cells(COLMEISHO)
        End If
        SetDvAlign()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Categories 6, 7 and 8 refuse an insert above them. Category 5 is allowed, so rows can still
    ''' be added just above it.
    ''' </summary>
    Private Function CheckInsertRow() As Boolean
        Dim currentRow As Integer
        CheckInsertRow = True
        currentRow = Int(dv1.CurrentRow.Index / 2) * 2
        With dv1
            Select Case Nz(.Rows(currentRow).Cells("Category").Value)
                Case 6, 7, 8
                    MsgBox("ここには挿入できません。", MsgBoxStyle.Information, "挿入")
                    CheckInsertRow = False
            End Select
        End With
    End Function

    ''' <summary>
    ''' Builds a block made of a parent row with the entered name, iNumMeisai blank details and a
    ''' total named after the parent. Cancelling the dialog or entering an empty name inserts
    ''' nothing, and Timer1 is paused only after the dialog closes.
    ''' </summary>
    Private Sub InsertLayer(ByVal iNumMeisai As Integer)
        Dim currentRow As Integer
        Dim rowsec As Integer
        Dim rowfirst As Integer
        Dim fmt As String
        Dim szName As String
        Dim szMeisho As String
        Dim frm As frmMeisho
        Dim i As Integer

        If CheckInsertRow() = False Then Exit Sub
        currentRow = Int(dv1.CurrentRow.Index / 2) * 2
        rowsec = currentRow
        rowfirst = currentRow
        szMeisho = ""
        szName = ""
        frm = New frmMeisho
        With frm
            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            szName = .txtMeisho.Text
        End With
        If szName.Length = 0 Then Exit Sub
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        fmt = ""
        ' Each following insert goes two rows further down. InsertRowProcessAtBody reads the row
        ' above, so the details get the parent's LayNo + 1 and the total inherits the level of the
        ' row before it, which matches ResetLayDepthAbsolute.
        InsertRowProcessAtBody(rowsec, rowfirst, szName, 2, fmt, 1, True)
        For i = 1 To iNumMeisai
            rowsec = rowsec + 2
            rowfirst = rowfirst + 2
            fmt = ""
            szMeisho = ""
            InsertRowProcessAtBody(rowsec, rowfirst, szMeisho, 1, fmt, 1, False)
        Next
        rowsec = rowsec + 2
        rowfirst = rowfirst + 2
        fmt = ""
        InsertRowProcessAtBody(rowsec, rowfirst, szName & "　合計", 4, fmt, 2, False)
        UpdateAllRowItemNo()
        If bgSetItemNo = True Then SetItemNo()
        ' Steps back to the parent row: with currentRow 6 and 3 details, rowfirst ends at 14, and
        ' 14 - 8 = 6.
        currentRow = rowfirst - (iNumMeisai + 1) * 2
        If currentRow < dv1.Rows.Count Then
            dv1.CurrentCell = dv1.Rows(currentRow).Cells(COLMEISHO)
        End If
        SetDvAlign()
        UpdateTblMeisaiTmp(igMitID)
        DispTv1()
        Timer1.Enabled = True
    End Sub

    Private Sub PasteRowProcess()
        Dim currentRow As Integer
        Dim rowpaste As Integer
        Dim rowcount As Integer
        Dim id As Integer
        Dim rowcopy As Integer
        Dim rownoset As Integer

        ' rowpaste counts pairs in the copy table; zero means nothing has been copied.
        rowpaste = GetCopyRowCount() / 2

        If rowpaste = 0 Then
            MsgBox("貼り付けするデータがありません", MsgBoxStyle.Information, "行貼り付け")
            Exit Sub
        End If
        currentRow = Int(dv1.CurrentRow.Index / 2) * 2
        With dv1
            Select Case Nz(.Rows(currentRow).Cells("Category").Value)
                Case 6, 7, 8
                    MsgBox("ここには貼り付けできません。", MsgBoxStyle.Information, "行貼り付け")
                    Exit Sub
            End Select
            Timer1.Enabled = False
            igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
            UpdateTblMeisaiTmpAllRow()
            rowcount = 0
            id = .Rows(currentRow).Cells("ID").Value
            rowcopy = .Rows(currentRow).Cells("RowNo").Value
            ' Raises the RowNo of the current pair and of every pair below it, giving both rows of
            ' a pair the same value. With 5 pairs and 2 to paste, the bottom pair gets 107 and
            ' each pair above it one less.
            rownoset = Int(.Rows.Count / 2) + rowpaste + 100
            For rowcount = .Rows.Count - 2 To currentRow Step -2
                .Rows(rowcount + 1).Cells("RowNo").Value = rownoset
                .Rows(rowcount).Cells("RowNo").Value = rownoset
                rownoset = rownoset - 1
            Next

            BindingSource1.EndEdit()
            UpdateTblMeisaiTmpAllRow()
            ' The table is saved both before and after the renumbering. UpdateTblMeisaiCopyRowNo
            ' receives rowcopy, the RowNo the current pair held before it was raised, before the
            ' copied rows are brought in.
            UpdateTblMeisaiCopyRowNo(igMitID, rowcopy)
            CopyRowFromtblMeisaiCopy()

            UpdateTblMeisaiTmpMitID(igMitID)
            ' After the copied rows are added, the estimate ID and the layers are updated, with
            ' UpdateTblMeisaiTmpLayNo taking the current pair's row ID. The grid is then reloaded
            ' at currentRow and the indentation reapplied when bgSetShiftAuto is set.
            UpdateTblMeisaiTmpLayNo(id)
            DispDv1(currentRow, False, False)
            If bgSetShiftAuto = True Then
                ResetSpaceStringAll()
            End If
            bgBindEnd = False
            bgInsertRow = True
            UpdateAllRowItemNo()
            If bgSetItemNo = True Then SetItemNo()
            金額更新後処理()
            変更あり(True)
            Timer1.Enabled = True
        End With
    End Sub

    ''' <summary>
    ''' Every selected row is checked before anything changes, so a single parent, total or summary
    ''' row cancels the whole copy. After that the grid is saved, the copy table cleared, and each
    ''' selected row with a positive ID is copied on its own.
    ''' </summary>
    Private Sub CopyRowProcess()
        Dim selcount As Integer
        Dim selrow As Integer
        Dim selectRow As DataGridViewRow
        Dim id As Integer

        SetSelectedRow()


        If dv1.SelectedRows.Count = 0 Then
            MsgBox("行が選択されていません", MsgBoxStyle.Information, "行コピー")
            Exit Sub
        End If

        selcount = 0
        selrow = 0

        With dv1
            For selcount = 0 To .SelectedRows.Count - 1
                selrow = .SelectedRows.Item(selcount).Index
                Select Case Nz(.Rows(selrow).Cells("Category").Value)
                    Case 2
                        MsgBox("親行の行コピーはできません。", MsgBoxStyle.Information, "行コピー")
                        Exit Sub
                    Case 4
                        MsgBox("合計行の行コピーはできません。", MsgBoxStyle.Information, "行コピー")
                        Exit Sub
                    Case 5, 6, 7, 8
                        MsgBox("税抜合計金額・消費税額・税込合計金額・欄外行は行コピーできません。", MsgBoxStyle.Information, "行コピー")
                        Exit Sub
                End Select

            Next

            Timer1.Enabled = False
            UpdateTblMeisaiTmpAllRow()

            ClearCopyTable()

            id = 0
            For Each selectRow In .SelectedRows
                id = Nz(.Rows(selectRow.Index).Cells("ID").Value)
                If id > 0 Then
                    CopyRowForCopyRowPreocess(id)
                End If
            Next

        End With

        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Inserts a blank detail row (category 1, align 1). Amounts are not recalculated here; only
    ''' bgmChgFlag is set.
    ''' </summary>
    Private Sub InsertRowProcess()
        If CheckInsertRow() = False Then Exit Sub
        Timer1.Enabled = False
        igTopRowIndexShow = dv1.FirstDisplayedScrollingRowIndex
        InsertRowProcessAt(Int(dv1.CurrentRow.Index / 2) * 2, Int(dv1.CurrentRow.Index / 2) * 2, "", 1, "", 1)
        bgmChgFlag = True
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Selects both rows of each pair from a parent down to its own total, which is the first
    ''' category 4 row whose LayNo is the parent's plus one. Under a parent at LayNo 1, a nested
    ''' total at LayNo 3 is passed over and the total at LayNo 2 ends the selection. The walk also
    ''' stops at the grid's end or at a category 5 row, which is not selected.
    ''' </summary>
    Private Sub SetSelectedRowLayer(ByVal iRowUp As Integer)
        Dim currentRowLay As Integer
        Dim rowcat As Object

        With dv1
            currentRowLay = Nz(.Rows(iRowUp).Cells("LayNo").Value)
            While True
                .Rows(iRowUp).Selected = True
                .Rows(iRowUp + 1).Selected = True
                rowcat = .Rows(iRowUp).Cells("Category").Value
                If rowcat = 4 Then
                    If currentRowLay + 1 = Nz(.Rows(iRowUp).Cells("LayNo").Value) Then
                        Exit Sub
                    End If
                End If
                iRowUp = iRowUp + 2
                If iRowUp >= .Rows.Count Then
                    Exit Sub
                End If
                rowcat = .Rows(iRowUp).Cells("Category").Value
                If rowcat = 5 Then
                    Exit Sub
                End If
            End While
        End With
    End Sub

    ''' <summary>
    ''' If the first entry of SelectedRows belongs to a parent, the confirmation covers the whole
    ''' block and SetSelectedRowLayer widens the selection before anything is deleted.
    ''' </summary>
    Private Sub DeleteRowProcess()
        Dim selrow As Integer
        Dim row As Integer
        Dim selectRow As DataGridViewRow
        Dim rowsel As DataGridViewRow

        SetSelectedRow()

        If dv1.SelectedRows.Count = 0 Then
            MsgBox("行が選択されていません", MsgBoxStyle.Information, "行削除")
            Exit Sub
        End If

        For Each selectRow In dv1.SelectedRows
            With selectRow
                Select Case Nz(.Cells("Category").Value)
                    Case 5, 6, 7, 8
                        MsgBox("削除できない行が含まれています。", MsgBoxStyle.Information, "行・階層　削除")
                        Exit Sub
                End Select
            End With
        Next
        ' SelectedRows(0) is the first entry of the collection, which is not necessarily the
        ' topmost row.
        row = Int(dv1.SelectedRows(0).Index / 2) * 2
        If dv1.Rows(row).Cells("Category").Value = 2 Then
            If MsgBox("選択した親行の階層を削除していいですか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "行・階層　削除") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Call SetSelectedRowLayer(row)
        Else
            If MsgBox("選択行を削除していいですか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "行・階層　削除") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        Timer1.Enabled = False
        ' Mono's grid loses count of its rows, or writes the editor's text into another row, when the
        ' row of the cell being edited is removed: the selection is kept and the current cell let go.
        Dim rowsSel As New List(Of DataGridViewRow)(dv1.SelectedRows.Cast(Of DataGridViewRow)())
        dv1.CurrentCell = Nothing
        selrow = 0
        For Each rowsel In rowsSel
            If rowsel.Index >= 0 Then
                ' DeleteRow is called only for rows whose RowCat is 1. A row already removed from
                ' the grid reports Index -1 and is skipped.
                selrow = Nz(dv1.Rows(rowsel.Index).Cells("RowCat").Value)
                If selrow = 1 Then
                    DeleteRow(rowsel.Index)
                End If
            End If
        Next
        UpdateAllRowItemNo()
        If bgSetItemNo Then SetItemNo()
        SetDvAlign()
        金額更新後処理()
        UpdateTblMeisaiTmp(igMitID)
        DispTv1()
        変更あり(True)
        Timer1.Enabled = True
    End Sub
    Private Sub InsertRowProcessAt(ByVal iInsertIndex As Integer, ByVal iCurrentRowIndex As Integer, ByVal szMeisho As String, _
                                   ByVal iCategory As Integer, ByVal szFormat As String, ByVal iAlign As Integer)
        InsertRowProcessAtBody(iInsertIndex, iCurrentRowIndex, szMeisho, iCategory, szFormat, iAlign, False)
        UpdateAllRowItemNo()
        If bgSetItemNo Then SetItemNo()
        ' With a negative index the body routine leaves the new pair at the end and the first row
        ' becomes current. An index past the grid leaves the current cell as it is.
        If iCurrentRowIndex < 0 Then
            igSelRowIndex = 0
            dv1.CurrentCell = dv1.Rows(0).Cells(COLMEISHO)
        Else
            If iCurrentRowIndex < dv1.Rows.Count Then
                igSelRowIndex = iCurrentRowIndex
                dv1.CurrentCell = dv1.Rows(iCurrentRowIndex).Cells(COLMEISHO)
            End If
        End If
        SetDvAlign()
    End Sub

    Private Sub AddRow(ByVal iRowCat As Integer)
        Dim newRecord As DataRowView
        Dim rowNum As Integer

        ' Appends one grid row with its own ID. The RowNo set here is overwritten when
        ' InsertRowProcessAtBody places the pair.
        ' The row goes straight into the table: Mono's DataView reports a record made with AddNew
        ' as added a second time when it is committed, and the grid then shows it twice.
        CType(BindingSource1.DataSource, DataTable).Rows.Add(CType(BindingSource1.DataSource, DataTable).NewRow())
        newRecord = BindingSource1(BindingSource1.Count - 1)
        newRecord("ID") = AddNewRecordtblMeisaiTmp(igMitID)
        rowNum = dv1.Rows.Count - 1
        ' The provisional RowNo counts pairs: with 6 rows before the call, the new row is index 6
        ' and gets Int(7 / 2) + 1 = 4.
        dv1.Rows(rowNum).Cells("RowNo").Value = Int(dv1.Rows.Count / 2) + 1
        dv1.Rows(rowNum).Cells("RowCat").Value = iRowCat
        dv1.Rows(rowNum).Cells("Category").Value = 1
        CopyUpRowDataForAddRow(rowNum)
        BindingSource1.EndEdit()
        DvSetBackColorStatusRow(rowNum)
    End Sub

    Private Sub InsertRowProcessAtBody(ByVal iInsertIndex As Integer, ByVal iCurrenRowIndex As Integer, ByVal szMeishoOrg As String, _
                                       ByVal iCategory As Integer, ByVal szFormat As String, ByVal iAlign As Integer, ByVal bBindOnly As Boolean)
        Dim szMeisho As String
        Dim rownoset As Integer
        Dim rownow As Integer
        Dim laynext As Integer
        Dim navset As Integer
        Dim szSpaceString As String

        ' The new pair is always appended at the end first. When iInsertIndex is negative the
        ' method leaves it there with the values AddRow gave it.
        AddRow(ROWCAT_MIT)
        AddRow(ROWCAT_GEN)

        rownow = 0
        laynext = 0
        rownoset = 1
        navset = 1

        If iInsertIndex < 0 Then Exit Sub

        With dv1
            iInsertIndex = Int(iInsertIndex / 2) * 2
            ' The new pair takes the RowNo of the pair it displaces. Its layer comes from the pair
            ' above: one deeper under a parent (category 2), the same level otherwise, and
            ' igMinLayer at the top of the grid.
            rownoset = .Rows(iInsertIndex).Cells("RowNo").Value
            If iInsertIndex - 2 >= 0 Then
                If (.Rows(iInsertIndex - 2).Cells("Category").Value = 2) Then
                    laynext = .Rows(iInsertIndex - 2).Cells("LayNo").Value + 1
                Else
                    laynext = .Rows(iInsertIndex - 2).Cells("LayNo").Value
                End If
            Else
                laynext = igMinLayer
            End If
            ' Pairs from the displaced one down to the last old pair (Count - 4, which skips the
            ' new pair) get RowNo values counting down from the pair count plus 100. With 10 rows
            ' after appending and an insert at 4, rows 6 and 4 get 105 and 104. The new pair gets
            ' row 4's old RowNo, so by RowNo it comes before both.
            rownow = Int(.Rows.Count / 2) + 100
            For rowCount = .Rows.Count - 4 To iInsertIndex Step -2
                .Rows(rowCount).Cells("RowNo").Value = rownow
                .Rows(rowCount + 1).Cells("RowNo").Value = rownow
                rownow = rownow - 1
            Next
            ' With bgSetShiftAuto the name is trimmed and re-indented for its layer; otherwise it
            ' is stored untrimmed. An empty name gets no indent.
            szMeisho = LTrim(szMeishoOrg)

            If bgSetShiftAuto Then
                If Len(szMeisho) > 0 Then
                    szSpaceString = GetSpaceStringFromLayNo(laynext)
                    szMeisho = szSpaceString & szMeisho
                End If
            Else
                szMeisho = szMeishoOrg
            End If

            ' Name, category, format and alignment go to the first row of the new pair, while
            ' RowNo and LayNo are set on both rows.
            .Rows(.Rows.Count - 2).Cells("Meisho").Value = szMeisho
            .Rows(.Rows.Count - 2).Cells("Category").Value = iCategory
            .Rows(.Rows.Count - 2).Cells("Format").Value = szFormat
            .Rows(.Rows.Count - 2).Cells("Align").Value = iAlign

            .Rows(.Rows.Count - 2).Cells("RowNo").Value = rownoset
            .Rows(.Rows.Count - 1).Cells("RowNo").Value = rownoset
            .Rows(.Rows.Count - 2).Cells("LayNo").Value = laynext
            .Rows(.Rows.Count - 1).Cells("LayNo").Value = laynext
            BindingSource1.EndEdit()
            UpdateTblMeisaiTmpAllRow()
            ' bBindOnly is passed on to DispDv1. When it is True, bgBindEnd and bgInsertRow are
            ' left as they were.
            DispDv1(iInsertIndex, False, bBindOnly)
            If bBindOnly = False Then
                bgBindEnd = False
                bgInsertRow = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes every grid row, both rows of each pair, back through UpdateRowAllRow.
    ''' </summary>
    Private Sub UpdateTblMeisaiTmpAllRow()
        Dim rowIndex As Integer = 0

        For rowIndex = 0 To dv1.Rows.Count - 1
            UpdateRowAllRow(rowIndex)
        Next
    End Sub
End Class
