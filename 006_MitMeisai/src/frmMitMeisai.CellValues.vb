' Reads and writes cells of the grid dv1, where each item spans two rows: the upper row iRowUp
' holds the Mit values of Tanka, Kingaku and Arari, and the row below holds the Gen values and the
' Arari rate. Every setter raises bgmChgFlag, and the preview, print and save handlers check that
' flag before acting. Menu handlers pass row insertion to shared routines. The preview and print
' handlers save pending changes, then hand the current ID to an external program. Save-as-new
' moves the temporary detail and cover data to a newly created record.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports MitMeisai.ModString
Imports MitMeisai.ModFont
Imports MitMeisai.ModMitumori
Imports MitMeisai.ModMitMeisai

Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty string clears the cell to DBNull rather than storing "", so a later read through
    ''' Value.ToString gives "" again. Any other text is stored as GetKingakuString returns it.
    ''' </summary>
    Public Sub SetMitTanka(ByVal iRowUp As Integer, ByVal szMitTanka As String)
        If szMitTanka.Length = 0 Then
            dv1.Rows(iRowUp).Cells("Tanka").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp).Cells("Tanka").Value = GetKingakuString(szMitTanka)
        End If
        bgmChgFlag = True
    End Sub

    Public Function GetGenTanka(ByVal iRowUp As Integer) As String
        Dim szGenTanka As String
        ' Gen values are read from the row below iRowUp, so iRowUp must be the upper row of a pair
        ' and not the last grid row. A DBNull cell comes back as "".
        szGenTanka = dv1.Rows(iRowUp + 1).Cells("Tanka").Value.ToString
        Return szGenTanka
    End Function

    Public Sub SetGenTanka(ByVal iRowUp As Integer, ByVal szGenTanka As String)
        If szGenTanka.Length = 0 Then
            dv1.Rows(iRowUp + 1).Cells("Tanka").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp + 1).Cells("Tanka").Value = GetKingakuString(szGenTanka)
        End If
        bgmChgFlag = True
    End Sub

    '小計の金額を取得する（但し行カテゴリが3区分金額のみ）
    Public Function GetMitShoukei(ByVal iRowUp As Integer) As String
        Dim retString As String
        ' Only 小計 rows return their Kingaku. Any other category gives an empty string, the same
        ' result as an empty amount.
        If dv1.Rows(iRowUp).Cells("Category").Value = MITMCAT_SHOUKEI Then
            retString = dv1.Rows(iRowUp).Cells("Kingaku").Value.ToString
        Else
            retString = ""
        End If
        Return retString
    End Function

    Public Function GetMitKingaku(ByVal iRowUp As Integer) As String
        Dim szMitKingaku As String
        szMitKingaku = dv1.Rows(iRowUp).Cells("Kingaku").Value.ToString
        Return szMitKingaku
    End Function

    Public Sub SetMitKingaku(ByVal iRowUp As Integer, ByVal szMitKingaku As String)
        If szMitKingaku.Length = 0 Then
            dv1.Rows(iRowUp).Cells("Kingaku").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp).Cells("Kingaku").Value = GetKingakuString(szMitKingaku)
        End If
        bgmChgFlag = True
    End Sub

    Public Function GetGenKingaku(ByVal iRowUp As Integer) As String
        Dim szGenKingaku As String
        szGenKingaku = dv1.Rows(iRowUp + 1).Cells("Kingaku").Value.ToString
        Return szGenKingaku
    End Function

    Public Sub SetGenKingaku(ByVal iRowUp As Integer, ByVal szGenKingaku As String)
        If szGenKingaku.Length = 0 Then
            dv1.Rows(iRowUp + 1).Cells("Kingaku").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp + 1).Cells("Kingaku").Value = GetKingakuString(szGenKingaku)
        End If
        bgmChgFlag = True
    End Sub

    Public Function GetArari(ByVal iRowUp As Integer) As String
        Dim szArari As String
        szArari = dv1.Rows(iRowUp).Cells("Arari").Value.ToString
        Return szArari
    End Function

    Public Function GetArariRitu(ByVal iRowUp As Integer) As String
        Dim szArariRitu As String

        ' The rate is kept in the Arari cell of the lower row. The upper row's Arari cell holds
        ' the value that GetArari reads.
        szArariRitu = dv1.Rows(iRowUp + 1).Cells("Arari").Value.ToString
        Return szArariRitu
    End Function

    Public Function GetBiko(ByVal iRowUp As Integer) As String
        Dim szBiko As String
        szBiko = dv1.Rows(iRowUp).Cells("Biko").Value.ToString
        Return szBiko
    End Function

    Public Sub SetBiko(ByVal iRowUp As Integer, ByVal szBiko As String)
        ' Stored as given, without GetKingakuString formatting and without mapping an empty string
        ' to DBNull.
        dv1.Rows(iRowUp).Cells("Biko").Value = szBiko
        bgmChgFlag = True
    End Sub

    Public Function GetFormat(ByVal iRowUp As Integer) As String
        Dim szFormat As String
        With dv1
            ' Unlike the other getters, an index at or past Rows.Count returns "" instead of
            ' throwing, so the row after the last one can be probed.
            If iRowUp < .Rows.Count Then
                szFormat = .Rows(iRowUp).Cells("Format").Value.ToString
            Else
                szFormat = ""
            End If
        End With
        Return szFormat
    End Function

    Public Sub SetFormatString(ByVal iRowUp As Integer, ByVal szFormat As String)
        dv1.Rows(iRowUp).Cells("Format").Value = szFormat
        bgmChgFlag = True
    End Sub

    Public Sub SetAlign(ByVal iRowUp As Integer, ByVal iAlign As Integer)
        ' The alignment is stored as the raw integer. Only the change flag is touched besides the
        ' cell.
        dv1.Rows(iRowUp).Cells("Align").Value = iAlign
        bgmChgFlag = True
    End Sub

    Private Sub 小計雑費挿入AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 小計雑費挿入AToolStripMenuItem.Click
        ' Both menu items for this command call InsertShoukeiZappi with the same argument, so
        ' changing one without the other makes them behave differently.
        InsertShoukeiZappi(10)
    End Sub

    Private Sub 小計雑費挿入AToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 小計雑費挿入AToolStripMenuItem1.Click
        InsertShoukeiZappi(10)
    End Sub

    Private Sub dv1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dv1.SelectionChanged
    End Sub

    Private Sub dv1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dv1.MouseClick
    End Sub

    'A Row Header is clicked.
    Private Sub dv1_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dv1.RowHeaderMouseClick
        Dim I As Integer
        Dim iRowUp As Integer
        Dim SaveRowIndex As Integer
        Dim iUpperRow As Integer

        SaveRowIndex = e.RowIndex
        iUpperRow = GetUpperRow(SaveRowIndex)
        iRowUp = 0
        ' Compares the whole modifier set, so this applies only when Ctrl alone is held;
        ' Ctrl+Shift does not qualify. The partner of the clicked row decides the toggle. If
        ' GetUpperRow returns 4, clicking row 4 inspects row 5 and clicking row 5 inspects row 4.
        ' If the partner is selected, both rows are deselected; otherwise both are selected, so a
        ' pair's selection stays together.
        If Control.ModifierKeys = (Keys.Control) Then
            If SaveRowIndex = iUpperRow Then
                iRowUp = iUpperRow + 1
            Else
                iRowUp = iUpperRow
            End If
            If dv1.Rows(iRowUp).Selected = True Then
                dv1.Rows(iUpperRow).Selected = False
                dv1.Rows(iUpperRow + 1).Selected = False
            Else
                dv1.Rows(iUpperRow).Selected = True
                dv1.Rows(iUpperRow + 1).Selected = True
            End If
        End If
        ' Commits any pending cell edit before SetSelectedRow reads the selection, then drops
        ' every yellow cell background.
        dv1.EndEdit()
        SetSelectedRow()
        全行の黄色背景色を戻す()
    End Sub

    Private Sub 全行の黄色背景色を戻す()
        Dim r As DataGridViewRow
        Dim c As DataGridViewColumn

        With dv1
            For Each r In dv1.Rows
                For Each c In dv1.Columns
                    ' Only cells whose style colour is exactly Color.Yellow are reset. Color.Empty
                    ' lets the cell fall back to its inherited style. Every cell is visited, so
                    ' the cost grows with rows times columns.
                    If r.Cells(c.Index).Style.BackColor = Color.Yellow Then r.Cells(c.Index).Style.BackColor = Color.Empty
                Next
            Next
        End With
    End Sub

    Private Sub 金額入力VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 金額入力VToolStripMenuItem.Click
        ' Each Nebiki command has a twin menu item that calls InsertNebiki with the same argument
        ' (9, 1 or 8). The pairs must be kept in step.
        InsertNebiki(9)
    End Sub

    Private Sub 十円未満1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 十円未満1ToolStripMenuItem.Click
        InsertNebiki(1)
    End Sub

    Private Sub 壱億円未満8ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 壱億円未満8ToolStripMenuItem.Click
        InsertNebiki(8)
    End Sub

    Private Sub 金額入力VToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 金額入力VToolStripMenuItem1.Click
        InsertNebiki(9)
    End Sub

    Private Sub 十円未満1ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 十円未満1ToolStripMenuItem1.Click
        InsertNebiki(1)
    End Sub

    Private Sub 壱億円未満8ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 壱億円未満8ToolStripMenuItem1.Click
        InsertNebiki(8)
    End Sub

    Public Sub SetRomuKingakuGenkaArari(ByVal iRowUp As Integer, ByVal szMitKingaku As String, ByVal szGenKingaku As String, ByVal szArari As String, ByVal szArariRitu As String)
        ' Writes the whole pair in one call. Mit and Gen Kingaku and the Arari value go through
        ' GetKingakuString, while the rate in the lower Arari cell is stored as given. Empty
        ' strings are not turned into DBNull here.
        dv1.Rows(iRowUp).Cells("Kingaku").Value = GetKingakuString(szMitKingaku)
        dv1.Rows(iRowUp + 1).Cells("Kingaku").Value = GetKingakuString(szGenKingaku)
        dv1.Rows(iRowUp).Cells("Arari").Value = GetKingakuString(szArari)
        dv1.Rows(iRowUp + 1).Cells("Arari").Value = szArariRitu
        bgmChgFlag = True
    End Sub

    Private Sub 労務費行挿入RToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 労務費行挿入RToolStripMenuItem.Click
        InsertRomu()
    End Sub

    Private Sub 労務費行挿入RToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 労務費行挿入RToolStripMenuItem1.Click
        InsertRomu()
    End Sub

    Private Sub cmbBunruiSub_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBunruiSub.SelectedIndexChanged
        ' Ignored until initialisation ends, so filling the combo box does not trigger DispTanka.
        If bgmInitEnd = False Then Exit Sub
        ' The selected index addresses dtgmLaySub directly, so the combo's items must stay in the
        ' table's row order.
        igID(2) = dtgmLaySub.Rows(cmbBunruiSub.SelectedIndex)("ID")
        DispTanka()
    End Sub

    Private Sub dv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dv1.Click
        Dim CurRowIndex As Integer
        Dim CurColumnIndex As Integer

        If bgmInitEnd = False Then Exit Sub
    End Sub

    Private Sub dv1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dv1.Validating
        Dim i As Integer

        If bgmInitEnd = False Then Exit Sub
    End Sub

    Private Sub dv1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dv1.EditingControlShowing
        Dim dgv As DataGridView
        Dim tb As DataGridViewTextBoxEditingControl
        Dim iColumnIndex As Integer

        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            dgv = CType(sender, DataGridView)
            tb = CType(e.Control, DataGridViewTextBoxEditingControl)
            ' The grid reuses one editing control across cells, so handlers are removed before
            ' being added again. Otherwise each edit would attach another copy, and every key
            ' press would fire it repeatedly. Removing a handler that is not attached does
            ' nothing.
            RemoveHandler tb.KeyPress, AddressOf dataGridViewTextBox_KeyPress
            RemoveHandler tb.MouseDown, AddressOf dataGridViewTextBox_MouseDown

            iColumnIndex = dgv.CurrentCell.OwningColumn.Index
            ' Only the listed columns get the change-tracking handlers. Text edits in other
            ' columns do not set dv1.bChgFlag through them.
            Select Case iColumnIndex
                Case COLMEISHO, COLKIKAKU, COLUNIT, COLNUM, COLTANKA, COLKINGAKU, COLBIKO
                    AddHandler tb.KeyPress, AddressOf dataGridViewTextBox_KeyPress
                    AddHandler tb.MouseDown, AddressOf dataGridViewTextBox_MouseDown
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Also bound to dv1.KeyPress through Handles, so key presses on the grid itself set the flag
    ''' too, not only those in the editing text box.
    ''' </summary>
    Private Sub dataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dv1.KeyPress
        dv1.bChgFlag = True
    End Sub

    Private Sub dataGridViewTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dv1.MouseDown
        ' Only a right-button press counts. It is caught both on the grid, through Handles, and in
        ' the editing text box, through AddHandler.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            dv1.bChgFlag = True
        End If
    End Sub

    Private Sub 表紙部ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 表紙部ToolStripMenuItem.Click
        If bgmInitEnd = False Then Exit Sub
        ' Works as a toggle. An open cover form is closed and disposed; otherwise a fresh instance
        ' is created, so no state carries over between openings.
        If frmgMitHyo.Created Then      'Show header form
            frmgMitHyo.Close()
            frmgMitHyo.Dispose()
        Else
            DispHyosiData()
        End If
    End Sub

    Private Sub DispHyosiData()         'Show Header data
        frmgMitHyo = New frmMitHyosi
        frmgMitHyo.ResetAll(Me, igMitID)
        frmgMitHyo.Show()
    End Sub

    Public Sub MeHide()
        Me.Hide()
        ' Hides the cover form too, so both windows disappear while an external preview runs.
        frmgMitHyo.Hide()
    End Sub

    Public Sub MeShow()
        Me.Show()
        ' A cover form closed through the toggle is disposed and stays closed. Only a live one is
        ' shown again.
        If Not frmgMitHyo.IsDisposed Then frmgMitHyo.Show()
    End Sub

    Private Sub Process1_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles Process1.Exited
    End Sub

    Private Sub 設定EToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 設定EToolStripMenuItem.Click
        Dim frmE As frmMitEnv
        frmE = New frmMitEnv
        With frmE
            .ResetAll(Me)
            .ShowDialog()
        End With
    End Sub

    Private Sub PreviewProcess(ByVal szCat As String)
        ' Unsaved changes must be written before the external program reads the record. Cancel
        ' aborts the preview, while OK saves and clears the change flag through 変更あり(False).
        If bgmChgFlag = True Then
            If MsgBox("変更を保存しないと続行できません。変更を保存していいですか？", MsgBoxStyle.OkCancel, "変更の保存確認") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            UpdateMitumoriData(True)
            変更あり(False)
        End If

        Me.MeHide()
        ' The editor stays hidden for the whole run, and Finally shows it again even if Start
        ' throws.
        Try

            If bgSuper = True Then
                Process1.StartInfo.FileName = "MitumoriSuper.exe"
            Else
                Process1.StartInfo.FileName = "Mitumori.exe"
            End If

            ' For szCat "MIT" and igMitID 123, the arguments become "PRV MIT 123".
            Process1.StartInfo.Arguments = "PRV " & szCat & " " & Trim(igMitID.ToString)

            Process1.Start()

            ' Blocks the UI thread until the external program exits, so the hidden editor cannot
            ' be used meanwhile.
            Process1.WaitForExit()
        Finally
            MeShow()
        End Try
    End Sub

    Private Sub PrintProcess(ByVal szCat As String)
        If bgmChgFlag = True Then
            If MsgBox("変更を保存しないと続行できません。変更を保存していいですか？", MsgBoxStyle.OkCancel, "変更の保存確認") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            UpdateMitumoriData(True)
            変更あり(False)
        End If

        If bgSuper = True Then
            Process1.StartInfo.FileName = "MitumoriSuper.exe"
        Else
            Process1.StartInfo.FileName = "Mitumori.exe"
        End If
        ' Uses the same save check as PreviewProcess, but passes "PRN" and does not wait. The
        ' editor stays visible and usable while the external program runs.
        Process1.StartInfo.Arguments = "PRN " & szCat & " " & Trim(igMitID.ToString)
        Process1.Start()
    End Sub

    Private Sub 見積書MToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 見積書MToolStripMenuItem.Click
        ' Each document type has a preview item and a print item. Both pass the same three-letter
        ' category, which becomes the second command-line argument.
        PreviewProcess("MIT")
    End Sub

    Private Sub 見積書MToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 見積書MToolStripMenuItem1.Click
        PrintProcess("MIT")
    End Sub

    Private Sub 粗利粗利率AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粗利粗利率AToolStripMenuItem.Click
        PreviewProcess("ARA")
    End Sub

    Private Sub 粗利粗利率AToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粗利粗利率AToolStripMenuItem1.Click
        PrintProcess("ARA")
    End Sub

    Private Sub 納品書NToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 納品書NToolStripMenuItem.Click
        PreviewProcess("NOU")
    End Sub

    Private Sub 納品書NToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 納品書NToolStripMenuItem1.Click
        PrintProcess("NOU")
    End Sub

    Private Sub 請求書SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 請求書SToolStripMenuItem.Click
        PreviewProcess("SEI")
    End Sub

    Private Sub 請求書SToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 請求書SToolStripMenuItem1.Click
        PrintProcess("SEI")
    End Sub

    Private Sub 売上伝票UToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 売上伝票UToolStripMenuItem.Click
        PreviewProcess("URI")
    End Sub

    Private Sub 売上伝票UToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 売上伝票UToolStripMenuItem1.Click
        PrintProcess("URI")
    End Sub

    Private Sub 受領書JToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 受領書JToolStripMenuItem.Click
        PreviewProcess("JYU")
    End Sub

    Private Sub 受領書JToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 受領書JToolStripMenuItem1.Click
        PrintProcess("JYU")
    End Sub

    Private Sub 新規保存NToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新規保存NToolStripMenuItem.Click
        Dim iTmpMitID As Integer


        ' The old ID must be captured first, because CreateNewRecord replaces igMitID with the new
        ' record's ID that is used from here on.
        iTmpMitID = igMitID
        CreateNewRecord("", False, "", "", "", 1)       '空レコード追加
        ' The new ID is flagged before the old one is cleared, so one of the two records carries
        ' the flag at every step.
        UpdateEditFlag(igMitID, True)                   '環境情報の更新フラグを新規保存時は更新済みとする
        ' The old record's flag is cleared, then its Tmp detail rows, its Tmp cover row, the cover
        ' form and the font settings are moved to the new ID before the save writes them.
        UpdateEditFlag(iTmpMitID, False)
        UpdateMitMeisaiTmpMitID(iTmpMitID, igMitID)
        ' Re-keys the temporary cover row in t_tMitumori with parameterised values. Using closes
        ' the connection even if the update throws.
        Using cn As New SqlConnection(GetCnStringMitumori(True))
            Dim cm As New SqlCommand("UPDATE t_tMitumori SET ID = @NewID WHERE ID = @ID", cn)
            cm.Parameters.AddWithValue("@NewID", igMitID)
            cm.Parameters.AddWithValue("@ID", iTmpMitID)
            cm.Connection.Open()
            cm.ExecuteNonQuery()
            cm.Connection.Close()
        End Using
        ' Points the cover form at the new ID so its later reads and writes follow the new record.
        frmgMitHyo.igmMitID = igMitID
        CopyFontIniFile(iTmpMitID, igMitID)
        ' The save runs only after all data has been re-keyed, so it writes everything under the
        ' new ID.
        UpdateMitumoriData(True)
        変更あり(False)
    End Sub

    Private Sub 階層挿入LToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 階層挿入LToolStripMenuItem.Click
        ' Both layer-insertion menu items call InsertLayer with the same argument.
        InsertLayer(5)
    End Sub

    Private Sub 階層挿入LToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 階層挿入LToolStripMenuItem1.Click
        InsertLayer(5)
    End Sub

    Private Sub 最終更新日時を更新しないで上書き保存UToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最終更新日時を更新しないで上書き保存UToolStripMenuItem.Click
        ' The only save in this class that passes False; the other save paths pass True. The
        ' change flag is cleared afterwards in the same way.
        UpdateMitumoriData(False)       'Data update
        変更あり(False)
    End Sub
End Class
