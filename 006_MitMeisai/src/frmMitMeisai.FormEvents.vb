' Handles the events of a quote-detail editing form whose grid dv1 stores each detail item as a
' pair of rows: an even-indexed upper row and the row below it, which holds cost-side values such
' as Genka. Timer1_Tick polls shared flags to enable menu items, defer closing, finish setup after
' data binding and keep btnTanpyo on the lower row of the current item. Most other handlers return
' early until that tick sets bgmInitEnd. Double-clicks in the price list or stock phrase grid copy
' into the current item. The Move/Get/Set members let frmMeisaiTanpyo, which ResetAll hands this
' form, step through items and edit their cells.
Option Strict Off
Option Explicit On
Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    '見積明細変更フラグ
    '見積明細初期化終了フラグ
    '見積明細DB Bind終了フラグ
    '見積明細selected row
    '明細行挿入ﾌﾗｸﾞ
    '単評価ボタン下行
    '見積表紙部表示の最上行
    '閉じるフラグ
    '割り増しを持たないレイアウトデータテーブル
    '割り増しのみを持つサブデータテーブル
    '見積表紙部　

    Private Sub frmMitMeisai_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        '初期中はmyBaseformと見積部とのずれ量を計算しない
        If bgmInitEnd = False Then Exit Sub

        'myBaseformから見られた見積部formの位置を調整する
        '移動前の座標で見積部formとの差をとって、移動後に同じくす
        Dim iDy As Integer
        ' igLeft and igTop hold this form's position from the previous Move, so these differences
        ' are how far it just moved; for example, a form that moved from Left 100 to 130 gives iDx
        ' 30.
        Dim iDx As Integer
        iDx = Me.Left - igLeft
        iDy = Me.Top - igTop

        '見積部が画面に表示されている場合のみ
        If frmgMitHyo.Created = True Then
            Dim iFmx As Integer
            Dim iFmy As Integer
            iFmx = frmgMitHyo.Left + iDx
            ' The attached form is shifted by the same amount but clamped to the working area; its
            ' edges are measured from zero against the area's width and height.
            If iFmx < 0 Then
                '0よりは小さくならないようにする
                frmgMitHyo.Left = 0
            Else
                'ディスプレイより大きくならないように
                If iFmx + frmgMitHyo.Width < Screen.GetWorkingArea(Me).Width Then
                    frmgMitHyo.Left = iFmx
                Else
                    ' When the shifted form would reach past the right edge, it is pinned so its
                    ' right side touches the working area width instead of keeping the full
                    ' offset.
                    frmgMitHyo.Left = Screen.GetWorkingArea(Me).Width - frmgMitHyo.Width
                End If
            End If

            iFmy = frmgMitHyo.Top + iDy
            If iFmy < 0 Then
                '0よりは小さくならないようにする
                frmgMitHyo.Top = 0
            Else
                ' Vertical clamping works like the horizontal case: a negative top becomes 0, and
                ' a form that would reach the bottom is pinned to height minus its own height.
                If iFmy + frmgMitHyo.Height < Screen.GetWorkingArea(Me).Height Then
                    frmgMitHyo.Top = iFmy
                Else
                    frmgMitHyo.Top = Screen.GetWorkingArea(Me).Height - frmgMitHyo.Height
                End If
            End If
        End If
        ' The position is saved even when the attached form is not shown, so the next move's delta
        ' counts only from here.
        igLeft = Me.Left
        igTop = Me.Top

    End Sub

    ''' <summary>
    ''' Resize fires during setup, so layout waits for bgmInitEnd; Shown and the view menu items
    ''' also call ResizeProcess.
    ''' </summary>
    Private Sub frmMitMeisai_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        '初期中はＲｅｓｉｚｅが動くので 初期終了後にしてもらう
        If bgmInitEnd = False Then Exit Sub
        ResizeProcess()
    End Sub

    ''' <summary>
    ''' Visits only upper rows 0, 2, 4 and so on; with six rows the loop covers 0, 2 and 4, and with
    ''' no rows it does not run.
    ''' </summary>
    Private Sub SetDv1小数点以下桁数設定()
        Dim iMyRow As Integer
        With dv1
            For iMyRow = 0 To .Rows.Count - 2 Step 2
                SetDv1小数点以下桁数設定Row(iMyRow)
            Next iMyRow
        End With
    End Sub
    ''' <summary>
    ''' Takes the quantity and unit price digit counts from the upper row's Format string through
    ''' GetMitMeisaiEnv and applies them to both rows of the item.
    ''' </summary>
    Public Sub SetDv1小数点以下桁数設定Row(ByVal iRowUp As Integer)
        'dv1の明細行の小数点以下桁数を設定する
        Dim bgUnitPrice As Boolean = False
        Dim iNumKeta As Integer = 0
        Dim iTankaKeta As Integer = 0
        Dim igWattoPrintNum As Integer = 0
        Dim igWattoPrintTanka As Integer = 0
        Dim igWattoPrintKingaku As Integer = 0
        Dim szFormat As String

        With dv1
            iNumKeta = 0
            iTankaKeta = 0
            igWattoPrintNum = 0
            szFormat = .Rows(iRowUp).Cells("Format").Value.ToString
            'Format情報から数量・単価・和当印字を設定
            GetMitMeisaiEnv(szFormat, bgUnitPrice, iNumKeta, iTankaKeta, igWattoPrintNum, igWattoPrintTanka, igWattoPrintKingaku)
            .Rows(iRowUp).Cells("Num").Style.Format = GetFormatStringFromKeta(iNumKeta)
            .Rows(iRowUp + 1).Cells("Num").Style.Format = GetFormatStringFromKeta(iNumKeta)
            .Rows(iRowUp).Cells("Tanka").Style.Format = GetFormatStringFromKeta(iTankaKeta)
            .Rows(iRowUp + 1).Cells("Tanka").Style.Format = GetFormatStringFromKeta(iTankaKeta)
            ' Gross margin formats are fixed whatever the Format string says: no decimals on the
            ' upper row and two on the lower row.
            .Rows(iRowUp).Cells("Arari").Style.Format = GetFormatStringFromKeta(0)
            .Rows(iRowUp + 1).Cells("Arari").Style.Format = GetFormatStringFromKeta(2)
        End With
    End Sub
    ''' <summary>
    ''' Forces one quantity and unit price digit count onto every item, rewriting each item's stored
    ''' Format string as well as the displayed formats.
    ''' </summary>
    Public Sub SetDv1小数点以下桁数設定All(ByVal iNumKeta As Integer, ByVal iTankaKeta As Integer)
        Dim iMyRow As Integer
        With dv1
            For iMyRow = 0 To .Rows.Count - 2 Step 2
                SetDv1小数点以下桁数設定AllRow(iMyRow, iNumKeta, iTankaKeta)
            Next iMyRow
        End With
    End Sub
    ''' <summary>
    ''' The digit counts read from the current Format go into the Before variables and are not used
    ''' again. Only the flag and print settings read here are passed to SetMitMeisaiEnv, which
    ''' builds szFormat with the new counts.
    ''' </summary>
    Public Sub SetDv1小数点以下桁数設定AllRow(ByVal iRowUp As Integer, ByVal iNumKeta As Integer, ByVal iTankaKeta As Integer)
        'dv1の明細行の小数点以下桁数を設定する
        Dim bgUnitPrice As Boolean = False
        Dim iNumKetaBefore As Integer = 0
        Dim iTankaKetaBefore As Integer = 0
        Dim igWattoPrintNum As Integer = 0
        Dim igWattoPrintTanka As Integer = 0
        Dim igWattoPrintKingaku As Integer = 0
        Dim szFormat As String


        With dv1
            szFormat = .Rows(iRowUp).Cells("Format").Value.ToString
            GetMitMeisaiEnv(szFormat, bgUnitPrice, iNumKetaBefore, iTankaKetaBefore, igWattoPrintNum, igWattoPrintTanka, igWattoPrintKingaku)
            '数量・単価桁数を設定
            SetMitMeisaiEnv(bgUnitPrice, iNumKeta, iTankaKeta, igWattoPrintNum, igWattoPrintTanka, igWattoPrintKingaku, szFormat)
            ' The rebuilt format is stored back in the upper row, so later calls to
            ' SetDv1小数点以下桁数設定Row read the new digit counts; gross margin formats are left as they
            ' were.
            .Rows(iRowUp).Cells("Format").Value = szFormat

            .Rows(iRowUp).Cells("Num").Style.Format = GetFormatStringFromKeta(iNumKeta)
            .Rows(iRowUp + 1).Cells("Num").Style.Format = GetFormatStringFromKeta(iNumKeta)
            .Rows(iRowUp).Cells("Tanka").Style.Format = GetFormatStringFromKeta(iTankaKeta)
            .Rows(iRowUp + 1).Cells("Tanka").Style.Format = GetFormatStringFromKeta(iTankaKeta)
        End With
    End Sub


    ''' <summary>
    ''' Polls shared flags on every tick; the save menu item reflects both this form's change flag
    ''' and the grid's own bChgFlag.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '親formが変更フラグを持つようにし 子formの変更時にはそれを立てる事に
        If bgmChgFlag Or dv1.bChgFlag Then
            保存SToolStripMenuItem.Enabled = True
        Else
            保存SToolStripMenuItem.Enabled = False
        End If

        '吹き出しの表示状態表示
        If frmgMitHyo.Created = True Then
            表紙部ToolStripMenuItem.Checked = True
        Else
            表紙部ToolStripMenuItem.Checked = False
        End If

        ' Closing is carried out here. The timer is stopped and the flag cleared before Close, so
        ' a later tick cannot call Close again.
        If bgFormClosing = True Then
            Timer1.Enabled = False
            bgFormClosing = False
            Close()
            Exit Sub
        End If

        ' Both paste entries, in the main menu and the popup, are enabled only while copied rows
        ' are waiting.
        If GetCopyRowCount() = 0 Then
            貼り付けPToolStripMenuItem.Enabled = False
            ToolStripMenuItemPaste.Enabled = False
        Else
            貼り付けPToolStripMenuItem.Enabled = True
            ToolStripMenuItemPaste.Enabled = True
        End If

        '見積明細のCurrentCellが設定されていない場合にはOBJECT変数が設定されていなくて、
        'エラー処理に食われてしまうので　タイマー発動時のエラー処理を防ごうとして
        'ここでエラートラップもどきしておく
        Dim igCurRowUp As Integer
        igCurRowUp = 0
        ' All remaining steps need a current cell, so finishing the bind and placing the button
        ' wait until the grid has one.
        If dv1.CurrentCell Is Nothing Then
            Exit Sub
        End If

        Dim bgSetSelRow As Boolean
        bgSetSelRow = False
        ' After a row insert, items are renumbered and the saved row is reselected only when it is
        ' still in range. Alignment and bold fonts are then reapplied, and bgSetSelRow records
        ' that an insert was handled during this tick.
        If bgInsertRow Then
            If igSelRowIndex >= 0 Then
                UpdateAllRowItemNo()
                If bgSetItemNo Then
                    SetItemNo()
                End If
                If igSelRowIndex >= 0 And igSelRowIndex < dv1.Rows.Count Then
                    dv1.CurrentCell = dv1.Rows(igSelRowIndex).Cells(COLMEISHO)
                End If
            End If
            'dv1のデフォルト値を設定
            SetDvAlign()
            'dv1のFont設定
            SetDvFontBold()
            bgInsertRow = False
            bgSetSelRow = True
        End If


        'DB Bind終了
        If bgBindEnd = False Then
            'かならずbgBindEnd=Falseになっているはず

            'Editの見積明細初期の場合に表示する方を選択
            If bgSetSelRow And igTopRowIndexShow < dv1.RowCount Then
                ' Scrolls to the saved top row only when an insert was handled in the same tick
                ' and that row exists.
                dv1.FirstDisplayedScrollingRowIndex = igTopRowIndexShow
            End If
            Dim iMyInitRowUp As Integer
            ' Row 1 is the lower row of the first item, which is where the button starts.
            iMyInitRowUp = 1
            SetBtnTanpyoPos(iMyInitRowUp)

            Cursor = Cursors.Default
            ' Setting bgBindEnd makes this block run only once. bgmInitEnd is also set here, which
            ' lets every handler gated on it start working.
            bgBindEnd = True
            '終了フラグをtimer内で置かないとbind前に値変更でエラーが発生
            bgmInitEnd = True

            ' Moving to row 1 and then back to row 0 forces a current-cell change even when row 0
            ' was already current. This needs at least two rows.
            If igSelRowIndex = 0 Then
                '強制的に再選択発動させる
                dv1.CurrentCell = dv1.Rows(1).Cells(COLMEISHO)
                dv1.CurrentCell = dv1.Rows(0).Cells(COLMEISHO)
            End If
        End If

        '単評ボタン位置の面倒を見る
        If dv1.Rows.Count >= 2 Then
            Dim iMyTimeRowUp As Integer
            ' Maps any row to the lower row of its item: current row 4 gives Int(2)*2+1 = 5, and
            ' row 5 gives Int(2.5)*2+1 = 5.
            iMyTimeRowUp = Int(dv1.CurrentCell.RowIndex / 2) * 2 + 1
            SetBtnTanpyoPos(iMyTimeRowUp)
        End If

    End Sub

    Private Sub dv1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dv1.ColumnWidthChanged
        ' Column width changes move the unit cell, so the button is placed again on the row it
        ' last occupied; 0 means it has not been placed yet.
        If igRowDownBtnTanpyo > 0 Then
            SetBtnTanpyoPos(igRowDownBtnTanpyo)
        End If
    End Sub


    Private Sub ToolStripMenuItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCopy.Click
        CopyRowProcess()
    End Sub


    ''' <summary>
    ''' A tree node's Tag holds a detail ID, which is mapped to that item's upper row and then
    ''' scrolled to and selected.
    ''' </summary>
    Private Sub tv1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv1.AfterSelect
        If bgmInitEnd = False Then Exit Sub
        Dim iMeisaiID As Integer
        iMeisaiID = tv1.SelectedNode.Tag
        igSelRowIndex = GetRowIndexFromMeisaiID(iMeisaiID)
        If igSelRowIndex >= 0 And igSelRowIndex < dv1.Rows.Count Then
            dv1.FirstDisplayedScrollingRowIndex = igSelRowIndex
            dv1.CurrentCell = dv1.Rows(igSelRowIndex).Cells(COLMEISHO)
        End If
    End Sub

    ''' <summary>
    ''' Compares only upper rows' ID cells. It returns 0 when nothing matches, so an unknown ID
    ''' selects the first item just as a match at row 0 would.
    ''' </summary>
    Private Function GetRowIndexFromMeisaiID(ByVal iMeisaiID As Integer) As Integer
        Dim iMyRow As Integer
        iMyRow = 0
        With dv1
            For iMyRow = 0 To .Rows.Count - 2 Step 2
                If iMeisaiID = .Rows(iMyRow).Cells("ID").Value Then
                    Return iMyRow
                End If
            Next iMyRow
        End With
        Return 0
    End Function

    ''' <summary>
    ''' The chosen classification ID comes from the same row position in dtgmLay. The
    ''' sub-classification ID is reset to 0 before its combo is refilled and the price list is shown
    ''' again.
    ''' </summary>
    Private Sub cmbBunrui_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBunrui.SelectedIndexChanged
        '単価(摘要)リスト：分類選択
        If bgmInitEnd = False Then Exit Sub
        '分類ID更新
        igID(1) = dtgmLay.Rows(cmbBunrui.SelectedIndex)("ID")
        igID(2) = 0    '選択を外す
        SetCmbBunruiSub(cmbBunruiSub, dtgmLaySub)
        DispTanka()
    End Sub

    Private Sub cmbTanka_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTanka.SelectedIndexChanged
        If bgmInitEnd = False Then Exit Sub
        DispTanka()
    End Sub
    Private Sub dvTanka_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvTanka.CellContentClick

    End Sub
    ''' <summary>
    ''' Copies the double-clicked price list row into the item containing dv1's current row; for
    ''' example, current row 7 gives upper row 6.
    ''' </summary>
    Private Sub dvTanka_CellContentDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvTanka.CellContentDoubleClick
        Dim iLayNo As Integer
        Dim iMyNoInLay As Integer
        Dim szMeisho As String
        Dim szKikaku As String
        Dim iMyID As Integer
        Dim dMyRomuTanka As Decimal
        Dim dMyRomuGenka As Decimal
        Dim iMyRowUp As Integer
        iMyRowUp = Int(dv1.CurrentRow.Index / 2) * 2
        Dim intNew As Integer
        intNew = dvTanka.CurrentRow.Index
        If iMyRowUp < 0 Or iMyRowUp >= dv1.Rows.Count Then Exit Sub
        If intNew < 0 Or intNew >= dvTanka.Rows.Count Then Exit Sub
        ' Only items whose Category is 1 accept the copy; any other kind shows a message and
        ' nothing changes.
        Select Case dv1.Rows(iMyRowUp).Cells("Category").Value
            Case 1
            Case Else
                MsgBox("通常の明細行以外にはコピーできません", MsgBoxStyle.Information, "単価明細コピー")
                Exit Sub
        End Select

        iLayNo = dv1.Rows(iMyRowUp).Cells("LayNo").Value
        iMyNoInLay = dv1.Rows(iMyRowUp).Cells("NoInLay").Value


        Dim szItemNumber As String
        szItemNumber = ""
        ' When numbering is on, the item number is built from igRowNoFmt and the item's position
        ' within its layer.
        If bgSetItemNo Then
            szItemNumber = GetItemNumberFromFormat(igRowNoFmt, iMyNoInLay)
        End If

        Dim szItemNumberSpace As String
        Dim szItemKikakuNumber As String
        szItemNumberSpace = ""
        szItemKikakuNumber = ""
        If bgSetShiftAuto Then
            szItemNumberSpace = GetSpaceStringFromLayNo(iLayNo)
            ' When igMeishoKikaku is 2 and bgKikakuTop is set, the spec text gets no prefix.
            ' Otherwise it gets the layer indent plus igKikakuShiftCount spaces; for example, a
            ' two-space indent with a count of 3 gives five leading spaces.
            If igMeishoKikaku = 2 And bgKikakuTop Then
                szItemKikakuNumber = "" '項目のない時は連番なし
            Else
                szItemKikakuNumber = szItemNumberSpace & Space(igKikakuShiftCount)
            End If
        End If


        ' With numbering and auto shift both off, the name is just the price list Name.
        szMeisho = szItemNumberSpace & szItemNumber & dvTanka.Rows(intNew).Cells("Name").Value
        szKikaku = szItemKikakuNumber & dvTanka.Rows(intNew).Cells("Kikaku").Value

        dv1.Rows(iMyRowUp).Cells("Meisho").Value = szMeisho
        ' In mode 1 the spec text is also shown in the lower row's name cell; modes 2 and 3 set
        ' only Kikaku, and other values leave Kikaku untouched.
        Select Case igMeishoKikaku
            Case 1
                dv1.Rows(iMyRowUp + 1).Cells("Meisho").Value = szKikaku
                dv1.Rows(iMyRowUp).Cells("Kikaku").Value = szKikaku
            Case 2
                dv1.Rows(iMyRowUp).Cells("Kikaku").Value = szKikaku
            Case 3
                dv1.Rows(iMyRowUp).Cells("Kikaku").Value = szKikaku
        End Select
        dv1.Rows(iMyRowUp).Cells("Unit").Value = dvTanka.Rows(intNew).Cells("Unit").Value
        dv1.Rows(iMyRowUp).Cells("Tanka").Value = dvTanka.Rows(intNew).Cells("Tanka").Value
        ' The price list's cost value goes into the lower row's unit price cell, matching the
        ' upper row for the quote and the lower row for cost.
        dv1.Rows(iMyRowUp + 1).Cells("Tanka").Value = dvTanka.Rows(intNew).Cells("Genka").Value

        iMyID = dv1.Rows(iMyRowUp).Cells("ID").Value
        dMyRomuTanka = dvTanka.Rows(intNew).Cells("RomuTanka").Value
        dMyRomuGenka = dvTanka.Rows(intNew).Cells("RomuGenka").Value

        ' Labour rates are updated by the item's ID, not by its grid row.
        UpdateRomuMitBugake(iMyID, dMyRomuTanka)
        UpdateRomuGenBugake(iMyID, dMyRomuGenka)

        ' Both quantities are set to 1 before UpdateKingakuArari runs for this item.
        dv1.Rows(iMyRowUp).Cells("Num").Value = 1
        dv1.Rows(iMyRowUp + 1).Cells("Num").Value = 1

        UpdateKingakuArari(iMyRowUp, True)

        'マスター単価備考をコピー
        If bgCopyTankaBiko Then
            Dim MyTankaMeisaiID As Integer
            MyTankaMeisaiID = dvTanka.Rows(intNew).Cells("ID").Value
            Dim szBiko As String = GetTankaMeisaiBiko(MyTankaMeisaiID)
            If szBiko.Length > 0 Then
                If dv1.Rows(iMyRowUp).Cells("Biko").Value.ToString.Length = 0 Then
                    dv1.Rows(iMyRowUp).Cells("Biko").Value = szBiko
                Else
                    If MsgBox("備考欄にはすでに入力されている文字があります。単価ﾃﾞｰﾀ摘要欄の内容を備考欄に上書きしていいですか？", MsgBoxStyle.OkCancel, "単価ﾃﾞｰﾀｺﾋﾟｰ") = MsgBoxResult.Ok Then
                        dv1.Rows(iMyRowUp).Cells("Biko").Value = szBiko
                    End If
                End If
            End If

        End If

        ' Focus moves to the name cell of the next item's upper row, ready for the next copy.
        dv1.CurrentCell = dv1.Rows(iMyRowUp + 2).Cells("Meisho")
        金額更新後処理()
        変更あり(True)
    End Sub

    Private Sub 閉じるCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 閉じるCToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub dvTeikei_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvTeikei.CellContentClick
    End Sub
    ''' <summary>
    ''' Copies a stock phrase into the current item's name only; it uses the same row mapping,
    ''' category check and numbering prefix as the price list copy, but writes no spec text.
    ''' </summary>
    Private Sub dvTeikei_CellContentDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvTeikei.CellContentDoubleClick
        Dim iLayNo As Integer
        Dim iMyNoInLay As Integer
        Dim szMeisho As String
        Dim iMyRowUp As Integer
        '押された行の上の行index(偶数)
        iMyRowUp = Int(dv1.CurrentRow.Index / 2) * 2
        Dim intNew As Integer
        intNew = dvTeikei.CurrentRow.Index
        If iMyRowUp < 0 Or iMyRowUp >= dv1.Rows.Count Then Exit Sub
        If intNew < 0 Or intNew >= dvTeikei.Rows.Count Then Exit Sub

        Select Case dv1.Rows(iMyRowUp).Cells("Category").Value
            Case 1
            Case Else
                MsgBox("通常の明細行以外にはコピーできません", MsgBoxStyle.Information, "定型句コピー")
                Exit Sub
        End Select

        iLayNo = dv1.Rows(iMyRowUp).Cells("LayNo").Value
        iMyNoInLay = dv1.Rows(iMyRowUp).Cells("NoInLay").Value
        Dim szItemNumber As String
        szItemNumber = ""
        If bgSetItemNo Then
            szItemNumber = GetItemNumberFromFormat(igRowNoFmt, iMyNoInLay)
        End If

        Dim szItemNumberSpace As String
        szItemNumberSpace = ""
        If bgSetShiftAuto Then
            szItemNumberSpace = GetSpaceStringFromLayNo(iLayNo)
        End If

        szMeisho = szItemNumberSpace & szItemNumber & dvTeikei.Rows(intNew).Cells("Teikei").Value
        dv1.Rows(iMyRowUp).Cells("Meisho").Value = szMeisho
        dv1.CurrentCell = dv1.Rows(iMyRowUp + 2).Cells("Meisho")
        変更あり(True)
    End Sub
    ' Mono's DataGridView never raises CellContentDoubleClick; there its CellDoubleClick runs the
    ' copy of the price list and of the stock phrases instead.
    Private Sub dvTanka_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvTanka.CellDoubleClick, dvTeikei.CellDoubleClick
        ' On .NET Framework no Mono.Runtime type exists, so this returns at once; header
        ' double-clicks with a negative RowIndex are ignored as well.
        If Type.GetType("Mono.Runtime") Is Nothing Or e.RowIndex < 0 Then Exit Sub
        ' The copy handlers read each grid's CurrentRow rather than e.RowIndex.
        If sender Is dvTanka Then dvTanka_CellContentDoubleClick(sender, e) Else dvTeikei_CellContentDoubleClick(sender, e)
    End Sub
    Private Sub 削除DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 削除DToolStripMenuItem.Click
        DeleteRowProcess()
    End Sub

    Private Sub dv1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellContentClick
        ' A click in the unit column of a lower (odd) row opens the unit evaluation dialog; for
        ' example, row 3 opens it but row 2 does not. Clicks in columns left of COLID select the
        ' item instead.
        If e.ColumnIndex = COLUNIT And e.RowIndex Mod 2 = 1 Then
            '単評表示
            DispTanpyo()
        ElseIf e.ColumnIndex < COLID Then
            '行選択 　SetBtnTanpyoPosは　Timer1_Tickにまかせて..
            '一方行下に単評ボタンを置いておくと忘れる
            '隣が単位のセルなので　クリックでも単評じゃなくて単位クリックだと勘違いを起こす
            SetSelectedRow()
        End If
    End Sub

    Private Sub frmMitMeisai_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Resize events are ignored until setup ends, so the layout is applied once more when the
        ' form first appears.
        ResizeProcess()
    End Sub

    Private Sub ﾍﾙﾌﾟHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ﾍﾙﾌﾟHToolStripMenuItem.Click
        Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & "File/Dokuritu/index.html")
    End Sub

    'セルの値のバリデーションイベント
    Private Sub dv1_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellValidated
        ' Every validated cell renumbers all items when numbering is on. Names, specs and remarks
        ' are then cut to 100 characters with a beep, so a 105-character name keeps its first 100.
        If bgmInitEnd = False Then Exit Sub
        If bgSetItemNo Then
            UpdateAllRowItemNo()
            SetItemNo()
        End If

        Dim szMyString As String
        Dim iLength As Integer
        szMyString = ""
        iLength = 0
        Select Case e.ColumnIndex
            Case COLMEISHO
                iLength = 100
            Case COLKIKAKU
                iLength = 100
            Case COLBIKO
                iLength = 100
            Case Else
                Exit Sub
        End Select
        szMyString = dv1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
        If szMyString.Length > iLength Then
            Beep()
            szMyString = Microsoft.VisualBasic.Left(szMyString, iLength)
            dv1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = szMyString
        End If
    End Sub

    Private Sub 保存SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存SToolStripMenuItem.Click
        ' The change flag is cleared only after UpdateMitumoriData returns.
        Call UpdateMitumoriData(True)
        変更あり(False)
    End Sub
    Private Sub dv1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellValueChanged
    End Sub
    Private Sub ToolStripMenuItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPaste.Click
        PasteRowProcess()
    End Sub
    Private Sub コピーCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles コピーCToolStripMenuItem.Click
        CopyRowProcess()
    End Sub

    Private Sub cmPopup_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmPopup.Opening


    End Sub

    Private Sub ToolStripMenuItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDelete.Click
        DeleteRowProcess()
    End Sub
    Private Sub 行挿入IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 行挿入IToolStripMenuItem.Click
        InsertRowProcess()
    End Sub

    Private Sub ToolStripMenuItemInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemInsert.Click
        InsertRowProcess()
    End Sub
    Private Sub 貼り付けPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 貼り付けPToolStripMenuItem.Click
        PasteRowProcess()
    End Sub

    Private Sub 単価ﾘｽﾄTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 単価ﾘｽﾄTToolStripMenuItem.Click
        ResizeProcess()
    End Sub
    Private Sub ﾂﾘｰ表示RToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ﾂﾘｰ表示RToolStripMenuItem.Click
        ResizeProcess()
    End Sub
    Private Sub 定型句EToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 定型句EToolStripMenuItem.Click
        ResizeProcess()
    End Sub

    Private Sub 百円未満JToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 百円未満JToolStripMenuItem.Click
        InsertNebiki(2)
    End Sub
    Private Sub 千円未満ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 千円未満ToolStripMenuItem.Click
        InsertNebiki(3)
    End Sub
    Private Sub 万円未満ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 万円未満ToolStripMenuItem.Click
        InsertNebiki(4)
    End Sub
    Private Sub 十万円未満ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 十万円未満ToolStripMenuItem.Click
        InsertNebiki(5)
    End Sub
    Private Sub 百万円未満ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 百万円未満ToolStripMenuItem.Click
        InsertNebiki(6)
    End Sub
    Private Sub 壱千万円未満ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 壱千万円未満ToolStripMenuItem.Click
        InsertNebiki(7)
    End Sub
    Private Sub 百円未満JToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 百円未満JToolStripMenuItem1.Click
        InsertNebiki(2)
    End Sub
    Private Sub 千円未満SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 千円未満SToolStripMenuItem.Click
        InsertNebiki(3)
    End Sub
    Private Sub 壱万円未満IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 壱万円未満IToolStripMenuItem.Click
        InsertNebiki(4)
    End Sub
    Private Sub 十万円未満YToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 十万円未満YToolStripMenuItem.Click
        InsertNebiki(5)
    End Sub
    Private Sub 百万円未満HToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 百万円未満HToolStripMenuItem.Click
        InsertNebiki(6)
    End Sub
    Private Sub 壱千万円未満CToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 壱千万円未満CToolStripMenuItem.Click
        InsertNebiki(7)
    End Sub
    Private Sub 小計挿入SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 小計挿入SToolStripMenuItem.Click
        InsertShoukei()
    End Sub

    Private Sub 小計挿入SToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 小計挿入SToolStripMenuItem1.Click
        InsertShoukei()
    End Sub
    Private Sub dv1_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dv1.RowsAdded
        If bgmInitEnd = False Then Exit Sub
        SetDvAlign()
    End Sub
    Private Sub dv1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dv1.KeyDown
        ' Delete and Backspace mark the data changed straight away, which the timer turns into an
        ' enabled save menu item.
        If bgmInitEnd = False Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                bgmChgFlag = True
        End Select
    End Sub
    Private Sub dv1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dv1.KeyPress
        ' In the name column, a keystroke is replaced by ChrW(0) and rejected with a beep when the
        ' cell's stored Value is already longer than 100 characters.
        If bgmInitEnd = False Then Exit Sub
        Dim szMyString As String
        szMyString = ""
        Select Case dv1.CurrentCell.ColumnIndex
            Case COLMEISHO
                szMyString = dv1.CurrentCell.Value.ToString
                If szMyString.Length > 100 Then
                    Beep()
                    e.KeyChar = Microsoft.VisualBasic.ChrW(0)
                End If
        End Select
    End Sub

    'dv1のDataError発生(valueをset出来ない場合、)
    Private Sub dv1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dv1.DataError
        ' Handling this event keeps the grid from showing its default error dialog when a value
        ' cannot be set.
        If bgmInitEnd = False Then Exit Sub
        With dv1
            Select Case e.ColumnIndex
                Case COLNUM
                Case COLTANKA
                Case COLKINGAKU
            End Select
        End With
    End Sub
    Private Sub btnTanpyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTanpyo.Click
        DispTanpyo()
    End Sub

    ''' <summary>
    ''' Clears yellow highlights and the selection, selects both rows of the current item, and opens
    ''' frmMeisaiTanpyo modally with the upper row index, the detail ID and this form.
    ''' </summary>
    Private Sub DispTanpyo()
        Dim iRowUp As Integer
        Dim iMeisaiID As Integer
        '背景が黄色に変わってしどきはクリアする
        ClearYellowCell()
        ClearSelectedRows()
        iRowUp = Int(dv1.CurrentRow.Index / 2) * 2
        dv1.Rows(iRowUp).Selected = True
        dv1.Rows(iRowUp + 1).Selected = True
        iMeisaiID = dv1.Rows(iRowUp).Cells("ID").Value
        With frmMeisaiTanpyo
            .ResetAll(iRowUp, iMeisaiID, Me)
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Checks every cell and resets only those whose own back colour is exactly Yellow to
    ''' Color.Empty, so they fall back to the inherited style.
    ''' </summary>
    Private Sub ClearYellowCell()
        Dim iMyCol As Integer
        Dim iMyRow As Integer
        iMyCol = 0
        iMyRow = 0

        With dv1
            For iMyRow = 0 To .RowCount - 1
                For iMyCol = 0 To .ColumnCount - 1
                    If dv1.Item(iMyCol, iMyRow).Style.BackColor = Color.Yellow Then
                        dv1.Item(iMyCol, iMyRow).Style.BackColor = Color.Empty
                    End If
                Next iMyCol
            Next iMyRow
        End With
    End Sub
    Private Sub ClearSelectedRows()
        Dim selectRow As System.Windows.Forms.DataGridViewRow
        For Each selectRow In dv1.SelectedRows
            dv1.Rows(selectRow.Index).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Places the button over the visible part of the unit cell of the given row and remembers that
    ''' row. Out-of-range rows only hide the button and leave the remembered row unchanged.
    ''' </summary>
    Private Sub SetBtnTanpyoPos(ByVal iRowDown As Integer)
        If iRowDown < dv1.Rows.Count Then
            DispBtnTanpyo(dv1.GetCellDisplayRectangle(COLUNIT, iRowDown, True))
            igRowDownBtnTanpyo = iRowDown
        Else
            btnTanpyo.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Each Move method selects the target item's two rows, moves the button to its lower row and
    ''' reloads the dialog through ResetAll.
    ''' </summary>
    Public Sub MoveFirstData()
        Dim iMyFirstRow As Integer
        Dim iMyFirstID As Integer

        ClearSelectedRows()
        iMyFirstRow = 0
        iMyFirstID = dv1.Rows(iMyFirstRow).Cells("ID").Value
        dv1.Rows(iMyFirstRow).Selected = True
        dv1.Rows(iMyFirstRow + 1).Selected = True
        SetBtnTanpyoPos(iMyFirstRow + 1)
        frmMeisaiTanpyo.ResetAll(iMyFirstRow, iMyFirstID, Me)
    End Sub

    Public Sub MoveEndData()
        Dim iMyLastRow As Integer
        Dim iMyLastID As Integer
        ClearSelectedRows()
        ' The last item's upper row is two below the count; with 10 rows it is row 8.
        iMyLastRow = dv1.Rows.Count - 2
        iMyLastID = dv1.Rows(iMyLastRow).Cells("ID").Value
        dv1.Rows(iMyLastRow).Selected = True
        dv1.Rows(iMyLastRow + 1).Selected = True
        SetBtnTanpyoPos(iMyLastRow + 1)
        frmMeisaiTanpyo.ResetAll(iMyLastRow, iMyLastID, Me)
    End Sub
    Public Sub MovePrevData(ByVal iCurrentRowUp As Integer)
        Dim iMyPrevRow As Integer
        Dim iMyPrevID As Integer

        ClearSelectedRows()
        ' Steps back one item: upper row 6 gives 4, and upper row 0 gives -2, which is clamped to
        ' 0.
        iMyPrevRow = Int((iCurrentRowUp - 2) / 2) * 2
        If iMyPrevRow < 0 Then
            iMyPrevRow = 0
        End If
        iMyPrevID = dv1.Rows(iMyPrevRow).Cells("ID").Value
        dv1.Rows(iMyPrevRow).Selected = True
        dv1.Rows(iMyPrevRow + 1).Selected = True
        SetBtnTanpyoPos(iMyPrevRow + 1)
        frmMeisaiTanpyo.ResetAll(iMyPrevRow, iMyPrevID, Me)
    End Sub

    Public Sub MoveNextData(ByVal iCurrentRowUp As Integer)
        Dim iMyNextRow As Integer
        Dim iMyNextID As Integer

        ClearSelectedRows()
        ' Steps forward one item: upper row 6 gives 8. With only 8 rows, 8 is out of range, so it
        ' falls back to Int(6/2)*2 = 6.
        iMyNextRow = Int((iCurrentRowUp + 2) / 2) * 2
        If iMyNextRow >= dv1.Rows.Count Then
            iMyNextRow = Int((dv1.Rows.Count - 2) / 2) * 2
        End If
        iMyNextID = dv1.Rows(iMyNextRow).Cells("ID").Value
        dv1.Rows(iMyNextRow).Selected = True
        dv1.Rows(iMyNextRow + 1).Selected = True
        SetBtnTanpyoPos(iMyNextRow + 1)
        frmMeisaiTanpyo.ResetAll(iMyNextRow, iMyNextID, Me)
    End Sub

    ''' <summary>
    ''' Values for the quote side are read from and written to the upper row; the GenNum members use
    ''' the lower row.
    ''' </summary>
    Public Function GetMeisho(ByVal iRowUp As Integer) As String
        Dim szMeisho As String
        szMeisho = dv1.Rows(iRowUp).Cells("Meisho").Value.ToString
        Return szMeisho
    End Function
    ''' <summary>
    ''' Setting a name renumbers items when numbering is on. Every setter here raises bgmChgFlag so
    ''' the timer enables saving.
    ''' </summary>
    Public Sub SetMeisho(ByVal iRowUp As Integer, ByVal szMeisho As String)
        dv1.Rows(iRowUp).Cells("Meisho").Value = szMeisho
        If bgSetItemNo Then
            SetItemNo()
        End If
        bgmChgFlag = True
    End Sub
    Public Function GetKikaku(ByVal iRowUp As Integer) As String
        Dim szKikaku As String
        szKikaku = dv1.Rows(iRowUp).Cells("Kikaku").Value.ToString
        Return szKikaku
    End Function
    ''' <summary>
    ''' In mode 1 the spec text is mirrored into the lower row's name, as the price list copy does.
    ''' </summary>
    Public Sub SetKikaku(ByVal iRowUp As Integer, ByVal szKikaku As String)
        dv1.Rows(iRowUp).Cells("Kikaku").Value = szKikaku

        If igMeishoKikaku = 1 Then
            dv1.Rows(iRowUp + 1).Cells("Meisho").Value = szKikaku
        End If
        bgmChgFlag = True
    End Sub
    Public Function GetUnit(ByVal iRowUp As Integer) As String
        Dim szUnit As String
        szUnit = dv1.Rows(iRowUp).Cells("Unit").Value.ToString
        Return szUnit
    End Function
    Public Sub SetUnit(ByVal iRowUp As Integer, ByVal szUnit As String)
        dv1.Rows(iRowUp).Cells("Unit").Value = szUnit
        bgmChgFlag = True
    End Sub
    Public Function GetMitNum(ByVal iRowUp As Integer) As String
        Dim szNum As String
        szNum = dv1.Rows(iRowUp).Cells("Num").Value.ToString
        Return szNum
    End Function
    ''' <summary>
    ''' An empty string stores DBNull, leaving the cell blank rather than zero; any other text is
    ''' stored as GetKingakuString makes it.
    ''' </summary>
    Public Sub SetMitNum(ByVal iRowUp As Integer, ByVal szMitNum As String)
        If szMitNum.Length = 0 Then
            dv1.Rows(iRowUp).Cells("Num").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp).Cells("Num").Value = GetKingakuString(szMitNum)
        End If
        bgmChgFlag = True
    End Sub
    Public Function GetGenNum(ByVal iRowUp As Integer) As String
        Dim szGenNum As String
        szGenNum = dv1.Rows(iRowUp + 1).Cells("Num").Value.ToString
        Return szGenNum
    End Function
    ''' <summary>
    ''' Works like SetMitNum but on the lower row's quantity.
    ''' </summary>
    Public Sub SetGenNum(ByVal iRowUp As Integer, ByVal szGenNum As String)
        If szGenNum.Length = 0 Then
            dv1.Rows(iRowUp + 1).Cells("Num").Value = DBNull.Value
        Else
            dv1.Rows(iRowUp + 1).Cells("Num").Value = GetKingakuString(szGenNum)
        End If
        bgmChgFlag = True
    End Sub
    Public Function GetMitTanka(ByVal iRowUp As Integer) As String
        Dim szTanka As String
        szTanka = dv1.Rows(iRowUp).Cells("Tanka").Value.ToString
        Return szTanka
    End Function
End Class
