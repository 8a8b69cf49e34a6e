' Handles cell editing and gross-profit calculation for the grid dv1, where each item takes two
' rows: the even row holds the estimate side and the odd row below it holds the cost side. The
' CellBeginEdit, CellEnter and CellLeave handlers decide which cells can be edited, which IME mode
' applies and which color a cell shows. They decide this from the column, the row parity,
' igMeishoKikaku and the item's Category. cmbUnit floats over the unit cell and writes the chosen
' unit back. UpdateKingakuArari and RomuCalcSetArari compute one item's amounts and profit into
' the grid, the latter also saving them to tblMeisaiTmp, while UpdateArariSameFormat recalculates
' the stored profit of a whole estimate in that table. The edit, enter, leave and unit selection
' handlers do nothing while bgmInitEnd is False.
Imports MitMeisai.ModKingaku
Imports MitMeisai.ModTax
Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    '明細書一括（同じ書式）明細書の粗利額を更新2020/02/18
    Private Sub UpdateArariSameFormat(ByVal iMitID As Integer)
        Dim strSQL As String
        ' Selects the ROWCAT_MIT rows of the given estimate and recalculates Arari and ArariRitu
        ' for each row that has both amounts. A row with a null MitKingaku or GenKingaku is
        ' skipped and keeps its stored values, and when no rows match, the loop simply does
        ' nothing.
        strSQL = " SELECT ID, MitKingaku, GenKingaku FROM tblMeisaiTmp " & _
                 "WHERE MitID = @MitID AND RowCat = " & ROWCAT_MIT.ToString
        Dim iCount As Integer = 0
        ' The reader keeps this connection busy for the whole loop, so each update goes through
        ' UpdateArariSameFormatItem on its own connection rather than through cn.
        Using cn As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cm_info_sub As New SqlClient.SqlCommand(strSQL, cn)
            cm_info_sub.Parameters.AddWithValue("@MitID", iMitID)
            Dim iRowCat As Integer = 1
            Dim cMitKingaku, cGenKingaku, cArari, dArariRitu As Decimal
            cMitKingaku = 0
            cGenKingaku = 0
            cArari = 0
            dArariRitu = 0
            cn.Open()
            Dim dr1 As SqlClient.SqlDataReader
            dr1 = cm_info_sub.ExecuteReader()
            Do While dr1.Read          '「削除」で仮登録テーブルtblMeisaiTmpに明細書データがない時
                If TypeOf dr1.Item("MitKingaku") Is DBNull Then
                Else
                    If TypeOf dr1.Item("GenKingaku") Is DBNull Then
                        Continue Do
                    End If
                    cMitKingaku = CDec(dr1.Item("MitKingaku"))
                    cGenKingaku = CDec(dr1.Item("GenKingaku"))
                    ' Profit comes from GetSubDecimal on the estimate and cost amounts, and the
                    ' rate from GetArarirituDecimal on that profit against the estimate amount.
                    ' UpdateKingakuArari and RomuCalcSetArari use the same pair of helpers, so
                    ' stored and displayed values are derived alike.
                    cArari = GetSubDecimal(cMitKingaku, cGenKingaku)
                    dArariRitu = GetArarirituDecimal(cArari, cMitKingaku)
                    UpdateArariSameFormatItem(dr1.Item("ID"), cArari, dArariRitu)
                End If
            Loop
            dr1.Close()
            cn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes profit and rate to the single tblMeisaiTmp row with ID iID. A failure shows a message
    ''' box and is not raised, so the caller's loop continues with the next row.
    ''' </summary>
    Private Sub UpdateArariSameFormatItem(ByVal iID As Integer, ByVal dArari As Decimal, ByVal dArariRitu As Decimal)
        Dim strSQL As String
        strSQL = "UPDATE tblMeisaiTmp SET Arari = @Arari, ArariRitu = @ArariRitu" & _
            " WHERE ID = @ID"
        Dim cn_up As SqlClient.SqlConnection = Nothing
        Try
            cn_up = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cm_up As New SqlClient.SqlCommand(strSQL, cn_up)
            cm_up.Parameters.AddWithValue("@Arari", dArari)
            cm_up.Parameters.AddWithValue("@ArariRitu", dArariRitu)
            cm_up.Parameters.AddWithValue("@ID", iID)
            cn_up.Open()
            cm_up.ExecuteNonQuery()
            cn_up.Close()
        Catch ex As Exception
            MsgBox("UpdateArariSameFormatItem() Error", vbExclamation)
        Finally
            ' Runs whether or not the update failed, so a connection opened before an exception is
            ' not left open; closing an already closed connection does nothing.
            If cn_up IsNot Nothing Then cn_up.Close()
        End Try
    End Sub
    '☆★
    '売上額の方法で、値引額、比率の場合、明細１行の金額には上の行の売上額＋または－の金額であるが、
    '入力するのが、値引き額なのか比率（１行上の売上額に対する比率）なのかわからないので、
    '明細書で、値段を入力してみて、[＋], [－]の計算方法がもし入力数値が値引き額の時で明細書で英数字入力の時、
    '親に値引き額を反映する理由は比率なら値段は計算結果となり、英数字は入力不可となるが、数字にマイナス金額を入力
    'できる入力機能が同じ場合、値引額かの比率計算か行基準の売上額がよくわからないので、マイナス金額を入力
    'できるのは入力する場所を数量と単価金額に限定するのではなく単位を除くすべての入力項目にする
    Private Function IsNebikiKingakuInput(ByVal iRowUp As Integer) As Boolean
        ' Looks up the settings of the Format stored on the given row and returns True only when
        ' GetMitMeisaiEnv leaves iKeisanHouhou at 9; every other value it yields is ignored.
        ' UpdateKingakuArari uses this to decide whether a category 15 row is entered as an
        ' amount.
        Dim szFormat As String = ""
        Dim bAutoSetCRLF As Boolean = False
        Dim iWidthShoubin As Integer = 0
        Dim iWidthTanka As Integer = 0
        Dim iWidthKingaku As Integer = 0
        Dim iKeisanHouhou As Integer = 0
        Dim iMaxRowHyouji As Integer = 0
        szFormat = dv1.Rows(iRowUp).Cells("Format").Value.ToString
        GetMitMeisaiEnv(szFormat, bAutoSetCRLF, iWidthShoubin, iWidthTanka, iWidthKingaku, iKeisanHouhou, iMaxRowHyouji)
        If iKeisanHouhou = 9 Then
            IsNebikiKingakuInput = True
        Else
            IsNebikiKingakuInput = False
        End If
    End Function

    ''' <summary>
    ''' Recalculates one item. The even row's Arari receives the profit amount and the odd row's
    ''' Arari receives the rate. With bRecalcKingaku True, the Kingaku cells are derived first; with
    ''' False, the amounts already in the Kingaku cells are used as they are.
    ''' </summary>
    Public Sub UpdateKingakuArari(ByVal iRowIndex As Integer, ByVal bRecalcKingaku As Boolean)
        ' Any index is moved to the even row of its pair, so callers may pass either row; for
        ' example, row 5 gives Int(2.5) * 2 = 4, and row 4 stays 4.
        iRowIndex = Int(iRowIndex / 2) * 2
        If TypeOf dv1.Rows(iRowIndex).Cells("ID").Value Is DBNull Then Exit Sub
        Dim cArari, cMitKingaku, cGenKingaku, dArariRitu As Decimal
        Dim iID1, iID2, iCategory As Integer
        Dim dNum1, dTnk1, dNum2, dTnk2 As Decimal

        ' Categories 6, 7 and 8 (labelled Tax, 税込 and 欄外 in the row header) carry no profit. Both
        ' Arari cells are set to 0, and no amount is touched.
        Select Case dv1.Rows(iRowIndex).Cells("Category").Value
            Case 6, 7, 8
                dv1.Rows(iRowIndex).Cells("Arari").Value = 0
                dv1.Rows(iRowIndex + 1).Cells("Arari").Value = 0
                Exit Sub
        End Select
        iID1 = CInt(GetKingaku(dv1.Rows(iRowIndex).Cells("ID").Value))

        iCategory = CInt(GetKingaku(dv1.Rows(iRowIndex).Cells("Category").Value))

        dNum1 = GetKingaku(dv1.Rows(iRowIndex).Cells("Num").Value)
        dTnk1 = GetKingaku(dv1.Rows(iRowIndex).Cells("Tanka").Value)

        '粗利額計算

        If TypeOf dv1.Rows(iRowIndex + 1).Cells("ID").Value Is DBNull Then
            ' An item whose odd row has no ID is left as it is, Arari cells included.
            Exit Sub
        End If
        iID2 = dv1.Rows(iRowIndex + 1).Cells("ID").Value
        dNum2 = GetKingaku(dv1.Rows(iRowIndex + 1).Cells("Num").Value)
        dTnk2 = GetKingaku(dv1.Rows(iRowIndex + 1).Cells("Tanka").Value)

        cMitKingaku = 0
        cGenKingaku = 0
        If bRecalcKingaku = True Then                           'セルからの呼び出しではCellLeave処理での金額計算
            Select Case iCategory
                Case 15     '値引き額
                    ' When the method is not 9, Exit Select leaves both amounts at 0 and the
                    ' Kingaku cells untouched, so the profit is then computed from 0 and 0.
                    If Not IsNebikiKingakuInput(iRowIndex) Then Exit Select            '値引き額ではない
                    ' The estimate amount is taken as typed in Kingaku rather than from quantity
                    ' times unit price, and the cost side is forced to 0 in the grid as well.
                    cMitKingaku = dv1.Rows(iRowIndex).Cells("Kingaku").Value
                    cGenKingaku = 0
                    dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value = 0
                Case 16 '比率
                    ' Ratio rows likewise take both amounts straight from the Kingaku cells.
                    cMitKingaku = dv1.Rows(iRowIndex).Cells("Kingaku").Value
                    cGenKingaku = dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value
                Case Else               '通常は数量・単価より金額を計算する
                    ' If either quantity or unit price is empty, the amount cell is cleared to
                    ' DBNull and counts as 0. Otherwise GetKingakuFromKazuTanka derives the amount
                    ' from the two values, and its result is written back into Kingaku.
                    If dv1.Rows(iRowIndex).Cells("Num").Value Is DBNull.Value Or dv1.Rows(iRowIndex).Cells("Tanka").Value Is DBNull.Value Then
                        cMitKingaku = 0
                        dv1.Rows(iRowIndex).Cells("Kingaku").Value = DBNull.Value
                    Else
                        cMitKingaku = GetKingakuFromKazuTanka(dNum1, dTnk1)
                        dv1.Rows(iRowIndex).Cells("Kingaku").Value = cMitKingaku    '税抜額
                    End If
                    ' The cost row follows the same rule on its own, so an empty estimate side
                    ' does not stop the cost amount from being derived.
                    If dv1.Rows(iRowIndex + 1).Cells("Num").Value Is DBNull.Value Or dv1.Rows(iRowIndex + 1).Cells("Tanka").Value Is DBNull.Value Then
                        cGenKingaku = 0
                        dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value = DBNull.Value
                    Else
                        cGenKingaku = GetKingakuFromKazuTanka(dNum2, dTnk2)
                        dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value = cGenKingaku
                    End If
            End Select
        Else                                                    'CellLeave処理をバイパスした時の金額計算 bRecalcKingaku = False
            ' An empty Kingaku cell on either row counts as 0 here.
            If TypeOf dv1.Rows(iRowIndex).Cells("Kingaku").Value Is DBNull Then
                cMitKingaku = 0
            Else
                cMitKingaku = dv1.Rows(iRowIndex).Cells("Kingaku").Value
            End If
            If TypeOf dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value Is DBNull Then
                cGenKingaku = 0
            Else
                cGenKingaku = dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value
            End If
        End If

        cArari = GetSubDecimal(cMitKingaku, cGenKingaku)
        dArariRitu = GetArarirituDecimal(cArari, cMitKingaku)
        ' Every path that reaches this point overwrites both Arari cells, including the category
        ' 15 case that left both amounts at 0.
        dv1.Rows(iRowIndex).Cells("Arari").Value = cArari
        dv1.Rows(iRowIndex + 1).Cells("Arari").Value = dArariRitu          '比率
    End Sub

    ''' <summary>
    ''' Recalculates a labour item. iRowUp must already be the even row, since it is not normalized
    ''' here. The estimate amount is cMitBugake times GetRomuMitTanka plus GetRomuAddMitKingaku, for
    ''' example 1.5 × 20000 + 5000 = 35000, and the cost side is built the same way. The totals are
    ''' returned through cMitKingaku and cGenKingaku, shown in the grid and saved to tblMeisaiTmp.
    ''' </summary>
    Public Sub RomuCalcSetArari(ByVal iRowUp As Integer, ByVal cMitBugake As Decimal, ByVal cGenBugake As Decimal, ByRef cMitKingaku As Decimal, ByRef cGenKingaku As Decimal)
        Dim iID As Integer = dv1.Rows(iRowUp).Cells("ID").Value
        Dim cMitTanka As Decimal = GetRomuMitTanka(iID)
        Dim cGenTanka As Decimal = GetRomuGenTanka(iID)
        Dim cMitNum As Decimal = System.Decimal.Multiply(cMitBugake, cMitTanka)
        Dim cGenNum As Decimal = System.Decimal.Multiply(cGenBugake, cGenTanka)
        Dim cAddMit, cAddGen As Decimal
        cAddMit = GetRomuAddMitKingaku(iID)
        cAddGen = GetRomuAddGenKingaku(iID)

        cMitKingaku = System.Decimal.Add(cMitNum, cAddMit)
        cGenKingaku = System.Decimal.Add(cGenNum, cAddGen)
        ' The grid is updated before the database write. If the update below fails, the grid shows
        ' the new amounts while the table keeps the old ones.
        dv1.Rows(iRowUp).Cells("Kingaku").Value = cMitKingaku
        dv1.Rows(iRowUp + 1).Cells("Kingaku").Value = cGenKingaku
        ' The rate is held as Double, so the Decimal from GetArarirituDecimal is converted before
        ' it is shown and saved.
        Dim cArari As Decimal, cArariRitu As Double
        cArari = GetSubDecimal(cMitKingaku, cGenKingaku)
        cArariRitu = GetArarirituDecimal(cArari, cMitKingaku)
        dv1.Rows(iRowUp).Cells("Arari").Value = cArari
        dv1.Rows(iRowUp + 1).Cells("Arari").Value = cArariRitu
        Dim strSql As String
        strSql = "UPDATE tblMeisaiTmp SET RomuMitBugake = @RomuMitBugake" & _
                                        ", RomuGenBugake = @RomuGenBugake" & _
                                        ", RomuMitKingaku = @RomuMitKingaku" & _
                                        ", RomuGenKingaku = @RomuGenKingaku" & _
                                        ", MitKingaku = @MitKingaku" & _
                                        ", GenKingaku = @GenKingaku" & _
                                        ", Arari = @Arari" & _
                                        ", ArariRitu = @ArariRitu" & _
                                        " WHERE ID = @ID"

        Dim cn_up As SqlClient.SqlConnection = Nothing
        Try
            cn_up = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cm_up As New SqlClient.SqlCommand(strSql, cn_up)
            cm_up.Parameters.AddWithValue("@RomuMitBugake", cMitBugake)
            cm_up.Parameters.AddWithValue("@RomuGenBugake", cGenBugake)
            ' RomuMitKingaku and RomuGenKingaku store only the ratio times unit price, without the
            ' add-on amounts; in the example above, RomuMitKingaku is 30000 while MitKingaku is
            ' 35000.
            cm_up.Parameters.AddWithValue("@RomuMitKingaku", cMitNum)
            cm_up.Parameters.AddWithValue("@RomuGenKingaku", cGenNum)
            cm_up.Parameters.AddWithValue("@MitKingaku", cMitKingaku)
            cm_up.Parameters.AddWithValue("@GenKingaku", cGenKingaku)
            cm_up.Parameters.AddWithValue("@Arari", cArari)
            cm_up.Parameters.AddWithValue("@ArariRitu", cArariRitu)
            cm_up.Parameters.AddWithValue("@ID", iID)
            cn_up.Open()
            cm_up.ExecuteNonQuery()
            cn_up.Close()
        Catch ex As Exception
            MsgBox("RomuCalcSetArari() Error", vbExclamation)
        Finally
            If cn_up IsNot Nothing Then cn_up.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Computes a Zappi amount from the GetMitShoukei value of the pair above iRowIndex, passing
    ''' iZappiRate and iHasuDecimal to GetZappiKingaku. Row 6 or 7 reads row 4, and rows 0 to 3 all
    ''' read row 0.
    ''' </summary>
    Private Function GetZappiKingakuRow(ByVal iRowIndex As Integer, ByVal iZappiRate As Integer, ByVal iHasuDecimal As Integer) As Decimal

        Dim cKingaku As Decimal
        Dim strKingaku As String = 0
        cKingaku = 0
        Dim iUpperRow As Integer
        iUpperRow = GetUpperRow(iRowIndex - 2)
        strKingaku = GetMitShoukei(iUpperRow)
        ' A non-numeric result from GetMitShoukei counts as 0 instead of failing the conversion.
        If IsNumeric(strKingaku) Then
            cKingaku = strKingaku
        End If
        GetZappiKingakuRow = GetZappiKingaku(cKingaku, iZappiRate, iHasuDecimal)
    End Function

    ''' <summary>
    ''' Returns the even row of the pair containing iRow; for example, 5 gives 4. A negative index
    ''' gives 0, where the formula alone would turn -1 into Int(-0.5) * 2 = -2.
    ''' </summary>
    Private Function GetUpperRow(ByVal iRow As Integer) As Integer
        If iRow >= 0 Then
            GetUpperRow = Int(iRow / 2) * 2
        Else
            GetUpperRow = 0
        End If
    End Function

    ''' <summary>
    ''' rect is relative to dv1, so dv1's position is added to lay cmbUnit exactly over the cell.
    ''' The list opens with szText as its text, and focus moves to the combo box, whose LostFocus
    ''' handler hides it again.
    ''' </summary>
    Private Sub DispCmbUnit(ByVal szText As String, ByRef rect As System.Drawing.Rectangle)
        With cmbUnit
            .Text = szText
            .Left = dv1.Left + rect.Left
            .Top = dv1.Top + rect.Top
            .Width = rect.Width
            .Height = rect.Height
            .DroppedDown = True
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Lays btnTanpyo over a grid cell in the same way as DispCmbUnit, but leaves focus where it
    ''' is.
    ''' </summary>
    Private Sub DispBtnTanpyo(ByRef rect As System.Drawing.Rectangle)
        With btnTanpyo
            .Left = dv1.Left + rect.Left
            .Top = dv1.Top + rect.Top
            .Width = rect.Width
            .Height = rect.Height
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Blocks edits before they start. Arari is never editable, and Unit and Biko are editable only
    ''' on the even row. For Meisho and Kikaku, igMeishoKikaku 1 locks Kikaku on both rows, while 2
    ''' or 3 lock both columns only on the odd row. Columns without a cancelling case stay editable.
    ''' </summary>
    Private Sub dv1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dv1.CellBeginEdit
        If bgmInitEnd = False Then Exit Sub

        Select Case e.ColumnIndex
            Case COLID
            Case COLMEISHO
                Select Case igMeishoKikaku
                    Case 1
                    Case 2
                        If e.RowIndex Mod 2 = 1 Then                    '仕様の場合
                            e.Cancel = True
                        End If
                    Case 3
                        If e.RowIndex Mod 2 = 1 Then                    '規格の場合
                            e.Cancel = True
                        End If
                End Select
            Case COLKIKAKU
                Select Case igMeishoKikaku
                    Case 1
                        e.Cancel = True
                    Case 2
                        If e.RowIndex Mod 2 = 1 Then                    '仕様の場合
                            e.Cancel = True
                        End If
                    Case 3
                        If e.RowIndex Mod 2 = 1 Then                    '規格の場合
                            e.Cancel = True
                        End If
                End Select
            Case COLUNIT
                If e.RowIndex Mod 2 = 1 Then
                    e.Cancel = True
                End If
            Case COLNUM
            Case COLTANKA
            Case COLKINGAKU
            Case COLARARI
                e.Cancel = True
            Case COLBIKO
                If e.RowIndex Mod 2 = 1 Then
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets Hiragana input for the text columns and turns IME off for the numeric columns. An
    ''' error, such as having no current cell, is ignored by jumping to ERR_.
    ''' </summary>
    Private Sub SetImeStatusFromCurrentCell()
        ' At least one complete two-row item is needed before a current cell is inspected.
        If dv1.Rows.Count < 2 Then Exit Sub
        On Error GoTo ERR_
        Select Case dv1.CurrentCell.ColumnIndex
            Case COLID
            Case COLMEISHO, COLKIKAKU
                dv1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
            Case COLUNIT
                dv1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
            Case COLNUM, COLTANKA, COLKINGAKU, COLARARI
                dv1.ImeMode = System.Windows.Forms.ImeMode.Disable
            Case COLBIKO
                dv1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        End Select
ERR_:
    End Sub

    Private Sub dv1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellEnter
        If bgmInitEnd = False Then Exit Sub
        If dv1.Rows.Count < 2 Then Exit Sub             '一行目、Cell.CellEnterでおかしくならない
        SetImeStatusFromCurrentCell()
        ' Category is always read from the even row, so both rows of an item follow the same rule.
        Dim iRowUp As Integer = Int(e.RowIndex / 2) * 2
        Dim szText As String
        Dim rect As Rectangle

        On Error GoTo ERR_

        Select Case e.ColumnIndex
            Case COLID
                cmbUnit.Visible = False
                dv1.CurrentCell.ReadOnly = False

            Case COLMEISHO
                cmbUnit.Visible = False
                dv1.CurrentCell.ReadOnly = False
            Case COLKIKAKU
                cmbUnit.Visible = False

                dv1.CurrentCell.ReadOnly = False
            Case COLUNIT                                    'COLUNIT/
                ' The odd row's unit cell is locked and painted gray, and CellLeave keeps it gray.
                If e.RowIndex Mod 2 = 1 Then
                    cmbUnit.Visible = False
                    dv1.CurrentCell.ReadOnly = True
                    dv1.Rows(dv1.CurrentCell.RowIndex).Cells("Unit").Style.BackColor = Color.Gray
                Else
                    Select Case dv1.Rows(iRowUp).Cells("Category").Value
                        ' Categories 5 to 8 have no unit to choose. Every other category gets the
                        ' combo box placed over the cell, showing the current unit.
                        Case 5, 6, 7, 8
                            dv1.CurrentCell.ReadOnly = True
                        Case Else
                            szText = dv1.Rows(e.RowIndex).Cells("Unit").Value.ToString
                            DispCmbUnit(szText, dv1.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True))

                            dv1.CurrentCell.ReadOnly = False

                    End Select
                End If
            Case COLNUM
                cmbUnit.Visible = False
                Select Case dv1.Rows(iRowUp).Cells("Category").Value
                    ' Quantity, unit price and amount are locked on both rows for categories 4 to
                    ' 8.
                    Case 4, 5, 6, 7, 8
                        dv1.CurrentCell.ReadOnly = True
                    Case Else
                        dv1.CurrentCell.ReadOnly = False
                End Select
            Case COLTANKA
                cmbUnit.Visible = False
                Select Case dv1.Rows(iRowUp).Cells("Category").Value
                    Case 4, 5, 6, 7, 8
                        dv1.CurrentCell.ReadOnly = True
                    Case Else
                        dv1.CurrentCell.ReadOnly = False
                End Select
            Case COLKINGAKU
                cmbUnit.Visible = False
                Select Case dv1.Rows(iRowUp).Cells("Category").Value
                    Case 4, 5, 6, 7, 8
                        dv1.CurrentCell.ReadOnly = True
                    Case Else
                        dv1.CurrentCell.ReadOnly = False
                End Select
            Case COLARARI
                cmbUnit.Visible = False
                dv1.CurrentCell.ReadOnly = True
            Case COLBIKO                                        'COLBIKO/
                cmbUnit.Visible = False
                ' On the even row, Biko keeps whatever ReadOnly state it already had.
                If e.RowIndex Mod 2 = 1 Then dv1.CurrentCell.ReadOnly = True
        End Select
        ' Reached only when nothing above raised an error, because an error jumps past the
        ' highlight.
        SetCellBackColorFromCurrencCell()
ERR_:
    End Sub

    ''' <summary>
    ''' Paints the current cell yellow only if it is editable, ignoring errors; CellLeave removes
    ''' the color again.
    ''' </summary>
    Private Sub SetCellBackColorFromCurrencCell()
        If dv1.Rows.Count < 2 Then Exit Sub
        On Error GoTo ERR_
        If Not dv1.CurrentCell.ReadOnly Then
            dv1.CurrentCell.Style.BackColor = Color.Yellow
        End If
        Exit Sub
ERR_:
    End Sub

    ''' <summary>
    ''' Restores a cell's color on leaving it. Nothing returns the cell to the grid's default style,
    ''' while gray marks cells locked for that row. With igMeishoKikaku 3, Kikaku is painted gray on
    ''' both rows.
    ''' </summary>
    Private Sub dv1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellLeave
        If bgmInitEnd = False Then Exit Sub


        Select Case e.ColumnIndex
            Case COLID
            Case COLMEISHO

                Select Case igMeishoKikaku
                    Case 1
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
                    Case 2, 3
                        If e.RowIndex Mod 2 = 0 Then
                            dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
                        Else
                            dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Gray
                        End If

                End Select
            Case COLKIKAKU
                Select Case igMeishoKikaku
                    Case 1
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing    '未登録の場合
                    Case 2
                        If e.RowIndex Mod 2 = 0 Then
                            dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing    '未登録の場合
                        Else                                                                 '登録されている場合
                            dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Gray
                        End If
                    Case 3
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Gray
                End Select
            Case COLUNIT
                If e.RowIndex Mod 2 = 0 Then
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
                Else
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Gray
                End If
            Case COLNUM
                dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
            Case COLTANKA
                dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
            Case COLKINGAKU
                dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
            Case COLARARI
                dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
            Case COLBIKO
                If e.RowIndex Mod 2 = 0 Then
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Nothing
                Else
                        dv1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Gray
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws one header label per item, on the even row only. The label is the item number
    ''' Int(RowIndex / 2) + 1, so row 4 shows 3, or a fixed label for categories 5 to 8.
    ''' </summary>
    Private Sub dv1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles dv1.RowPostPaint
        Dim strRowNumber As String
        Dim iStrIndex As Integer
        If e.RowIndex Mod 2 = 1 Then Exit Sub
        iStrIndex = Int(e.RowIndex / 2) + 1

        Dim cRect As Drawing.Rectangle = e.RowBounds
        Dim cPt As Drawing.Point = New Drawing.Point(cRect.Location.X + 35, cRect.Location.Y + 4)
        '左に表示するための形式
        Dim sf As New Drawing.StringFormat
        ' The right-to-left flag lays the text out leftward from cPt, 35 pixels into the row, so
        ' labels of different lengths end at the same spot.
        sf.FormatFlags = Drawing.StringFormatFlags.DirectionRightToLeft
        If e.RowIndex Mod 2 = 0 Then
            Select Case dv1.Rows(e.RowIndex).Cells("Category").Value
                Case 5
                    strRowNumber = "税抜"
                Case 6
                    strRowNumber = "Tax"
                Case 7
                    strRowNumber = "税込"
                Case 8
                    strRowNumber = "欄外"
                Case Else
                    strRowNumber = iStrIndex.ToString
            End Select
            Dim brush As New Drawing.SolidBrush( _
                Me.dv1.RowHeadersDefaultCellStyle.ForeColor)
            Try
                e.Graphics.DrawString( _
                    strRowNumber, _
                    Me.dv1.DefaultCellStyle.Font, _
                    brush, _
                    cPt, sf)
            Finally
                ' A brush is made for each painted row and disposed even if drawing fails.
                brush.Dispose()
            End Try
        End If
    End Sub


    Private Sub cmbUnit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbUnit.KeyDown
        ' Enter moves to the Num cell of the item's even row and gives focus back to the grid,
        ' which makes cmbUnit lose focus and hide.
        If (e.KeyData And Keys.KeyCode) = Keys.Enter Then
            dv1.CurrentCell = dv1.Rows(Int(dv1.CurrentCell.RowIndex / 2) * 2).Cells("Num")
            dv1.Focus()
        End If
    End Sub

    Private Sub cmbUnit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbUnit.KeyPress
        ' Marks the Enter character as handled so the combo box does not process it further;
        ' KeyDown has already moved on.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbUnit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.LostFocus
        ' Hiding on every loss of focus keeps the combo box visible only while a unit is being
        ' picked.
        cmbUnit.Visible = False
    End Sub

    Private Sub cmbUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.SelectedIndexChanged
        If bgmInitEnd = False Then Exit Sub
        Dim szText As String
        Dim iRowIndex As Integer
        szText = cmbUnit.Text
        ' The unit is written to the even row of the current item, whichever row of the pair is
        ' current, and bgmChgFlag is set.
        iRowIndex = Int(dv1.CurrentCell.RowIndex / 2) * 2
        dv1.Rows(iRowIndex).Cells("Unit").Value = szText
        bgmChgFlag = True
    End Sub

End Class
