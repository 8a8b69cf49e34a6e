' Turns three DataGridViews into combo-box editors: entering a cell moves a shared combo box over
' it, seeded with the cell's text, and a selection in that combo writes its text back into the
' current row and passes True to 変更あり. The bgmInitEnd flag gates every cell-enter and selection
' handler here; Timer1 raises it once both font grids hold rows, and DispCmbLayNo lowers it
' briefly while seeding its combo. The bgmFntHyoSel flag records which font grid was entered last,
' so the shared font combos know whether dvFntHyo or dvFntMei receives the value. A cell-enter
' must therefore come before a selection for the value to land in the right row.
Partial Public Class frmMitEnv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places cmbLayNo over a dvNo cell and gives it focus. When bSetInitFlag is True, bgmInitEnd
    ''' is held False while Text is assigned, so a SelectedIndexChanged raised by that assignment
    ''' exits at its guard instead of writing the same value back and calling 変更あり; afterwards the
    ''' flag is set True regardless of its earlier value.
    ''' </summary>
    Private Sub DispCmbLayNo(ByVal szText As String, ByRef rect As Rectangle, ByVal bSetInitFlag As Boolean)
        If bSetInitFlag Then bgmInitEnd = False
        With cmbLayNo
            .Text = szText
            ' The display rectangle is relative to dvNo, so the grid's own Left and Top are added;
            ' for example, a grid at Left 12 with a cell at Left 100 puts the combo at Left 112.
            .Left = dvNo.Left + rect.Left
            .Top = dvNo.Top + rect.Top
            .Width = rect.Width
            .Height = rect.Height
            .DroppedDown = False
            .Visible = True
            .Focus()
        End With
        If bSetInitFlag Then bgmInitEnd = True
    End Sub

    Private Sub dvNo_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvNo.CellEnter
        ' Ignores cell entries raised before bgmInitEnd is set, such as those fired while the
        ' grids are being filled.
        If Not bgmInitEnd Then Exit Sub

        Dim szFmtWork As String
        Select Case e.ColumnIndex
            ' Column 1 is edited through cmbLayNo, seeded from the row's Format cell; the cell is
            ' kept read-only, so text only goes in through the combo.
            Case 1
                szFmtWork = dvNo.Rows(e.RowIndex).Cells("Format").Value.ToString
                DispCmbLayNo(szFmtWork, dvNo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), True)
                dvNo.CurrentCell.ReadOnly = True
            ' Any other column hides the combo and is also made read-only.
            Case Else
                cmbLayNo.Visible = False
                dvNo.CurrentCell.ReadOnly = True
        End Select
    End Sub
    Private Sub dvNo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dvNo.LostFocus
    End Sub

    Private Sub cmbLayNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLayNo.SelectedIndexChanged
        Dim rowindex As Integer
        If Not bgmInitEnd Then Exit Sub

        ' Writes to whichever row is current, relying on dvNo_CellEnter having positioned the
        ' combo on that row.
        rowindex = dvNo.CurrentRow.Index
        dvNo.Rows(rowindex).Cells("Format").Value = cmbLayNo.Text
        変更あり(True)
    End Sub

    Private Sub dvFntHyo_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvFntHyo.CellContentClick
    End Sub

    Private Sub dvFntHyo_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvFntHyo.CellEnter
        If Not bgmInitEnd Then Exit Sub
        ' Skips a row index past the last row.
        If dvFntHyo.Rows.Count <= e.RowIndex Then Exit Sub
        ' Routes the font combos' selections to dvFntHyo until dvFntMei is entered.
        bgmFntHyoSel = True

        Dim szFntName As String
        Dim szFntStyle As String
        Dim szFntSize As String
        Dim szFntAlign As String

        ' Dispatch goes by column name, so column order does not matter; unlisted columns leave
        ' the combos as they are. The third argument passed here is True, whereas
        ' dvFntMei_CellEnter passes False.
        Select Case dvFntHyo.Columns(e.ColumnIndex).Name
            Case "FntName"
                szFntName = dvFntHyo.Rows(e.RowIndex).Cells("FntName").Value.ToString
                DispCmbFntName(szFntName, dvFntHyo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), True)
                dvFntHyo.CurrentCell.ReadOnly = False
            Case "FntStyle"
                szFntStyle = dvFntHyo.Rows(e.RowIndex).Cells("FntStyle").Value.ToString
                DispCmbFntStyle(szFntStyle, dvFntHyo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), True)
                dvFntHyo.CurrentCell.ReadOnly = False
            Case "FntSize"
                szFntSize = dvFntHyo.Rows(e.RowIndex).Cells("FntSize").Value.ToString
                DispCmbFntSize(szFntSize, dvFntHyo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), True)
                dvFntHyo.CurrentCell.ReadOnly = False
            Case "FntAlign"
                szFntAlign = dvFntHyo.Rows(e.RowIndex).Cells("FntAlign").Value.ToString
                DispCmbFntAlign(szFntAlign, dvFntHyo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), True)
                dvFntHyo.CurrentCell.ReadOnly = False
        End Select
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Both assignments sit inside the inner single-line If, so the flag is raised and the
        ' timer stopped together, only once both font grids have at least one row; until then each
        ' tick checks again.
        If Not bgmInitEnd Then If (dvFntHyo.Rows.Count > 0 And dvFntMei.Rows.Count > 0) Then bgmInitEnd = True : Timer1.Enabled = False
    End Sub

    Private Sub dvFntMei_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvFntMei.CellEnter
        If Not bgmInitEnd Then Exit Sub
        If dvFntMei.Rows.Count <= e.RowIndex Then Exit Sub
        ' Routes the font combos' selections to dvFntMei.
        bgmFntHyoSel = False

        Dim szFntName As String
        Dim szFntStyle As String
        Dim szFntSize As String

        ' Same dispatch as dvFntHyo_CellEnter, but without an FntAlign case.
        Select Case dvFntMei.Columns(e.ColumnIndex).Name
            Case "FntName"
                szFntName = dvFntMei.Rows(e.RowIndex).Cells("FntName").Value.ToString
                DispCmbFntName(szFntName, dvFntMei.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), False)
                dvFntMei.CurrentCell.ReadOnly = False
            Case "FntStyle"
                szFntStyle = dvFntMei.Rows(e.RowIndex).Cells("FntStyle").Value.ToString
                DispCmbFntStyle(szFntStyle, dvFntMei.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), False)
                dvFntMei.CurrentCell.ReadOnly = False
            Case "FntSize"
                szFntSize = dvFntMei.Rows(e.RowIndex).Cells("FntSize").Value.ToString
                DispCmbFntSize(szFntSize, dvFntMei.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True), False)
                dvFntMei.CurrentCell.ReadOnly = False
        End Select
    End Sub


    ''' <summary>
    ''' Hides the combo once focus leaves it, so it does not stay floating over a cell.
    ''' </summary>
    Private Sub cmbFntName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntName.LostFocus
        cmbFntName.Visible = False
    End Sub
    Private Sub cmbFntName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntName.SelectedIndexChanged
        If Not bgmInitEnd Then Exit Sub

        Dim szFntName As String
        Dim rowindex As Integer

        szFntName = cmbFntName.Text
        rowindex = 0
        ' The target grid comes from bgmFntHyoSel, set by the most recent CellEnter, and the value
        ' goes into that grid's current row.
        If bgmFntHyoSel Then
            rowindex = dvFntHyo.CurrentCell.RowIndex
            dvFntHyo.Rows(rowindex).Cells("FntName").Value = szFntName
        Else
            rowindex = dvFntMei.CurrentCell.RowIndex
            dvFntMei.Rows(rowindex).Cells("FntName").Value = szFntName
        End If
        変更あり(True)
    End Sub

    Private Sub cmbFntSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntSize.LostFocus
        cmbFntSize.Visible = False
    End Sub
    Private Sub cmbFntSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntSize.SelectedIndexChanged
        If Not bgmInitEnd Then Exit Sub

        Dim szFntSize As String
        Dim rowindex As Integer
        szFntSize = cmbFntSize.Text
        rowindex = 0
        ' Same routing as cmbFntName: bgmFntHyoSel picks the grid and its current row receives the
        ' size text.
        If bgmFntHyoSel Then
            rowindex = dvFntHyo.CurrentCell.RowIndex
            dvFntHyo.Rows(rowindex).Cells("FntSize").Value = szFntSize
        Else
            rowindex = dvFntMei.CurrentCell.RowIndex
            dvFntMei.Rows(rowindex).Cells("FntSize").Value = szFntSize
        End If
        変更あり(True)
    End Sub


    Private Sub cmbFntStyle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntStyle.LostFocus
        cmbFntStyle.Visible = False
    End Sub
    Private Sub cmbFntStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntStyle.SelectedIndexChanged
        If Not bgmInitEnd Then Exit Sub

        Dim szFntStyle As String
        Dim rowindex As Integer
        szFntStyle = cmbFntStyle.Text
        rowindex = 0
        ' Same routing as cmbFntName, writing the style text into the FntStyle cell.
        If bgmFntHyoSel Then
            rowindex = dvFntHyo.CurrentCell.RowIndex
            dvFntHyo.Rows(rowindex).Cells("FntStyle").Value = szFntStyle
        Else
            rowindex = dvFntMei.CurrentCell.RowIndex
            dvFntMei.Rows(rowindex).Cells("FntStyle").Value = szFntStyle
        End If
        変更あり(True)
    End Sub


    Private Sub cmbFntAlign_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntAlign.LostFocus
        cmbFntAlign.Visible = False
    End Sub
    Private Sub cmbFntAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFntAlign.SelectedIndexChanged
        If Not bgmInitEnd Then Exit Sub

        Dim szFntAlign As String
        Dim rowindex As Integer

        szFntAlign = cmbFntAlign.Text
        rowindex = 0
        ' Only dvFntHyo is written here; dvFntMei_CellEnter handles no FntAlign column.
        If bgmFntHyoSel Then
            rowindex = dvFntHyo.CurrentCell.RowIndex
            dvFntHyo.Rows(rowindex).Cells("FntAlign").Value = szFntAlign
        End If
        変更あり(True)
    End Sub

    Private Sub dvFntMei_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvFntMei.CellContentClick

    End Sub
End Class
