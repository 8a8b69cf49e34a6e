Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Partial Public Class frmMitMeisai
	Inherits System.Windows.Forms.Form

    Private Const DV1DEFTOP As Integer = 27

    ''' <summary>
    ''' Writes the visible values of one upper grid row back to its tblMeisaiTmp record, which is
    ''' matched by the row's ID. Only the Mit quantity, price and amount columns are set here. The
    ''' Gen columns from the lower row are written only by UpdateRow. Any exception, including one
    ''' from the database call, is caught and reported with a message box, so the caller never sees
    ''' a failure.
    ''' </summary>
    Private Sub UpdateRowAllRow(ByVal iRowIndex As Integer)
        Try
            Dim iID As Integer
            Dim iLayNo1 As Integer
            Dim iLayNo2 As Integer
            Dim iLayNo3 As Integer
            Dim iLayNo4 As Integer
            Dim iLayNo5 As Integer
            Dim iLayNo6 As Integer
            Dim iLayNo As Integer
            Dim iNoInLay As Integer
            Dim iCategory As Integer
            Dim iRowNo As Integer
            Dim szMeisho As String
            Dim szKikaku As String
            Dim szUnit As String
            Dim dArari As Decimal
            Dim szFormat As String
            Dim iAlign As Integer
            Dim iRowCat As Integer
            Dim szSql As String

            ' ID is read without a DBNull check, so the row must already have a stored record; a
            ' blank ID throws and ends in the message box below.
            iID = dv1.Rows(iRowIndex).Cells("ID").Value
            iLayNo1 = IIf(dv1.Rows(iRowIndex).Cells("LayNo1").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo1").Value)
            iLayNo2 = IIf(dv1.Rows(iRowIndex).Cells("LayNo2").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo2").Value)
            iLayNo3 = IIf(dv1.Rows(iRowIndex).Cells("LayNo3").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo3").Value)
            iLayNo4 = IIf(dv1.Rows(iRowIndex).Cells("LayNo4").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo4").Value)
            iLayNo5 = IIf(dv1.Rows(iRowIndex).Cells("LayNo5").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo5").Value)
            iLayNo6 = IIf(dv1.Rows(iRowIndex).Cells("LayNo6").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo6").Value)
            iLayNo = IIf(dv1.Rows(iRowIndex).Cells("LayNo").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo").Value)
            iNoInLay = IIf(dv1.Rows(iRowIndex).Cells("NoInLay").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("NoInLay").Value)
            ' Blank Category and RowCat cells are saved as 1, and blank layer and counter cells
            ' are saved as 0, so no integer column is written as NULL.
            iCategory = IIf(dv1.Rows(iRowIndex).Cells("Category").Value Is System.DBNull.Value, 1, dv1.Rows(iRowIndex).Cells("Category").Value)
            iRowNo = IIf(dv1.Rows(iRowIndex).Cells("RowNo").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("RowNo").Value)
            szMeisho = dv1.Rows(iRowIndex).Cells("Meisho").Value.ToString
            szKikaku = dv1.Rows(iRowIndex).Cells("Kikaku").Value.ToString
            szUnit = dv1.Rows(iRowIndex).Cells("Unit").Value.ToString
            ' The gross-margin cell goes through GetKingaku instead of a DBNull test, so it always
            ' yields a number for the SQL text.
            dArari = GetKingaku(dv1.Rows(iRowIndex).Cells("Arari").Value)
            szFormat = dv1.Rows(iRowIndex).Cells("Format").Value.ToString
            iAlign = 0
            ' A blank alignment is saved as 1, the same default as Category and RowCat.
            If (dv1.Rows(iRowIndex).Cells("Align").Value Is System.DBNull.Value) Then
                iAlign = 1
            Else
                iAlign = dv1.Rows(iRowIndex).Cells("Align").Value
            End If
            iRowCat = IIf(dv1.Rows(iRowIndex).Cells("RowCat").Value Is System.DBNull.Value, 1, dv1.Rows(iRowIndex).Cells("RowCat").Value)

            ' The SQL is built as literal text: numbers come from ToString and the text fields are
            ' passed through GetStrLenSql with the same lengths UpdateRow uses (100, 100 and 20).
            szSql = "UPDATE tblMeisaiTmp SET LayNo1 = " & iLayNo1.ToString _
                  & ", LayNo2 = " & iLayNo2.ToString _
                  & ", LayNo3 = " & iLayNo3.ToString _
                  & ", LayNo4 = " & iLayNo4.ToString _
                  & ", LayNo5 = " & iLayNo5.ToString _
                  & ", LayNo6 = " & iLayNo6.ToString _
                  & ", LayNo = " & iLayNo.ToString _
                  & ", NoInLay = " & iNoInLay.ToString _
                  & ", Category = " & iCategory.ToString _
                  & ", RowNo = " & iRowNo.ToString _
                  & ", Meisho = '" & GetStrLenSql(szMeisho, 100) & "'" _
                  & ", Kikaku = '" & GetStrLenSql(szKikaku, 100) & "'" _
                  & ", Unit = '" & GetStrLenSql(szUnit, 20) & "'" _
                  & ", "
            ' Quantity, unit price and amount keep their blank state: a DBNull cell becomes SQL
            ' NULL, and anything else is written with its ToString form.
            If (dv1.Rows(iRowIndex).Cells("Num").Value Is System.DBNull.Value) Then
                szSql = szSql & "MitNum = NULL, "
            Else
                szSql = szSql & "MitNum = " & dv1.Rows(iRowIndex).Cells("Num").Value.ToString & ", "
            End If
            If (dv1.Rows(iRowIndex).Cells("Tanka").Value Is System.DBNull.Value) Then
                szSql = szSql & "MitTanka = NULL, "
            Else
                szSql = szSql & "MitTanka = " & dv1.Rows(iRowIndex).Cells("Tanka").Value.ToString & ", "
            End If
            If (dv1.Rows(iRowIndex).Cells("Kingaku").Value Is System.DBNull.Value) Then
                szSql = szSql & "MitKingaku = NULL, "
            Else
                szSql = szSql & "MitKingaku = " & dv1.Rows(iRowIndex).Cells("Kingaku").Value.ToString & ", "
            End If
            szSql = szSql & "Arari = " & dArari.ToString & ", "
            szSql = szSql & "Tekiyo = '" & GetStrLenSql(dv1.Rows(iRowIndex).Cells("Biko").Value.ToString, 100) & "', "
            ' Format is only quote-doubled and is not passed through GetStrLenSql, while Align is
            ' written as a bare number.
            szSql = szSql & "Format = '" & szFormat.Replace("'", "''") & "', Align = " & iAlign.ToString & ", "
            szSql = szSql & "RowCat = " & iRowCat.ToString & " WHERE ID = " & iID.ToString

            UpdateRecord(szSql, True)

        Catch ex As Exception
            MsgBox("UpdateRowAllRow()に失敗しました", MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers the whole grid in pairs: each pair shares one RowNo, counting from 1, and one
    ''' NoInLay, its position within the current layer. Ten counters, one per layer index from 0 to
    ''' 9, hold the next position. Example pairs: category 2 with LayNo 0 gets NoInLay 0 and moves
    ''' to layer 1. Then item "A" gets 0, a blank-named item gets 1 without advancing, and item "B"
    ''' also gets 1. A category 4 row then resets layer 1 and returns to layer 0.
    ''' </summary>
    Private Sub UpdateAllRowItemNo()
        Dim r As Integer
        Dim iLayNo As Integer
        Dim iNoInLay() As Integer

        r = 0
        Dim iNo As Integer = 1
        iLayNo = 0
        ' Indices 0 to 9 give one counter per layer; iLayNo selects which counter the current pair
        ' uses.
        ReDim iNoInLay(9)
        For r = 0 To 9
            iNoInLay(r) = 0
        Next

        iLayNo = 0
        With Me.dv1
            ' Rows come in pairs, an upper row at an even index and its lower row after it, so the
            ' loop visits only upper rows and writes to both.
            For r = 0 To .Rows.Count - 2 Step 2
                .Rows(r).Cells("RowNo").Value = iNo
                .Rows(r + 1).Cells("RowNo").Value = iNo
                iNo = iNo + 1
                Select Case .Rows(r).Cells("Category").Value
                    Case 2
                        '大項目:行列[項目], 中止項目
                        iLayNo = GetKingaku(.Rows(r).Cells("LayNo").Value)
                        If (iLayNo >= 10) Then
                            iLayNo = 0
                        End If
                        .Rows(r).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        .Rows(r + 1).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        iNoInLay(iLayNo) = iNoInLay(iLayNo) + 1
                        iLayNo = iLayNo + 1
                    ' Separators, notes and the last row carry no position, and they restart
                    ' counting in the current layer.
                    Case 3, 14, 15
                        'セパレータ、備考、末行　
                        .Rows(r).Cells("NoInLay").Value = 0
                        .Rows(r + 1).Cells("NoInLay").Value = 0
                        iNoInLay(iLayNo) = 0
                    Case 4
                        '階層終わり
                        .Rows(r).Cells("NoInLay").Value = 0
                        iNoInLay(iLayNo) = 0
                        iLayNo = iLayNo - 1
                    Case 1, 9, 16
                        '項目:見積項目,合計項目, 中止項目
                        .Rows(r).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        .Rows(r + 1).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        If (.Rows(r).Cells("Meisho").Value.ToString.Length > 0) Then
                            iNoInLay(iLayNo) = iNoInLay(iLayNo) + 1
                        End If
                    ' Any other category always takes a position and advances the counter, even
                    ' with an empty name.
                    Case Else
                        .Rows(r).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        .Rows(r + 1).Cells("NoInLay").Value = iNoInLay(iLayNo)
                        iNoInLay(iLayNo) = iNoInLay(iLayNo) + 1
                End Select
            Next r
        End With
        ' Commits the cell edits made above to the bound data source.
        BindingSource1.EndEdit()

    End Sub
    ''' <summary>
    ''' Gives a newly added row the layer numbers of the pair above it. At the top of the grid it
    ''' uses the pair below instead. Example: row 0 copies from row 2. If the grid has only two
    ''' rows, nothing is copied and the layer cells stay as they are.
    ''' </summary>
    Private Sub CopyUpRowDataForAddRow(ByVal iRowIndex As Integer)
        Dim iRowUp As Integer = Int(iRowIndex / 2) * 2
        Dim iUpRowIndex As Integer
        iUpRowIndex = iRowIndex - 2
        If (iUpRowIndex < 0) Then
            iUpRowIndex = iRowIndex + 2
            If (iUpRowIndex >= dv1.Rows.Count) Then
                Exit Sub
            End If
        End If

        With Me.dv1
            .Rows(iRowIndex).Cells("LayNo1").Value = .Rows(iUpRowIndex).Cells("LayNo1").Value
            .Rows(iRowIndex).Cells("LayNo2").Value = .Rows(iUpRowIndex).Cells("LayNo2").Value
            .Rows(iRowIndex).Cells("LayNo3").Value = .Rows(iUpRowIndex).Cells("LayNo3").Value
            .Rows(iRowIndex).Cells("LayNo4").Value = .Rows(iUpRowIndex).Cells("LayNo4").Value
            .Rows(iRowIndex).Cells("LayNo5").Value = .Rows(iUpRowIndex).Cells("LayNo5").Value
            .Rows(iRowIndex).Cells("LayNo6").Value = .Rows(iUpRowIndex).Cells("LayNo6").Value
            .Rows(iRowIndex).Cells("LayNo").Value = .Rows(iUpRowIndex).Cells("LayNo").Value
        End With
    End Sub
    ''' <summary>
    ''' Widens the selection so that every selected row also has its partner in the pair selected.
    ''' Int(index / 2) * 2 rounds down to the upper row, so index 5 gives 4, and rows 4 and 5 are
    ''' selected. With no selection, the current row's pair is used, so a current row must exist.
    ''' </summary>
    Private Sub SetSelectedRow()
        Dim iRowUp As Integer = 0
        Dim r As DataGridViewRow
        If dv1.SelectedRows.Count = 0 Then
            iRowUp = Int(dv1.CurrentRow.Index / 2) * 2
            dv1.Rows(iRowUp).Selected = True
            dv1.Rows(iRowUp + 1).Selected = True
            Exit Sub
        End If
        For Each r In dv1.SelectedRows
            iRowUp = Int(r.Index / 2) * 2
            dv1.Rows(iRowUp).Selected = True
            dv1.Rows(iRowUp + 1).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Removes a whole pair from the grid and deletes both of its records; iRowIndex must be the
    ''' upper row of the pair.
    ''' </summary>
    Private Sub DeleteRow(ByVal iRowIndex As Integer)
        Dim szTmpID As Integer
        Dim szTmpUnderID As Integer
        ' Both IDs are read before anything is removed, because the removals shift the rows that
        ' the indexes point to.
        szTmpID = Nz(CStr(dv1.Rows(iRowIndex).Cells("ID").Value))
        szTmpUnderID = Nz(CStr(dv1.Rows(iRowIndex + 1).Cells("ID").Value))
        ' After the first removal the lower row moves up to iRowIndex, so removing the same index
        ' twice takes out both rows of the pair.
        BindingSource1.RemoveAt(iRowIndex)
        BindingSource1.RemoveAt(iRowIndex)
        DelRecord(szTmpID)
        DelRecord(szTmpUnderID)
    End Sub
    ''' <summary>
    ''' Saves every pair in the grid to tblMeisaiTmp, one UpdateRow call per upper row.
    ''' </summary>
    Public Sub UpdateTblMeisaiTmp(ByVal iMitID As Integer)
        Dim iRowIndex As Integer
        For iRowIndex = 0 To dv1.Rows.Count - 2 Step 2
            Call UpdateRow(iMitID, iRowIndex)
        Next iRowIndex
    End Sub
    ''' <summary>
    ''' Writes one pair to its tblMeisaiTmp record: layer data, texts and the Mit values come from
    ''' the upper row, and the Gen values come from the lower row. Unlike UpdateRowAllRow, a blank
    ''' ID here becomes 0, and Align is written as quoted text.
    ''' </summary>
    Private Sub UpdateRow(ByVal iMitID As Integer, ByVal iRowIndex As Integer)
        Dim iID As Integer = IIf(dv1.Rows(iRowIndex).Cells("ID").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("ID").Value)
        Dim iLayNo1 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo1").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo1").Value)
        Dim iLayNo2 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo2").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo2").Value)
        Dim iLayNo3 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo3").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo3").Value)
        Dim iLayNo4 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo4").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo4").Value)
        Dim iLayNo5 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo5").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo5").Value)
        Dim iLayNo6 As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo6").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo6").Value)
        Dim iLayNo As Integer = IIf(dv1.Rows(iRowIndex).Cells("LayNo").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("LayNo").Value)
        Dim iNoInLay As Integer = IIf(dv1.Rows(iRowIndex).Cells("NoInLay").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("NoInLay").Value)
        Dim iCategory As Integer = IIf(dv1.Rows(iRowIndex).Cells("Category").Value Is System.DBNull.Value, 1, dv1.Rows(iRowIndex).Cells("Category").Value)
        Dim iRowNo As Integer = IIf(dv1.Rows(iRowIndex).Cells("RowNo").Value Is System.DBNull.Value, 0, dv1.Rows(iRowIndex).Cells("RowNo").Value)
        Dim szMeisho As String
        Dim szKikaku As String
        Dim szUnit As String

        Dim szNum As String = ""
        Dim szTanka As String = ""
        Dim szKingaku As String = ""
        Dim szUnderNum As String = ""
        Dim szUnderTanka As String = ""
        Dim szUnderKingaku As String = ""

        Dim szFormat As String
        Dim szAlign As String
        Dim iRowCat As Integer

        szMeisho = dv1.Rows(iRowIndex).Cells("Meisho").Value.ToString
        szKikaku = dv1.Rows(iRowIndex).Cells("Kikaku").Value.ToString
        szUnit = dv1.Rows(iRowIndex).Cells("Unit").Value.ToString
        szFormat = dv1.Rows(iRowIndex).Cells("Format").Value.ToString
        szAlign = dv1.Rows(iRowIndex).Cells("Align").Value.ToString

        ' GetDecimalString returns the SQL text of each amount; an empty result is written as NULL
        ' further down.
        szNum = GetDecimalString(dv1.Rows(iRowIndex).Cells("Num").Value)
        szTanka = GetDecimalString(dv1.Rows(iRowIndex).Cells("Tanka").Value)
        szKingaku = GetDecimalString(dv1.Rows(iRowIndex).Cells("Kingaku").Value)
        ' The lower row at iRowIndex + 1 supplies the Gen quantity, price and amount, so the grid
        ' must hold the full pair.
        szUnderNum = GetDecimalString(dv1.Rows(iRowIndex + 1).Cells("Num").Value)
        szUnderTanka = GetDecimalString(dv1.Rows(iRowIndex + 1).Cells("Tanka").Value)
        szUnderKingaku = GetDecimalString(dv1.Rows(iRowIndex + 1).Cells("Kingaku").Value)

        iRowCat = IIf(dv1.Rows(iRowIndex).Cells("RowCat").Value Is System.DBNull.Value, 1, dv1.Rows(iRowIndex).Cells("RowCat").Value)

        Dim szSql As String
        szSql = "UPDATE tblMeisaiTmp SET LayNo1 = " & iLayNo1.ToString _
              & ", LayNo2 = " & iLayNo2.ToString _
              & ", LayNo3 = " & iLayNo3.ToString _
              & ", LayNo4 = " & iLayNo4.ToString _
              & ", LayNo5 = " & iLayNo5.ToString _
              & ", LayNo6 = " & iLayNo6.ToString _
              & ", LayNo = " & iLayNo.ToString _
              & ", NoInLay = " & iNoInLay.ToString _
              & ", Category = " & iCategory.ToString _
              & ", RowNo = " & iRowNo.ToString _
              & ", Meisho = '" & GetStrLenSql(szMeisho, 100) & "'" _
              & ", Kikaku = '" & GetStrLenSql(szKikaku, 100) & "'" _
              & ", Unit = '" & GetStrLenSql(szUnit, 20) & "'" _
              & ", "
        ' Format and Align are only quote-doubled here, with no length limit.
        szSql = szSql _
              & "Format = '" & szFormat.Replace("'", "''") & "', " _
              & "Align = '" & szAlign.Replace("'", "''") & "', "

        If szNum.Length > 0 Then
            szSql = szSql & "MitNum = " & szNum & ", "
        Else
            szSql = szSql & "MitNum = NULL, "
        End If
        If szTanka.Length > 0 Then
            szSql = szSql & "MitTanka = " & szTanka & ", "
        Else
            szSql = szSql & "MitTanka = NULL, "
        End If
        If szKingaku.Length > 0 Then
            szSql = szSql & "MitKingaku = " & szKingaku & ", "
        Else
            szSql = szSql & "MitKingaku = NULL, "
        End If
        If szUnderNum.Length > 0 Then
            szSql = szSql & "GenNum = " & szUnderNum & ", "
        Else
            szSql = szSql & "GenNum = NULL, "
        End If
        If szUnderTanka.Length > 0 Then
            szSql = szSql & "GenTanka = " & szUnderTanka & ", "
        Else
            szSql = szSql & "GenTanka = NULL, "
        End If
        If szUnderKingaku.Length > 0 Then
            szSql = szSql & "GenKingaku = " & szUnderKingaku & ", "
        Else
            szSql = szSql & "GenKingaku = NULL, "
        End If

        Dim szTekiyo As String
        ' This Try covers the note cell and the database write. Any failure in either is dropped
        ' without a message, and that row's record keeps its old values.
        Try
            '摘要
            szTekiyo = dv1.Rows(iRowIndex).Cells("Biko").Value.ToString
            szSql = szSql & "Tekiyo = '" & GetStrLenSql(szTekiyo, 100) & "', "
            szSql = szSql & "RowCat = " & iRowCat.ToString _
                  & " WHERE ID = " & iID.ToString

            UpdateRecord(szSql, True)
        Catch ex As Exception
            '摘要がセットされていないTextboxに対するエラー.
        End Try
    End Sub
    ''' <summary>
    ''' Runs the full save in a fixed order. First it renumbers the layers in the grid, then it
    ''' writes the grid to tblMeisaiTmp and runs the margin and font-default updates. After that it
    ''' clears tblMitMeisai for the estimate and copies the temp table into it. Finally it saves the
    ''' cover data and the font data. The renumbering and the temp-table write must come before the
    ''' copy, because the copy reads what those steps leave.
    ''' </summary>
    Private Sub UpdateMitumoriData(ByVal bUpdateUpdateDate As Boolean)

        ' LayNo1 to LayNo6 are recomputed in the grid first, so the UpdateRow calls below store
        ' the current outline numbers.
        ResetLayNo16()

        '変更されたデータをtblMeisaiTmpに反映する
        UpdateTblMeisaiTmp(igMitID)

        UpdateArariSameFormat(igMitID)

        'フォント外デフォルト情報のセット
        Call UpdateFontSetting(igMitID)

        'tblMitMeisaiのクリア
        DeleteMitMeisai(igMitID)

        'tblMeisaiTmpからtblMitMeisaiへのコピー
        CopyMitMeisaiData(igMitID)

        ' If the cover form already exists, only its data is saved. Otherwise a new one is created
        ' and filled from this form and estimate, its data is saved, and then the ExHyo record is
        ' updated from the temporary data.
        If frmgMitHyo.Created Then
            frmgMitHyo.SaveHyosiData(bUpdateUpdateDate)
        Else
            frmgMitHyo = New frmMitHyosi
            ''現在の情報を見積表紙にセットする
            frmgMitHyo.ResetAll(Me, igMitID)
            'tblMitHyoに更新日を更新する
            '新規の場合：は、ExMitHyoをtblTmp2ExHyoから更新
            frmgMitHyo.SaveHyosiData(bUpdateUpdateDate)
            UpdateRecordExHyoFromTmp(igMitID, True)
        End If

        'フォントデータの更新
        Call UpdateFontSqlDataFromIniFile(igMitID)
    End Sub
    ''' <summary>
    ''' Assigns the six-level outline numbers of every upper row. Depth starts at 1. A category 2
    ''' row is numbered at the current depth and opens a deeper level for the rows after it. A
    ''' category 4 row is numbered at the inner depth and then closes that level. Example with
    ''' categories 2,1,1,4,1: LayNo1-2 are 1.0, 1.1, 1.2, 1.3, then 2.0.
    ''' </summary>
    Public Sub ResetLayNo16()
        Dim r As Integer
        Dim szLayNo As String = ""
        Dim iLayDepth As Integer = 0
        ' Counters for indices 0 to 6; only 1 to 6 are written to cells, and index 0 is counted
        ' only while the depth is 0.
        Dim iLayNo(6) As Integer

        Dim i As Integer

        i = 0
        r = 0

        For i = 1 To 6
            iLayNo(i) = 0
        Next

        iLayDepth = 1
        With dv1
            For r = 0 To .Rows.Count - 2 Step 2
                ' Each row is numbered before its own category changes the depth, so a heading
                ' belongs to the outer level.
                Call 指定階層の番号を更新(iLayDepth, iLayNo, r)
                Select Case .Rows(r).Cells("Category").Value
                    Case 2
                        iLayDepth = iLayDepth + 1
                    Case 4
                        iLayDepth = iLayDepth - 1
                        ' Extra closing rows stop at depth 0; after that, rows are written with
                        ' all six layer numbers set to 0.
                        If (iLayDepth) < 0 Then iLayDepth = 0
                    Case Else
                End Select
            Next r
        End With
    End Sub
    ''' <summary>
    ''' Advances the counter at the given depth, resets every deeper counter, and stores counters 1
    ''' to 6 in the row. The counters array is shared by reference across the whole ResetLayNo16
    ''' pass.
    ''' </summary>
    Private Sub 指定階層の番号を更新(ByVal iLayDepth As Integer, ByRef iLayNo() As Integer, ByVal iRow As Integer)

        ' The depth is clamped to the range 0 to 6 so it always indexes the counter array. Because
        ' it is ByVal, the clamp does not change the caller's depth.
        If (iLayDepth < 0) Then
            iLayDepth = 0
        ElseIf (iLayDepth > 6) Then
            iLayDepth = 6
        End If

        iLayNo(iLayDepth) = iLayNo(iLayDepth) + 1
        Dim iw As Integer

        ' Clearing the deeper counters makes numbering restart at 1 inside each new heading. With
        ' depth 0, all six are cleared.
        For iw = iLayDepth + 1 To 6
            iLayNo(iw) = 0
        Next

        '指定階層の番号を更新
        With Me.dv1
            .Rows(iRow).Cells("LayNo1").Value = iLayNo(1)
            .Rows(iRow).Cells("LayNo2").Value = iLayNo(2)
            .Rows(iRow).Cells("LayNo3").Value = iLayNo(3)
            .Rows(iRow).Cells("LayNo4").Value = iLayNo(4)
            .Rows(iRow).Cells("LayNo5").Value = iLayNo(5)
            .Rows(iRow).Cells("LayNo6").Value = iLayNo(6)
        End With
    End Sub

    ''' <summary>
    ''' Returns the miscellaneous-cost amount for a subtotal. The format's settings are read through
    ''' GetMitMeisaiEnv, then the subtotal, the row setting and the global rounding setting
    ''' igHasuDecimal go to GetZappiKingaku.
    ''' </summary>
    Private Function GetZappiTopLayer(ByVal szFormat As String, ByVal dShoukei As Decimal) As Decimal
        Dim bHasZappi As Boolean = False
        Dim iNebikiStart As Integer = 0
        Dim iNebikiJyouken As Integer = 0
        Dim iZappiStart As Integer = 0
        Dim iZappiJyouken As Integer = 0
        Dim iNebikiRow As Integer = 0

        GetMitMeisaiEnv(szFormat, bHasZappi, iNebikiStart, iNebikiJyouken, iZappiStart, iZappiJyouken, iNebikiRow)
        GetZappiTopLayer = GetZappiKingaku(dShoukei, iNebikiRow, igHasuDecimal)
    End Function
    ''' <summary>
    ''' Returns the top-layer discount line's amount. When the condition read for the format is 9,
    ''' the line's existing amount is returned and nothing is stored. Otherwise the discount is
    ''' computed from the estimate total, made negative, and saved to the line's record before it is
    ''' returned.
    ''' </summary>
    Private Function GetNebikiKingakuTopLayer(ByVal iMeisaiID As Integer, _
                                              ByVal szFormat As String, _
                                              ByVal dMitKingaku As Decimal, _
                                              ByVal dMitGoukei As Decimal) As Decimal
        Dim bHasZappi As Boolean = False
        Dim iNebikiStart As Integer = 0
        Dim iNebikiJyouken As Integer = 0
        Dim iZappiStart As Integer = 0
        Dim iZappiJyouken As Integer = 0
        Dim iNebikiRow As Integer = 0

        Dim dNebiki As Decimal

        GetMitMeisaiEnv(szFormat, bHasZappi, iNebikiStart, iNebikiJyouken, iZappiStart, iZappiJyouken, iNebikiRow)
        If (iZappiJyouken = 9) Then
            dNebiki = dMitKingaku
        Else
            ' The negated result is both stored and returned, so the discount line subtracts from
            ' the total.
            dNebiki = -GetNebikiKingaku(dMitGoukei, iZappiJyouken)
            UpdateNebikiKingaku(iMeisaiID, dNebiki)
        End If

        GetNebikiKingakuTopLayer = dNebiki
    End Function
    ''' <summary>
    ''' Stores a discount amount on one t_MitMeisai record by ID and sets its Arari and ArariRitu to
    ''' 0. Failures are reported with a message box and are not passed to the caller.
    ''' </summary>
    Private Sub UpdateNebikiKingaku(ByVal iMeisaiID As Integer, ByVal dNebiki As Decimal)
        Dim szSql As String = ""
        Dim dKingaku As Decimal = 0
        Dim dArariRitu As Decimal = 0
        Try
            szSql = "UPDATE t_MitMeisai SET " _
                  & " MitKingaku = @MitKingaku" _
                  & ", " _
                  & " Arari = @Arari" _
                  & ", " _
                  & " ArariRitu = @ArariRitu" _
                  & " "
            szSql = szSql & " WHERE ID = @ID"
            Dim cmd As SqlCommand
            Dim cn As SqlConnection
            ' The connection string depends on bgServer. The Using block disposes the connection
            ' even when ExecuteNonQuery throws.
            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            Using cn
                cmd = New SqlCommand(szSql, cn)
                ' Unlike the SQL text built elsewhere in this class, these values are sent as
                ' command parameters.
                cmd.Parameters.AddWithValue("@MitKingaku", dNebiki)
                cmd.Parameters.AddWithValue("@Arari", dKingaku)
                cmd.Parameters.AddWithValue("@ArariRitu", dArariRitu)
                cmd.Parameters.AddWithValue("@ID", iMeisaiID)
                cn.Open()
                cmd.ExecuteNonQuery()
                cn.Close()
            End Using

        Catch ex As Exception
            MsgBox("UpdateNebikiKingaku()に失敗しました", MsgBoxStyle.Exclamation, Nothing)
        End Try
    End Sub
End Class
