' Recalculates and redisplays the amounts in the grid dv1. Each item takes a pair of rows, an even
' row and the odd row after it, and the Kingaku values of the two rows are totalled separately.
' When an edit ends, UpdateCellAfterProcess indents Meisho or Kikaku text by layer when
' bgSetShiftAuto is on, copies Num or Tanka from the even row into an empty odd row, and then
' calls 金額更新後処理. CalcSum walks the pairs by Category and recurses through CalcLayerSum for
' subtotal blocks. Along the way it rounds discount rows, computes Zappi rows and fills the tax
' rows. Each pair gets its Arari from CalcSetArariEx. The totals end up in shared fields such as
' cgGoukeiNoTax and cgTax, which 金額更新後処理 then passes on.
Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    '********************************************************************************
    '機能      :指定された行のフォントを設定する
    '
    '引数      :iRowUp:対象となる行番号
    '
    '返り値    :なし
    '
    '機能説明  :
    '
    '備考      :
    '作成日時  :2012/06/26
    '変更日時  :
    '********************************************************************************
    Sub SetDvFontBoldRow(ByVal iRowUp As Integer)
        ' Only rows whose Category is 2 get a bold Meisho cell. Every other row gets the grid
        ' font's own style, because FontStyle.Regular is zero and adding it with Or changes
        ' nothing.
        With dv1
            If CInt(GetKingaku(.Rows(iRowUp).Cells("Category").Value)) = 2 Then
                dv1.Rows(iRowUp).Cells("Meisho").Style.Font = New System.Drawing.Font(dv1.Font, dv1.Font.Style Or System.Drawing.FontStyle.Bold)
            Else
                dv1.Rows(iRowUp).Cells("Meisho").Style.Font = New System.Drawing.Font(dv1.Font, dv1.Font.Style Or System.Drawing.FontStyle.Regular)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Unit and Num get fixed widths. What is left after the row headers is shared out in 28ths,
    ''' and igMeishoKikaku decides how Meisho and Kikaku split their share.
    ''' </summary>
    Private Sub SetDvColWidth()
        Dim iGridWidth As Integer
        Dim iUnitWidth As Integer
        Dim iNumWidth As Integer
        Dim iMeishoWidth As Integer

        iGridWidth = dv1.Width
        iUnitWidth = 50
        iNumWidth = 80
        ' For example, a grid 1000 wide with 40-pixel row headers leaves 1000-50-80-40 = 830. In
        ' case 1, Meisho gets 830*12/28 ≈ 355.7, which becomes 356 when the Double is stored in
        ' the Integer width.
        iMeishoWidth = iGridWidth - iUnitWidth - iNumWidth - dv1.RowHeadersWidth

        With dv1
            ' Cases 1 and 3 set the same widths. Any other igMeishoKikaku value leaves the Meisho
            ' and Kikaku widths as they were, while the remaining columns are still resized.
            Select Case igMeishoKikaku
                Case 1
                    dv1.Columns("Meisho").Width = iMeishoWidth * 12 / 28
                    dv1.Columns("Kikaku").Width = iMeishoWidth * 1 / 28
                Case 2
                    dv1.Columns("Meisho").Width = iMeishoWidth * 6 / 28
                    dv1.Columns("Kikaku").Width = iMeishoWidth * 6 / 28
                Case 3
                    dv1.Columns("Meisho").Width = iMeishoWidth * 12 / 28
                    dv1.Columns("Kikaku").Width = iMeishoWidth * 1 / 28
            End Select
            dv1.Columns("Unit").Width = iUnitWidth
            dv1.Columns("Num").Width = iNumWidth
            dv1.Columns("Tanka").Width = iMeishoWidth * 3 / 28
            dv1.Columns("Kingaku").Width = iMeishoWidth * 3 / 28
            dv1.Columns("Arari").Width = iMeishoWidth * 3 / 28
            dv1.Columns("Biko").Width = iMeishoWidth * 7 / 28
        End With
    End Sub

    Private Sub dv1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellEndEdit
        ' Until bgmInitEnd is True, ending an edit does nothing, so no recalculation and no table
        ' writes happen.
        If bgmInitEnd = False Then
            Exit Sub
        End If

        ' The row's error text is cleared before recalculating, so a message left by earlier
        ' validation does not remain after a successful edit.
        dv1.Rows(e.RowIndex).ErrorText = String.Empty
        Call UpdateCellAfterProcess(e)
    End Sub

    ''' <summary>
    ''' Returns an empty string for empty input. Without auto-shift the text comes back exactly as
    ''' typed. Otherwise LTrim removes the leading spaces and the layer indent from
    ''' GetSpaceStringFromLayNo is put in front, so "  Pipe" becomes indent &amp; "Pipe". Text made
    ''' only of spaces comes back as "". szMeishoOrg must not be Nothing, because its Length is
    ''' read.
    ''' </summary>
    Function GetMeishoString(ByVal szMeishoOrg As String, ByVal iLayNo As Integer) As String
        If szMeishoOrg.Length = 0 Then
            Return ""
        End If
        If bgSetShiftAuto = False Then
            Return szMeishoOrg
        End If
        Dim result As String = LTrim(szMeishoOrg)
        If Len(result) > 0 Then
            Dim spaceString As String = GetSpaceStringFromLayNo(iLayNo)
            result = spaceString & result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Works like GetMeishoString but adds igKikakuShiftCount more spaces after the layer indent.
    ''' With a count of 2, Kikaku text ends up two columns further right than Meisho text on the
    ''' same layer.
    ''' </summary>
    Function GetKikakuString(ByVal szKikakuOrg As String, ByVal iLayNo As Integer) As String
        If szKikakuOrg.Length = 0 Then
            Return ""
        End If
        If bgSetShiftAuto = False Then
            Return szKikakuOrg
        End If

        Dim result As String = LTrim(szKikakuOrg)

        If Len(result) > 0 Then
            Dim spaceString As String = GetSpaceStringFromLayNo(iLayNo) & Space(igKikakuShiftCount)
            result = spaceString & result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Post-processes one finished cell edit according to its column. The Meisho and Kikaku columns
    ''' only reformat text. Num and Tanka first recalculate the edited row and then rebuild all
    ''' totals. Kingaku rebuilds the totals directly. Any other column does nothing.
    ''' </summary>
    Private Sub UpdateCellAfterProcess(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim Row As Integer
        Dim Cate As Integer
        Dim LayNo As Integer
        Dim sMeisho As String
        Dim spaceString As String
        Dim MitID As Integer

        ' If the edited row has no ID, the method stops before any recalculation or table write.
        If TypeOf dv1.Rows(e.RowIndex).Cells("ID").Value Is DBNull Then         '2012/06/25　黒の６行目見積書の数量を入力するとオレンジのc「新」の積算巻にID=0のレコードが記録されました。
            Exit Sub
        Else
            ' Maps the edited row to the even row of its pair, for example 7 → Int(3.5)*2 = 6.
            ' LayNo is always read from that even row.
            Row = Int(e.RowIndex / 2) * 2   'Mitを対象にする
            MitID = CInt(dv1.Rows(Row).Cells("ID").Value)
        End If

        sMeisho = ""
        Select Case e.ColumnIndex
            Case COLMEISHO
                If TypeOf dv1.Rows(e.RowIndex).Cells("Meisho").Value Is DBNull Then
                    sMeisho = ""
                Else
                    sMeisho = CStr(dv1.Rows(e.RowIndex).Cells("Meisho").Value)
                End If
                ' When igMeishoKikaku is 1, the odd row's Meisho cell holds what belongs in the
                ' even row's Kikaku cell, so it is indented with the Kikaku rule rather than the
                ' Meisho rule.
                If (e.RowIndex Mod 2) = 1 And igMeishoKikaku = 1 Then
                    If bgSetShiftAuto = True Then
                        If Len(LTrim(sMeisho)) > 0 Then
                            LayNo = CInt(dv1.Rows(Row).Cells("LayNo").Value)
                            dv1.Rows(e.RowIndex).Cells("Meisho").Value = GetKikakuString(sMeisho, LayNo)
                        End If
                    End If
                    ' This copy runs whether or not auto-shift is on, so the even row's Kikaku
                    ' always follows the odd row's Meisho value, even when that value is blank or
                    ' DBNull.
                    dv1.Rows(e.RowIndex - 1).Cells("Kikaku").Value = dv1.Rows(e.RowIndex).Cells("Meisho").Value
                Else
                    ' Even rows, and odd rows under any other igMeishoKikaku value, get only the
                    ' Meisho indent. Blank text is left untouched.
                    If bgSetShiftAuto = True Then
                        If Len(LTrim(sMeisho)) > 0 Then
                            LayNo = CInt(dv1.Rows(Row).Cells("LayNo").Value)
                            dv1.Rows(e.RowIndex).Cells("Meisho").Value = GetMeishoString(sMeisho, LayNo)
                        End If
                    End If
                End If
            ' Kikaku edits are reformatted only on even rows when igMeishoKikaku is 2 and
            ' bgKikakuTop is False. In every other case the value stays as typed.
            Case COLKIKAKU
                '行番号が偶数行で、規格が見出行の場合、見出行の規格の前に空白をつける
                If (e.RowIndex Mod 2) = 0 And igMeishoKikaku = 2 Then
                    If TypeOf dv1.Rows(e.RowIndex).Cells("Kikaku").Value Is DBNull Then
                        sMeisho = ""
                    Else
                        sMeisho = CStr(dv1.Rows(e.RowIndex).Cells("Kikaku").Value)
                    End If
                    If bgSetShiftAuto = True Then
                        If Len(LTrim(sMeisho)) > 0 Then
                            If bgKikakuTop = False Then
                                LayNo = CInt(dv1.Rows(Row).Cells("LayNo").Value)
                                spaceString = GetSpaceStringFromLayNo(LayNo) & Space(igKikakuShiftCount)
                                ' Same result as GetKikakuString, built inline: layer indent, then
                                ' igKikakuShiftCount spaces, then the text without its leading
                                ' spaces.
                                dv1.Rows(e.RowIndex).Cells("Kikaku").Value = spaceString & LTrim(sMeisho)
                            End If
                        End If
                    End If
                End If
            ' Relies on every even row having its odd partner, because the code reads the row at
            ' e.RowIndex + 1.
            Case COLNUM 'Num
                '数量変更時、
                '行番号が偶数のときのみ
                If (e.RowIndex Mod 2) = 0 Then
                    '原価行の値がNULLで、見積行の数量が入力されたとき
                    If TypeOf dv1.Rows(e.RowIndex + 1).Cells("Num").Value Is DBNull Then
                        ' The copy happens only while the odd row is still DBNull. For example,
                        ' typing 5 on the even row fills the odd row with 5, but a later change to
                        ' 8 leaves the odd row at 5.
                        If (TypeOf dv1.Rows(e.RowIndex).Cells("Num").Value Is DBNull) = False Then
                            '上の行の値を下の行にコピー
                            dv1.Rows(e.RowIndex + 1).Cells("Num").Value = dv1.Rows(e.RowIndex).Cells("Num").Value
                        End If
                    End If
                End If

                ' The edited row is updated before 金額更新後処理, so CalcSum totals the new amounts
                ' rather than the old ones.
                Call UpdateKingakuArari(e.RowIndex, True)
                Call 金額更新後処理()
            Case COLTANKA 'Tanka
                '単価変更時、
                '行番号が偶数のときのみ
                If (e.RowIndex Mod 2) = 0 Then
                    '原価行の値がNULLで、見積行の単価が入力されたとき
                    If TypeOf dv1.Rows(e.RowIndex + 1).Cells("Tanka").Value Is DBNull Then
                        If (TypeOf dv1.Rows(e.RowIndex).Cells("Tanka").Value Is DBNull) = False Then
                            '上の行の値を下の行にコピー
                            dv1.Rows(e.RowIndex + 1).Cells("Tanka").Value = dv1.Rows(e.RowIndex).Cells("Tanka").Value
                        End If
                    End If
                End If

                Call UpdateKingakuArari(e.RowIndex, True)
                Call 金額更新後処理()
            ' A direct Kingaku edit skips the per-row update and goes straight to rebuilding the
            ' totals.
            Case COLKINGAKU
                Call 金額更新後処理()
        End Select

    End Sub

    '********************************************************************************
    '機能      :TblMeisaiTmpを更新する
    '
    '返り値    :なし
    '
    '機能説明  :
    '
    '備考      :
    '
    '作成日時  :2012/05/23
    '変更日時  :
    '********************************************************************************
    Public Sub 金額更新後処理()
        ' Order matters. The edited data is written to TblMeisaiTmp, CalcSum sets the cg and dg
        ' totals, those totals go to the cover screen when it is created and always to t_tMitumori
        ' (全体合計更新Ex), which a cover opened later reads them from, and only then are all
        ' recalculated rows written.
        Call UpdateTblMeisaiTmp(igMitID)
        Call CalcSum()
        ' Created is False until the cover form's handle exists and again after it is disposed. In
        ' those cases only the stored totals are updated.
        If frmgMitHyo.Created Then
            Call frmgMitHyo.合計等表示更新()
        End If
        Call 全体合計更新Ex(igMitID, cgGoukeiNoTax, cgTax, cgGoukeiTax, cgGoukeiArari, dgGoukeiArariRitu, cgMenseki, cgTuboTanka)
        Call UpdateTblMeisaiTmpAllRow()
        ' Runs last, after every write above has finished.
        Call 変更あり(True)
    End Sub
    ''' <summary>
    ''' Walks the grid one pair at a time. GoukeiTmpMit and GoukeiTmpGen are grand running totals,
    ''' and the tax rows read them. GoukeiRowUriTmpMit and GoukeiRowUriTmpGen are section totals
    ''' that categories 3 and 15 consume and reset. GoukeiBugaKingaku and GoukeiBugaTanka collect
    ''' GetBugake results for the next category 16 row.
    ''' </summary>
    Private Sub CalcSum()
        Dim GoukeiTmpMit As Decimal
        Dim GoukeiRowUriTmpMit As Decimal
        Dim GoukeiTmpGen As Decimal
        Dim GoukeiRowUriTmpGen As Decimal

        Dim GoukeiGammen As Decimal '現場率考慮後の工事原価
        Dim GoukeiBugaKingaku As Decimal
        Dim GoukeiBugaTanka As Decimal

        Dim GoukeiRowUriBugakeTanka As Decimal
        Dim GoukeiRowUriBugakeKingaku As Decimal

        Dim Category As Integer
        Dim i As Integer
        Dim Row As Integer
        Dim MitID As Integer
        Dim Zappi As Decimal 'キザミ雑費
        Dim iNebikiKeta As Integer
        Dim RowUriARari As Decimal
        Dim cRomuKingaku, cRomuArari As Decimal

        i = 0
        Row = 0
        Category = 0
        GoukeiTmpMit = 0
        GoukeiTmpGen = 0
        GoukeiRowUriBugakeKingaku = 0
        GoukeiRowUriBugakeTanka = 0
        GoukeiRowUriTmpMit = 0
        GoukeiRowUriTmpGen = 0
        GoukeiGammen = 0
        RowUriARari = 0
        iNebikiKeta = 0   '値引き端数をリセットする
        GoukeiBugaKingaku = 0
        GoukeiBugaTanka = 0
        MitID = 0
        Zappi = 0
        With dv1
            ' Visits only even indexes. With 10 rows, i runs 0, 2, 4, 6, 8. With an odd row count,
            ' the last unpaired row is skipped.
            For i = 0 To .Rows.Count - 2 Step 2
                MitID = GetKingaku(.Rows(i).Cells(COLID).Value)
                Category = GetKingaku(.Rows(i).Cells(COLCATEGORY).Value)
                Select Case Category
                    Case 1   '明細行
                        ' For item rows, the even row's Kingaku goes into the Mit totals and the
                        ' odd row's Kingaku into the Gen totals.
                        GoukeiTmpMit = GetAddDecimal(GoukeiTmpMit, GetKingaku(.Rows(i).Cells(COLKINGAKU).Value))  '見積額
                        GoukeiTmpGen = GetAddDecimal(GoukeiTmpGen, GetKingaku(.Rows(i + 1).Cells(COLKINGAKU).Value))  '金額を足していく
                        GoukeiRowUriTmpMit = GetAddDecimal(GoukeiRowUriTmpMit, GetKingaku(.Rows(i).Cells(COLKINGAKU).Value))  '見積額（行計）
                        GoukeiRowUriTmpGen = GetAddDecimal(GoukeiRowUriTmpGen, GetKingaku(.Rows(i + 1).Cells(COLKINGAKU).Value))  '行計を足していく
                        '歩掛行計を取得する
                        Call GetBugake(MitID, GoukeiRowUriBugakeKingaku, GoukeiRowUriBugakeTanka)
                        ' GetBugake fills the two ByRef variables for this MitID, and their values
                        ' are then added to the running bugake sums.
                        GoukeiBugaKingaku = GetAddDecimal(GoukeiBugaKingaku, GoukeiRowUriBugakeKingaku)
                        GoukeiBugaTanka = GetAddDecimal(GoukeiBugaTanka, GoukeiRowUriBugakeTanka)
                        Call CalcSetArari(i)  '荒利等を計算する
                    ' i is passed by reference, so CalcLayerSum moves it to the row that closes
                    ' the block (category 4 or 13). Next then steps past that row, so the block's
                    ' rows are not counted twice here. Row keeps the subtotal row's index for the
                    ' steps that follow.
                    Case 2, 10, 11, 12                                         '小計行
                        Row = i '行番号を保存する
                        Call CalcLayerSum(i, GoukeiRowUriBugakeKingaku, GoukeiRowUriBugakeTanka) '小計見積額・原価を集計する
                        ' The two variables now hold the block's Kingaku sums. The subtotal row
                        ' gets them as Tanka and gets sum × Num as Kingaku.
                        Call DispOyaKingaku(Row, GoukeiRowUriBugakeKingaku, GoukeiRowUriBugakeTanka) '小計行に集計した歩掛値を設定する
                        Call CalcSetArari(Row) '小計行の歩掛金額から荒利等を計算する
                        ' The whole block adds to the grand and section totals only through the
                        ' subtotal pair's Kingaku values.
                        GoukeiTmpMit = GetAddDecimal(GoukeiTmpMit, CDec(.Rows(Row).Cells(COLKINGAKU).Value))       '見積額
                        GoukeiTmpGen = GetAddDecimal(GoukeiTmpGen, CDec(.Rows(Row + 1).Cells(COLKINGAKU).Value))   '原価
                        GoukeiRowUriTmpMit = GetAddDecimal(GoukeiRowUriTmpMit, CDec(.Rows(Row).Cells(COLKINGAKU).Value))       '見積額
                        GoukeiRowUriTmpGen = GetAddDecimal(GoukeiRowUriTmpGen, CDec(.Rows(Row + 1).Cells(COLKINGAKU).Value))   '原価
                        ' Resetting here means a later category 16 row sees only the bugake of
                        ' items after this subtotal.
                        GoukeiBugaKingaku = 0           '初期化
                        GoukeiBugaTanka = 0             '初期化
                    Case 3    '合計行(大項目）
                        ' Writes the section totals into the category 3 pair. The grand totals are
                        ' not reset.
                        .Rows(i).Cells(COLKINGAKU).Value = GoukeiRowUriTmpMit       '行単位を大項目単位へ
                        .Rows(i + 1).Cells(COLKINGAKU).Value = GoukeiRowUriTmpGen   '行単位を大項目単位へ
                        GoukeiRowUriTmpMit = 0      '行単位を0へ
                        GoukeiRowUriTmpGen = 0      '行単位を0へ
                        Call CalcSetArari(i)
                    Case 14
                        ' The rounding is applied to the grand total so far. See
                        ' GetNebikiKingakuRow for the arithmetic.
                        RowUriARari = GetNebikiKingakuRow(i, GoukeiTmpMit, iNebikiKeta)

                        ' A digit count of 9 means no rounding, so the amount already typed in the
                        ' row is kept and counted.
                        If iNebikiKeta = 9 Then
                            RowUriARari = GetKingaku(.Rows(i).Cells(COLKINGAKU).Value)        '値引き(端数処理無し）を大項目荒利とする
                        Else
                            .Rows(i).Cells(COLKINGAKU).Value = RowUriARari                     '端数処理後の値引き（見積金額）を金額への設定
                        End If
                        ' The odd row of a discount pair always carries 0, so a discount lowers
                        ' only the Mit totals.
                        .Rows(i + 1).Cells(COLKINGAKU).Value = 0
                        Call CalcSetArari(i)  '値引き行の荒利額を計算し設定する
                        GoukeiTmpMit = GetAddDecimal(GoukeiTmpMit, RowUriARari)
                        GoukeiRowUriTmpMit = GetAddDecimal(GoukeiRowUriTmpMit, RowUriARari)
                    ' The section totals are replaced by the Zappi amount, which is written to the
                    ' row and added to the grand totals. After that both section totals are zero.
                    Case 15  'キザミ雑費
                        GoukeiRowUriTmpMit = GetZappiRow(i)
                        GoukeiRowUriTmpGen = 0
                        .Rows(i).Cells(COLKINGAKU).Value = GoukeiRowUriTmpMit  'キザミ雑費額を設定
                        .Rows(i + 1).Cells(COLKINGAKU).Value = GoukeiRowUriTmpGen
                        Call CalcSetArari(i) '荒利等の再計算する
                        GoukeiTmpMit = GetAddDecimal(GoukeiTmpMit, GetKingaku(.Rows(i).Cells(COLKINGAKU).Value))  '金額を足していく
                        GoukeiTmpGen = GetAddDecimal(GoukeiTmpGen, GetKingaku(.Rows(i + 1).Cells(COLKINGAKU).Value))  '金額を足していく
                        GoukeiRowUriTmpMit = 0
                        GoukeiRowUriTmpGen = 0
                    Case 16  '労務行
                        ' When bgSuper is False, the collected bugake is discarded, so
                        ' RomuCalcSetArari is given zeros.
                        If bgSuper = True Then
                        Else
                            GoukeiBugaKingaku = 0
                            GoukeiBugaTanka = 0
                        End If
                        cRomuKingaku = 0
                        cRomuArari = 0
                        ' RomuCalcSetArari returns cRomuKingaku, which is added to the Mit totals,
                        ' and cRomuArari, which is added to the Gen totals.
                        Call RomuCalcSetArari(i, GoukeiBugaKingaku, GoukeiBugaTanka, cRomuKingaku, cRomuArari)
                        GoukeiTmpMit = GetAddDecimal(GoukeiTmpMit, cRomuKingaku)
                        GoukeiTmpGen = GetAddDecimal(GoukeiTmpGen, cRomuArari)
                        GoukeiRowUriTmpMit = GetAddDecimal(GoukeiRowUriTmpMit, cRomuKingaku)
                        GoukeiRowUriTmpGen = GetAddDecimal(GoukeiRowUriTmpGen, cRomuArari)
                        GoukeiBugaKingaku = 0
                        GoukeiBugaTanka = 0
                    ' Categories 13 and 4 close subtotal blocks. CalcLayerSum handles them, and i
                    ' has already stepped past them.
                    Case 13  '見出行（大項目）
                    Case 4   '合計行（大項目）
                    ' With tax-inclusive entry, the pair shows amounts without tax and cgGoukeiTax
                    ' is the typed total. Otherwise the typed total is the amount without tax and
                    ' cgGoukeiTax adds tax to it. If no category 5 row exists, the cg fields keep
                    ' their earlier values.
                    Case 5   '消費税
                        If igTaxKubun = TAXKUBUN_IN Then
                            .Rows(i).Cells(COLKINGAKU).Value = GetZeinukiKingaku(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                            .Rows(i + 1).Cells(COLKINGAKU).Value = GetZeinukiKingaku(GoukeiTmpGen, igTaxRate, igTaxDecimal)
                            cgGoukeiNoTax = GetZeinukiKingaku(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                            cgGoukeiTax = GoukeiTmpMit
                        Else
                            .Rows(i).Cells(COLKINGAKU).Value = GoukeiTmpMit
                            .Rows(i + 1).Cells(COLKINGAKU).Value = GoukeiTmpGen
                            cgGoukeiNoTax = GoukeiTmpMit
                            cgGoukeiTax = GetZeikomiKingaku(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                        End If
                        ' The grand Arari and its ratio come from the amounts just written to this
                        ' pair. cgTuboTanka is based on the amount without tax.
                        Call CalcSetArariEx(i, cgGoukeiArari, dgGoukeiArariRitu)
                        cgTuboTanka = GetTuboTanka(cgMenseki, cgGoukeiNoTax)

                    ' The tax row stores cgTax only for display and for the caller. It is not
                    ' added back into the running totals.
                    Case 6   '（税）消費税額
                        If igTaxKubun = TAXKUBUN_IN Then
                            cgTax = GetTaxIn(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                            .Rows(i).Cells(COLKINGAKU).Value = cgTax
                            .Rows(i + 1).Cells(COLKINGAKU).Value = 0
                        Else
                            cgTax = GetTaxOut(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                            .Rows(i).Cells(COLKINGAKU).Value = cgTax
                            .Rows(i + 1).Cells(COLKINGAKU).Value = 0
                        End If
                    ' Arari is recalculated only in the tax-inclusive branch. In the other branch
                    ' both rows are grossed up with tax.
                    Case 7   '（内明細）体）
                        If igTaxKubun = TAXKUBUN_IN Then
                            .Rows(i).Cells(COLKINGAKU).Value = GoukeiTmpMit
                            .Rows(i + 1).Cells(COLKINGAKU).Value = GoukeiTmpGen  '原価
                            Call CalcSetArari(i)
                        Else
                            .Rows(i).Cells(COLKINGAKU).Value = GetZeikomiKingaku(GoukeiTmpMit, igTaxRate, igTaxDecimal)
                            .Rows(i + 1).Cells(COLKINGAKU).Value = GetZeikomiKingaku(GoukeiTmpGen, igTaxRate, igTaxDecimal)  '原価
                        End If
                    Case 8

                    ' Any category not listed, including 0, shows a message box, and the loop
                    ' continues with the next pair.
                    Case Else
                        MsgBox("CalcSum() parameter error")
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' The rate is a whole percentage applied to GetMitShoukei of the pair just above. For example,
    ''' 5 and 200,000 give 10,000, which 端数処理後金額取得 then rounds with igHasuDecimal.
    ''' </summary>
    Private Function GetZappiRow(Row As Integer) As Decimal
        Dim Rate As Integer
        Dim Ritu As Double
        Dim Zappi As Decimal

        Rate = GetZappiRate(Row)
        Ritu = Rate / 100
        Zappi = Nz(GetMitShoukei(Row - 2)) * Ritu
        Zappi = 端数処理後金額取得(Zappi, igHasuDecimal)  'ModKingaku.vb
        Return Zappi
    End Function

    ''' <summary>
    ''' Returns the Zappi percentage encoded in the row's Format cell, or 0 when GetMitMeisaiEnv
    ''' cannot parse it.
    ''' </summary>
    Private Function GetZappiRate(ByVal Row As Integer) As Integer
        Dim bDbl As Boolean
        Dim ShoukeiHyouji, HeritsuZappi As Integer
        Dim Id As Integer
        Dim iKitsuki, iShouhi, iZei As Integer
        Dim szFormat As String
        Dim bRes As Boolean

        Id = CInt(dv1.Rows(Row).Cells(COLID).Value)
        ' ToString on a DBNull cell gives an empty string, which is then passed to the parser.
        szFormat = dv1.Rows(Row).Cells("Format").Value.ToString   '2012/07/05 書式の取得方法を変更
        ' The rate comes from the seventh out argument. The sixth is the slot that
        ' GetNebikiKingakuRow reads as its rounding digit count.
        bRes = GetMitMeisaiEnv(szFormat, bDbl, iKitsuki, iZei, ShoukeiHyouji, iShouhi, HeritsuZappi)   '2012/07/05 書式を元に書式をバラした値を設定する
        If bRes = False Then
            HeritsuZappi = 0
        End If
        Return HeritsuZappi
    End Function

    '2012/06/26　値引き端数の設定を無視した処理になっていました。 ***************************************
    Private Function GetNebikiKingakuRow(ByVal Row As Integer, ByVal cKingaku As Decimal, ByRef iNebiki As Integer) As Decimal

        ' Returns the negative remainder that makes cKingaku a whole multiple of 10^iNebiki. The
        ' digit count is returned through iNebiki, so callers can tell the no-rounding case apart.
        Dim Amari As Decimal
        Dim AmariY As Decimal
        Dim bDbl As Boolean
        Dim Keta, Id As Integer
        Dim iKitsuki, iShouhi, iZei, RowUpper As Integer
        Dim szFormat As Object
        Dim bRes As Boolean
        With dv1
            ' The Format value is read from the row that GetUpperRow returns, not from the
            ' discount row itself.
            RowUpper = GetUpperRow(Row)
            Id = CInt(.Rows(RowUpper).Cells(COLID).Value)
            szFormat = .Rows(RowUpper).Cells("Format").Value
            bRes = GetMitMeisaiEnv(CStr(szFormat), bDbl, iKitsuki, iZei, Keta, iNebiki, iShouhi)
            ' If the format cannot be parsed, rounding falls back to 3 digits, which means to the
            ' thousand.
            If bRes = False Then                                                      '書式が取得できない場合
                bDbl = False
                iKitsuki = 0
                iZei = 0
                Keta = 0
                iNebiki = 3
                iShouhi = 0
            End If
        End With
        ' A value of 9 returns 0, and both callers then keep the typed amount.
        If iNebiki = 9 Then
            GetNebikiKingakuRow = 0
            Exit Function
        End If
        AmariY = 10 ^ iNebiki
        ' For example, 123,456 with iNebiki 3 gives 456, so the row gets -456 and the total
        ' becomes 123,000. For -1,234 with iNebiki 2, Int floors to -13, giving Amari 66 and a
        ' total of -1,300.
        Amari = cKingaku - (Int(cKingaku / AmariY) * AmariY)
        GetNebikiKingakuRow = -Amari
    End Function
    '2012/06/26　値引き端数の設定を無視した処理になっていました。 ***************************************

    Private Sub DispOyaKingaku(ByVal RowOya As Integer, ByVal cMitTmp As Decimal, ByVal cGenTmp As Decimal)
        ' Writes the block sums as Tanka and Tanka × Num as Kingaku on both rows. For example, a
        ' sum of 1,200 with Num 2 gives Kingaku 2,400. An empty Num goes through GetKingaku.
        With dv1
            .Rows(RowOya).Cells(COLTANKA).Value = cMitTmp
            .Rows(RowOya + 1).Cells(COLTANKA).Value = cGenTmp
            .Rows(RowOya).Cells(COLKINGAKU).Value = cMitTmp * GetKingaku(.Rows(RowOya).Cells(COLNUM).Value)
            .Rows(RowOya + 1).Cells(COLKINGAKU).Value = cGenTmp * GetKingaku(.Rows(RowOya + 1).Cells(COLNUM).Value)
        End With
    End Sub

    ''' <summary>
    ''' Returns cVal unchanged, whatever iKeta is.
    ''' </summary>
    Function GetKingakuKetaDisp(ByVal cVal As Decimal, ByVal iKeta As Integer) As Decimal
        GetKingakuKetaDisp = cVal
    End Function

    ''' <summary>
    ''' Used where only the grid cells need Arari. The computed values are discarded.
    ''' </summary>
    Private Sub CalcSetArari(ByVal Row As Integer)
        Dim sngArari As Decimal
        Dim sngArariRitu As Double

        sngArari = 0
        sngArariRitu = 0
        Call CalcSetArariEx(Row, sngArari, sngArariRitu)
    End Sub

    ''' <summary>
    ''' Arari for the pair that starts at GetUpperRow(Row) is even Kingaku minus odd Kingaku. For
    ''' example, 10,000 and 7,500 give 2,500. The result goes into the even row's Arari cell, and
    ''' the ratio from GetArarirituDecimal goes into the odd row's Arari cell. Both values are also
    ''' returned by reference.
    ''' </summary>
    Private Sub CalcSetArariEx(ByVal Row As Integer, ByRef cArari As Decimal, ByRef dArariRitu As Double)
        Dim Id, iKeta As Integer
        Dim UpRow As Integer
        Dim cMit, cGen As Decimal
        Dim szFormat As Object
        Dim bRes As Boolean
        Dim bDbl As Boolean
        Dim iKitsuki, iShouhi, iTouki, iZei As Integer


        With dv1
            UpRow = GetUpperRow(Row)
            Id = CInt(.Rows(UpRow).Cells(COLID).Value)
            szFormat = .Rows(UpRow).Cells("Format").Value
            ' The parsed format values, or their zero defaults, do not enter the Arari or the
            ' ratio.
            bRes = GetMitMeisaiEnv(CStr(szFormat), bDbl, iKitsuki, iZei, iKeta, iTouki, iShouhi)
            If bRes = False Then                                                      '書式が取得できない場合
                bDbl = False
                iKitsuki = 0
                iZei = 0
                iKeta = 0
                iTouki = 0
                iShouhi = 0
            End If
            cMit = GetKingaku(.Rows(UpRow).Cells(COLKINGAKU).Value)
            cGen = GetKingaku(.Rows(UpRow + 1).Cells(COLKINGAKU).Value)
            cArari = GetSubDecimal(cMit, cGen)
            dArariRitu = CDbl(GetArarirituDecimal(cArari, cMit))
            .Rows(UpRow).Cells(COLARARI).Value = cArari
            .Rows(UpRow + 1).Cells(COLARARI).Value = dArariRitu
        End With
    End Sub

    ''' <summary>
    ''' Totals one subtotal block, starting at the pair after the subtotal row. cMitSum and cGenSum
    ''' are reset and returned as the block totals. cMitTmp and cGenTmp are section totals for
    ''' category 3. cMitSumTmp and cGenSumTmp collect bugake for category 16. Row is passed by
    ''' reference and comes back pointing at the closing row.
    ''' </summary>
    Private Sub CalcLayerSum(ByRef Row As Integer, ByRef cMitSum As Decimal, ByRef cGenSum As Decimal)
        Dim cat As Integer
        Dim cMitTmp, cGenTmp, cMitSumTmp, cGenSumTmp As Decimal
        Dim bugaMitKingaku, BugaGenkaKingaku As Decimal
        Dim LayNo, MitID, Hr As Integer
        Dim cKingaku, Arari, cRomuArari As Decimal
        Dim RowUpper As Integer

        bugaMitKingaku = 0
        BugaGenkaKingaku = 0
        LayNo = GetKingaku(dv1.Rows(Row).Cells(COLLAYNO).Value)   '小計行の階層を取得する
        MitID = 0
        cMitTmp = 0
        cGenTmp = 0
        cMitSumTmp = 0
        cGenSumTmp = 0
        With dv1
            Row = Row + 2
            cMitSum = 0
            cGenSum = 0
            ' If no category 4 or 13 row follows, the loop runs to the end of the grid and returns
            ' the sums without writing a closing row.
            Do While Row < .Rows.Count
                MitID = GetKingaku(.Rows(Row).Cells(COLID).Value)
                cat = GetKingaku(.Rows(Row).Cells(COLCATEGORY).Value)
                Select Case cat
                    Case 1
                        cMitSum = GetAddDecimal(cMitSum, GetKingaku(.Rows(Row).Cells(COLKINGAKU).Value))  '見積額
                        cGenSum = GetAddDecimal(cGenSum, GetKingaku(.Rows(Row + 1).Cells(COLKINGAKU).Value))
                        cMitTmp = GetAddDecimal(cMitTmp, GetKingaku(.Rows(Row).Cells(COLKINGAKU).Value))  '見積額
                        cGenTmp = GetAddDecimal(cGenTmp, GetKingaku(.Rows(Row + 1).Cells(COLKINGAKU).Value))
                        ' bugaMitKingaku is overwritten here and also by nested CalcLayerSum
                        ' calls, so it holds only the latest value.
                        Call GetBugake(MitID, bugaMitKingaku, BugaGenkaKingaku)
                        cMitSumTmp = GetAddDecimal(cMitSumTmp, bugaMitKingaku)
                        cGenSumTmp = GetAddDecimal(cGenSumTmp, BugaGenkaKingaku)
                    Case 14    '値引き行
                        ' Unlike CalcSum, discount rounding here works on the block total so far,
                        ' so the rounding applies per layer.
                        Arari = GetNebikiKingakuRow(Row, cMitSum, Hr)
                        If Hr = 9 Then
                            Arari = GetKingaku(.Rows(Row).Cells(COLKINGAKU).Value)
                        Else
                            .Rows(Row).Cells(COLKINGAKU).Value = Arari
                        End If
                        .Rows(Row + 1).Cells(COLKINGAKU).Value = 0
                        Call CalcSetArari(Row)  '値引き行の荒利額を計算し設定する
                        cMitSum = GetAddDecimal(cMitSum, Arari)
                        cMitTmp = GetAddDecimal(cMitTmp, Arari)
                    ' Recursion moves Row to the nested block's closing row, and the Row + 2 step
                    ' below continues after it. The nested block then counts as one item, through
                    ' its subtotal pair.
                    Case 2, 10, 11, 12 '小計行
                        RowUpper = Row '行番号を保存する
                        Call CalcLayerSum(Row, bugaMitKingaku, BugaGenkaKingaku) '下位階層の小計見積額・原価を集計する
                        Call DispOyaKingaku(RowUpper, bugaMitKingaku, BugaGenkaKingaku) '小計行に集計した歩掛値を設定する
                        Call CalcSetArari(RowUpper) '小計行の歩掛金額から荒利等を計算する
                        cMitSum = GetAddDecimal(cMitSum, GetKingaku(.Rows(RowUpper).Cells(COLKINGAKU).Value))
                        cGenSum = GetAddDecimal(cGenSum, GetKingaku(.Rows(RowUpper + 1).Cells(COLKINGAKU).Value))
                        cMitTmp = GetAddDecimal(cMitTmp, GetKingaku(.Rows(RowUpper).Cells(COLKINGAKU).Value))
                        cGenTmp = GetAddDecimal(cGenTmp, GetKingaku(.Rows(RowUpper + 1).Cells(COLKINGAKU).Value))
                        cMitSumTmp = 0
                        cGenSumTmp = 0
                    Case 3   '大項目計行
                        ' Writes the section totals and resets them. The block totals keep
                        ' accumulating.
                        .Rows(Row).Cells(COLKINGAKU).Value = cMitTmp                      '集計額に設定
                        .Rows(Row + 1).Cells(COLKINGAKU).Value = cGenTmp                  '集計額に設定
                        cMitTmp = 0
                        cGenTmp = 0
                    Case 15   'キザミ雑費
                        ' The Zappi amount replaces the section totals, and only that amount is
                        ' added to the block totals.
                        cMitTmp = GetZappiRow(Row)
                        cGenTmp = 0
                        .Rows(Row).Cells(COLKINGAKU).Value = cMitTmp
                        .Rows(Row + 1).Cells(COLKINGAKU).Value = cGenTmp
                        Call CalcSetArari(Row)  '荒利等の計算を行う
                        cMitSum = GetAddDecimal(cMitSum, CDec(Nz(CStr(.Rows(Row).Cells(COLKINGAKU).Value))))
                        cGenSum = GetAddDecimal(cGenSum, CDec(Nz(CStr(.Rows(Row + 1).Cells(COLKINGAKU).Value))))
                        cMitTmp = 0
                        cGenTmp = 0
                    Case 16  '労務雑費行
                        ' As in CalcSum, bugake collected for category 16 is discarded unless
                        ' bgSuper is True.
                        If bgSuper = True Then
                        Else
                            cMitSumTmp = 0
                            cGenSumTmp = 0
                        End If
                        cKingaku = 0
                        cRomuArari = 0
                        Call RomuCalcSetArari(Row, cMitSumTmp, cGenSumTmp, cKingaku, cRomuArari)
                        cMitSum = GetAddDecimal(cMitSum, cKingaku)
                        cGenSum = GetAddDecimal(cGenSum, cRomuArari)
                        cMitTmp = GetAddDecimal(cMitTmp, cKingaku)
                        cGenTmp = GetAddDecimal(cGenTmp, cRomuArari)
                        cMitSumTmp = 0
                        cGenSumTmp = 0
                    ' The closing row gets the block totals and its Arari, and the loop stops with
                    ' Row left on it.
                    Case 4, 13   '大項目計行、見出行
                        .Rows(Row).Cells(COLKINGAKU).Value = cMitSum
                        .Rows(Row + 1).Cells(COLKINGAKU).Value = cGenSum
                        Call CalcSetArari(Row)  '大項目計の荒利等を計算して表示する
                        Exit Do
                    ' Tax rows inside a block show a warning but do not stop the walk.
                    Case 5, 6, 7
                        MsgBox("階層構造が正しくありません", MsgBoxStyle.Exclamation)
                    ' Categories 8, 9 and 0 are passed over without a message.
                    Case 8, 9

                    Case 0

                    Case Else
                        MsgBox("CalcLayerSum() parameter error")
                End Select
                Row = Row + 2
            Loop

        End With
    End Sub

End Class
