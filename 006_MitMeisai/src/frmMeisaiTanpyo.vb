' Edits a single line of an estimate whose data belongs to the frmMitMeisai form passed in,
' showing it in two tabs: a general detail page and a labour-cost page that is offered only for
' labour rows. ResetAll must run first. It stores the row index, record ID and parent form, fills
' every control from the parent and from ID-based lookups, and sets bgInitEnd last so that event
' handlers stay idle while it loads. On the general page an edit sets bgChg in TextChanged, and
' the Leave handler then validates and formats the value, pushes it into the parent, runs the
' parent's recalculation and calls ResetAll to reload what the parent now holds. On the labour
' page every keystroke recomputes price × 歩掛 amounts, totals and gross profit, writes them to the
' parent and to tblMeisaiTmp, and refreshes the parent's totals. Display settings live in the
' shared format string szgFormat, which is rewritten by helper calls and sent back through
' SetFormatString.
Imports System.Data.SqlClient
Imports MitMeisai.ModMitMeisai
Imports MitMeisai.Mod労務単価
Imports MitMeisai.ModString
Imports MitMeisai.ModArithmetic
Imports MitMeisai.ModDataBase
Imports MitMeisai.ModCmbBox
Imports MitMeisai.ModUnit
Imports MitMeisai.ModVariable
Imports MitMeisai.Mod都道府県

''' <summary>
''' One instance serves whichever row it was last loaded for: igRowUp, igMeisaiID and frmgMitMeisai
''' are replaced on each ResetAll call, and every handler acts on those current values.
''' </summary>
Public Class frmMeisaiTanpyo

    ''' <summary>
    ''' Cleared at the start of ResetAll and set at its end. Nearly every TextChanged, ValueChanged
    ''' and Leave handler exits while it is False, so filling the controls does not trigger
    ''' recalculation or writes. The tab handler also clears it briefly around its own forced tab
    ''' change.
    ''' </summary>
    Private bgInitEnd As Boolean = False                     ' 初期処理終了フラグ
    ''' <summary>
    ''' Row index into the parent grid and dataset, passed to every parent getter and setter; only
    ''' ResetAll assigns it.
    ''' </summary>
    Private igRowUp As Integer = 0
    ''' <summary>
    ''' Record ID of the line, used by the ID-based lookups in ResetAll, the WHERE clause of the
    ''' labour UPDATE, the 歩掛 updates and the font dialog.
    ''' </summary>
    Private igMeisaiID As Integer = 0
    ''' <summary>
    ''' Dirty flag set by TextChanged and SelectedIndexChanged handlers and read by Leave handlers.
    ''' Only the quantity, price and amount Leave handlers clear it after pushing a value. The name,
    ''' spec, remarks and 歩掛 Leave handlers leave it True, so a later Leave on those fields
    ''' processes again.
    ''' </summary>
    Private bgChg As Boolean = False
    ''' <summary>
    ''' Row category from GetCategoryFromMeisaiID, compared with the EM_CATEGORY_* constants. It
    ''' decides whether the labour tab can be selected, which fields accept input and whether the
    ''' rate spinner shows.
    ''' </summary>
    Private igCategory As Integer = 0

    ''' <summary>
    ''' Local copy of the row's format string taken from the parent in ResetAll. The
    ''' Set*FormatString helpers are handed this variable and the result is passed back with
    ''' SetFormatString, so it must be current before any of those helpers run.
    ''' </summary>
    Private szgFormat As String = ""

    ''' <summary>
    ''' Parent form that owns the dataset and grid; every read and write of row values goes through
    ''' it, so it must be set by ResetAll before any handler runs.
    ''' </summary>
    Private frmgMitMeisai As frmMitMeisai          ' 適用対象フォームオブジェクト

    ''' <summary>
    ''' 労務費行：行ジャンプしたあとの合計と粗利更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 労務費合計粗利更新()
        ' Gross profit is derived from the estimate and cost totals by GetSubDecimal, and its
        ' ratio from GetArarirituDecimal. Each total is the accumulated amount plus the additional
        ' amount, for example 100000 + 20000 = 120000 for the estimate and 90000 + 15000 = 105000
        ' for the cost. Callers must run 累計分金額更新 or 追加分金額更新 first, because this method reads the
        ' amount boxes those methods fill.
        Dim decMitKingaku1 As Decimal
        Dim decGenKingaku1 As Decimal
        Dim decArariKingaku1 As Decimal
        Dim decArarirituKingaku1 As Decimal

        ' 見積金額
        decMitKingaku1 = Nzd(txtRomuKingaku0.Text) + Nzd(txtRomuAddKingaku0.Text)
        ' Totals are shown with 0 decimal places, the same as every other amount on the form.
        With txtRomuGokei0
            .Text = GetKingakuStringKeta(decMitKingaku1, 0)
        End With
        ' 原価金額
        decGenKingaku1 = Nzd(txtRomuKingaku1.Text) + Nzd(txtRomuAddKingaku1.Text)
        With txtRomuGokei1
            .Text = GetKingakuStringKeta(decGenKingaku1, 0)
        End With

        ' 粗利額
        decArariKingaku1 = GetSubDecimal(decMitKingaku1, decGenKingaku1)

        ' 粗利率
        decArarirituKingaku1 = GetArarirituDecimal(decArariKingaku1, decMitKingaku1)

        ' 画面に表示
        txtRomuArari.Text = GetKingakuStringKeta(decArariKingaku1, 0)
        ' The ratio keeps 2 decimal places while amounts keep none; ResetAll uses the same
        ' precision when it loads these fields.
        txtRomuArariRitu.Text = GetKingakuStringKeta(decArarirituKingaku1, 2)
        ' The general-page amount and profit fields are set from the same values, so both tabs
        ' agree without a ResetAll reload.
        txtMitKingaku.Text = GetKingakuStringKeta(decMitKingaku1, 0)
        txtGenKingaku.Text = GetKingakuStringKeta(decGenKingaku1, 0)
        txtArari.Text = GetKingakuStringKeta(decArariKingaku1, 0)
        txtArariRitu.Text = GetKingakuStringKeta(decArarirituKingaku1, 2)

        ' Dataset更新 
        frmgMitMeisai.SetRomuKingakuGenkaArari(igRowUp, decMitKingaku1, decGenKingaku1, decArariKingaku1, decArarirituKingaku1)

        ' 労務関連ー追加分単価、歩掛、金額の更新
        Dim szSQL As String
        ' Values enter the statement as the text returned by GetKingaku0 for each box, so that
        ' function's output has to be a valid numeric literal for the UPDATE to parse. Unit prices
        ' and amounts for the accumulated part are written here, and the additional part follows.
        szSQL = "UPDATE tblMeisaiTmp SET " & _
                    "RomuMitTanka = " & GetKingaku0(txtRomuTanka0.Text) & ", " & _
                    "RomuGenTanka = " & GetKingaku0(txtRomuTanka1.Text) & ", " & _
                    "RomuMitKingaku = " & GetKingaku0(txtRomuKingaku0.Text) & ", " & _
                    "RomuGenKingaku = " & GetKingaku0(txtRomuKingaku1.Text) & ", "

        ' The additional part also stores both 歩掛 values. The accumulated 歩掛 is not in this
        ' statement; it is written by UpdateRomuMitBugake and UpdateRomuGenBugake from the general
        ' page.
        szSQL = szSQL & _
                    "RomuAddMitTanka = " & GetKingaku0(txtRomuAddTanka0.Text) & ", " & _
                    "RomuAddGenTanka = " & GetKingaku0(txtRomuAddTanka1.Text) & ", " & _
                    "RomuAddMitBugake = " & GetKingaku0(txtRomuAddBugake0.Text) & ", " & _
                    "RomuAddGenBugake = " & GetKingaku0(txtRomuAddBugake1.Text) & ", " & _
                    "RomuAddMitKingaku = " & GetKingaku0(txtRomuAddKingaku0.Text) & ", " & _
                    "RomuAddGenKingaku = " & GetKingaku0(txtRomuAddKingaku1.Text) & _
                    " WHERE ID = " & igMeisaiID

        ' Declared outside Try so Finally can close it. Close is also called inside Try, and a
        ' second Close on a SqlConnection is harmless.
        Dim cnCurrnt As SqlConnection = Nothing
        Try
            ' Passes True to GetCnStringMitumori, whereas the master price lookups below pass
            ' bgServer.
            cnCurrnt = New SqlConnection(GetCnStringMitumori(True))
            Dim cmCurrnt As New SqlCommand(szSQL, cnCurrnt)
            cnCurrnt.Open()
            cmCurrnt.ExecuteNonQuery()
            cnCurrnt.Close()
        Catch ex As Exception
            ' On failure the user sees a warning and the method returns. Finally still closes the
            ' connection, and the parent row keeps the values set above.
            MsgBox("見積書明細レコード更新に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            If cnCurrnt IsNot Nothing Then cnCurrnt.Close()
        End Try

    End Sub

    ''' <summary>
    ''' 労務費行：累計分金額更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 累計分金額更新()
        ' Accumulated amount = unit price × 歩掛, computed separately for the estimate (suffix 0)
        ' and cost (suffix 1) boxes through Nzd. For example, 20000 × 1.5 gives 30000, shown with
        ' 0 decimals.
        Dim decKingaku As Decimal
        decKingaku = 0
        ' 見積金額
        decKingaku = Nzd(txtRomuTanka0.Text) * Nzd(txtRomuBugake0.Text)
        With txtRomuKingaku0
            .Text = GetKingakuStringKeta(decKingaku, 0)
        End With
        ' 原価金額
        decKingaku = Nzd(txtRomuTanka1.Text) * Nzd(txtRomuBugake1.Text)
        With txtRomuKingaku1
            .Text = GetKingakuStringKeta(decKingaku, 0)
        End With
    End Sub

    ''' <summary>
    ''' 労務費行：追加分金額更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 追加分金額更新()
        ' Same calculation for the additional part: txtRomuAddTanka × txtRomuAddBugake into
        ' txtRomuAddKingaku, estimate then cost.
        Dim decKingaku As Decimal
        decKingaku = 0
        ' 見積金額
        decKingaku = Nzd(txtRomuAddTanka0.Text) * Nzd(txtRomuAddBugake0.Text)
        With txtRomuAddKingaku0
            .Text = GetKingakuStringKeta(decKingaku, 0)
        End With
        ' 原価金額
        decKingaku = Nzd(txtRomuAddTanka1.Text) * Nzd(txtRomuAddBugake1.Text)
        With txtRomuAddKingaku1
            .Text = GetKingakuStringKeta(decKingaku, 0)
        End With
    End Sub

    ''' <summary>
    ''' Closes the window. Values are pushed to the parent as each field is left, so closing needs
    ''' no separate save.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' 閉じる
        Me.Close()

    End Sub

    ''' <summary>
    ''' コントロール全てリセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetAll(ByVal iRowUp As Integer, ByVal iMeisaiID As Integer, ByRef frm1 As frmMitMeisai)
        ' Public entry point that loads a row, and also the reload step every general-page edit
        ' ends with after the parent has recalculated. The order matters: bgInitEnd goes False
        ' first so the control assignments below fire no handlers, the category is read before the
        ' input-enable rules use it, and bgInitEnd returns to True only after everything is set.
        Dim iNebiki As Integer = 0
        Dim bHidden As Boolean = False

        Dim iNum As Integer = 0
        Dim iTanka As Integer = 0
        Dim iNebikiFmt As Integer = 0
        Dim iAlign As Integer = 0
        Dim iZappiRate As Integer = 0

        bgInitEnd = False                   ' 初期処理終了フラグ

        ' The row index, ID and parent reference are replaced on each call, so handlers always act
        ' on the row most recently loaded.
        igRowUp = iRowUp
        igMeisaiID = iMeisaiID
        frmgMitMeisai = frm1
        ' Each call returns to the first tab, including the reloads that follow an edit.
        TabControl1.SelectedIndex = 0       ' 明細タブ

        ' コンボボックスマスタ
        SetCmbUnit(cmbUnit)
        SetCmbAlign(cmbAlign)
        SetCmbCategory(cmbCategory)
        SetCmbNebiki(cmbNebiki)
        ' フォーマット文字列
        szgFormat = frmgMitMeisai.GetFormat(iRowUp)

        ' 非表示、数量小数点以下桁数、単価小数点以下桁数、配置フォーマット、値引きフォーマット、雑費率フォーマットを取得
        GetMitMeisaiEnv(szgFormat, bHidden, iNum, iTanka, iAlign, iNebikiFmt, iZappiRate)

        ' 非表示チェック設定
        If bHidden = True Then
            chkHidden.Checked = True
        Else
            chkHidden.Checked = False
        End If
        ' 数量
        nudNum.Value = iNum
        ' 単価
        nudTanka.Value = iTanka
        ' 値引き
        If iNebikiFmt > 0 Then
            cmbNebiki.SelectedIndex = iNebikiFmt - 1
        Else
            cmbNebiki.SelectedIndex = 2
        End If
        ' 雑費率
        nudRate.Value = iZappiRate

        ' 各コントロールに設定
        With frmgMitMeisai
            ' 名称
            txtMeisho.Text = .GetMeisho(iRowUp)
            ' 規格
            txtKikaku.Text = .GetKikaku(iRowUp)
            ' 単位
            cmbUnit.Text = .GetUnit(iRowUp)
            ' 見積数量、原価数量、見積単価、原価単価、見積金額、原価金額、粗利、粗利率の更新()
            ' 見積数量
            txtMitNum.Text = GetKingakuStringKeta(.GetMitNum(iRowUp), iNum)
            ' 原価数量
            txtGenNum.Text = GetKingakuStringKeta(.GetGenNum(iRowUp), iNum)
            ' 見積単価
            txtMitTanka.Text = GetKingakuStringKeta(.GetMitTanka(iRowUp), iTanka)
            ' 原価単価
            txtGenTanka.Text = GetKingakuStringKeta(.GetGenTanka(iRowUp), iTanka)
            ' 見積金額
            txtMitKingaku.Text = GetKingakuStringKeta(.GetMitKingaku(iRowUp), 0)
            ' 原価金額
            txtGenKingaku.Text = GetKingakuStringKeta(.GetGenKingaku(iRowUp), 0)
            ' 粗利額
            txtArari.Text = GetKingakuStringKeta(.GetArari(iRowUp), 0)
            ' 粗利率
            txtArariRitu.Text = GetKingakuStringKeta(.GetArariRitu(iRowUp), 2)

            ' 備考
            txtBiko.Text = .GetBiko(iRowUp)

            ' The general-page 歩掛 values are read by record ID rather than from the parent row and
            ' shown with 3 decimals. They are visible only for EM_CATEGORY_MEISAI rows.
            txtMitBugake.Text = GetKingakuStringKeta(GetRomuMitBugake(igMeisaiID), 3)
            txtGenBugake.Text = GetKingakuStringKeta(GetRomuGenBugake(igMeisaiID), 3)

        End With

        ' 明細の種類
        igCategory = GetCategoryFromMeisaiID(igMeisaiID)
        ' Category and alignment values are 1-based and map to combo index value − 1. For example,
        ' category 1 selects the first entry.
        cmbCategory.SelectedIndex = igCategory - 1
        ' 配置の設定
        cmbAlign.SelectedIndex = GetAlignFromMeisaiID(igMeisaiID) - 1
        ' 労務関連の設定
        If igCategory = EM_CATEGORY_ROMU Then         ' 労務費の場合
            ' 都道府県、職種の設定
            SetCmb都道府県(cmbTodo)
            SetCmbRomuCat(cmbRomuCat)

            cmbTodo.SelectedIndex = igSelRomuTodoIndex
            cmbRomuCat.SelectedIndex = igSelRomuKoshuIndex

            ' 累計分単価
            txtRomuTanka0.Text = GetKingakuStringKeta(GetRomuMitTanka(igMeisaiID), 0)
            txtRomuTanka1.Text = GetKingakuStringKeta(GetRomuGenTanka(igMeisaiID), 0)
            ' 累計分歩掛
            txtRomuBugake0.Text = GetKingakuStringKeta(GetRomuMitBugake(igMeisaiID), 3)
            txtRomuBugake1.Text = GetKingakuStringKeta(GetRomuGenBugake(igMeisaiID), 3)
            ' 累計分金額
            txtRomuKingaku0.Text = GetKingakuStringKeta(GetRomuMitKingaku(igMeisaiID), 0)
            txtRomuKingaku1.Text = GetKingakuStringKeta(GetRomuGenKingaku(igMeisaiID), 0)

            ' 追加分単価
            txtRomuAddTanka0.Text = GetKingakuStringKeta(GetRomuAddMitTanka(igMeisaiID), 0)
            txtRomuAddTanka1.Text = GetKingakuStringKeta(GetRomuAddGenTanka(igMeisaiID), 0)
            ' 追加分歩掛
            txtRomuAddBugake0.Text = GetKingakuStringKeta(GetRomuAddMitBugake(igMeisaiID), 3)
            txtRomuAddBugake1.Text = GetKingakuStringKeta(GetRomuAddGenBugake(igMeisaiID), 3)
            ' 追加分金額
            txtRomuAddKingaku0.Text = GetKingakuStringKeta(GetRomuAddMitKingaku(igMeisaiID), 0)
            txtRomuAddKingaku1.Text = GetKingakuStringKeta(GetRomuAddGenKingaku(igMeisaiID), 0)

            ' 労務費合計粗利
            txtRomuGokei0.Text = txtMitKingaku.Text
            txtRomuGokei1.Text = txtGenKingaku.Text
            txtRomuArari.Text = txtArari.Text
            txtRomuArariRitu.Text = txtArariRitu.Text

            ' Show and Hide are applied to the page, but for non-labour rows
            ' TabControl1_SelectedIndexChanged is what keeps the user off tab 1.
            TabControl1.TabPages.Item(1).Show()
        Else
            TabControl1.TabPages.Item(1).Hide()
        End If

        ' 通常明細頁労務歩掛表示
        通常明細頁労務歩掛表示(igCategory)

        ' Runs after the category and discount format are known, because both decide which fields
        ' are enabled.
        SetInputStatusFromCategory(igCategory, iNebikiFmt)

        ' 各処理のフォント設定ボタンの表示非表示設定
        SetBtnFont()

        ' From here on, user edits trigger the handlers again.
        bgInitEnd = True                   ' 初期処理終了フラグ

    End Sub

    ''' <summary>
    ''' 通常明細（表記）頁に歩掛部分の関数
    ''' </summary>
    ''' <param name="iCategory"></param>
    ''' <remarks></remarks>
    Private Sub 通常明細頁労務歩掛表示(ByVal iCategory As Integer)
        ' Only EM_CATEGORY_MEISAI rows show the 歩掛 labels and boxes on the general page; every
        ' other category hides them.
        Select Case iCategory
            Case EM_CATEGORY_MEISAI
                通常明細頁労務歩掛表示Sub(True)
            Case Else
                通常明細頁労務歩掛表示Sub(False)
        End Select
    End Sub

    ''' <summary>
    ''' 通常明細（表記）の歩掛非表示設定
    ''' </summary>
    ''' <param name="bFlag"></param>
    ''' <remarks></remarks>
    Private Sub 通常明細頁労務歩掛表示Sub(ByVal bFlag As Boolean)
        ' The same flag drives all four controls, so the labels and boxes are always shown or
        ' hidden together.
        lblMitBugake.Visible = bFlag
        lblGenBugake.Visible = bFlag
        txtMitBugake.Visible = bFlag
        txtGenBugake.Visible = bFlag
    End Sub

    ''' <summary>
    ''' 変更ありフラグ設定
    ''' </summary>
    ''' <param name="bChgFlag"></param>
    ''' <remarks></remarks>
    Public Sub 変更あり(ByVal bChgFlag As Boolean)
        ' True is passed on to the parent's bgmChgFlag. False clears only the local flag and
        ' leaves the parent flag as it was.
        bgChg = bChgFlag
        If bChgFlag = True Then frmgMitMeisai.bgmChgFlag = True
    End Sub

    ''' <summary>
    ''' カーソルの移動制限
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInputStatusFromCategory(ByVal iCategory As Integer, ByVal iNebiki As Integer)
        ' Sets which general-page fields accept input for each category. EM_CATEGORY_SURYO allows
        ' unit and quantities only. EM_CATEGORY_UTIWAKE allows unit and discount, and allows the
        ' estimate amount only when the discount format is 9. EM_CATEGORY_ROMU allows only the
        ' unit, because its amounts come from the labour tab. Any category not listed allows unit,
        ' quantities and prices, while amounts stay computed.
        Select Case iCategory
            ' 数量のみ
            Case EM_CATEGORY_SURYO
                cmbUnit.Enabled = True
                txtMitNum.Enabled = True
                txtGenNum.Enabled = True

                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False
            Case EM_CATEGORY_KAZU, EM_CATEGORY_HENKO, EM_CATEGORY_ZAPPI
                cmbUnit.Enabled = False
                txtMitNum.Enabled = False
                txtGenNum.Enabled = False
                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False

                ' 内訳
            Case EM_CATEGORY_UTIWAKE

                cmbUnit.Enabled = True
                txtMitNum.Enabled = False
                txtGenNum.Enabled = False
                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                ' The discount format 9 corresponds to combo index 8, since
                ' cmbNebiki_SelectedIndexChanged stores index + 1. Changing the combo reloads
                ' through ResetAll, so this check is re-evaluated right away.
                If iNebiki = 9 Then
                    txtMitKingaku.Enabled = True
                Else
                    txtMitKingaku.Enabled = False
                End If

                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = True
                ' 労務費
            Case EM_CATEGORY_ROMU
                cmbUnit.Enabled = True
                txtMitNum.Enabled = False
                txtGenNum.Enabled = False
                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False
                ' ページ欄
            Case EM_CATEGORY_PAGE, EM_CATEGORY_COMMENT, EM_CATEGORY_KEISEN
                cmbUnit.Enabled = False
                txtMitNum.Enabled = False
                txtGenNum.Enabled = False
                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False
                ' 空行の場合 
            Case EM_CATEGORY_KARA
                cmbUnit.Enabled = False
                txtMitNum.Enabled = False
                txtGenNum.Enabled = False
                txtMitTanka.Enabled = False
                txtGenTanka.Enabled = False
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False
            Case Else
                cmbUnit.Enabled = True
                txtMitNum.Enabled = True
                txtGenNum.Enabled = True
                txtMitTanka.Enabled = True
                txtGenTanka.Enabled = True
                ' 金額は自動表示
                txtMitKingaku.Enabled = False
                txtGenKingaku.Enabled = False
                cmbNebiki.Enabled = False
        End Select

        ' The rate label and spinner appear only for EM_CATEGORY_ZAPPI rows, whatever the rest of
        ' the enable matrix says.
        If iCategory = EM_CATEGORY_ZAPPI Then
            lblRate.Visible = True
            nudRate.Visible = True
        Else
            lblRate.Visible = False
            nudRate.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' 各処理のフォント設定ボタンの表示・非表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBtnFont()
        ' The seven font buttons follow the parent's bgmFontSetInd and are all shown or all
        ' hidden.
        Dim bStatus As Boolean = False
        ' フォント設定ボタン表示・非表示
        If frmgMitMeisai.bgmFontSetInd = True Then
            bStatus = True
        Else
            bStatus = False
        End If
        btnMeishoFont.Visible = bStatus
        btnKikakuFont.Visible = bStatus
        btnUnitFont.Visible = bStatus
        btnNumFont.Visible = bStatus
        btnTankaFont.Visible = bStatus
        btnKingakuFont.Visible = bStatus
        btnBikoFont.Visible = bStatus
    End Sub

    Private Sub txtMeisho_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMeisho.KeyPress
        ' Enter without Shift moves focus to the next control and is swallowed. Shift+Enter
        ' reaches the box unchanged.
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' Shiftキーを押しながらEnterキーを押された場合でない場合
        If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift AndAlso e.KeyChar = vbCr Then

            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True

        End If

        ' 文字制限チェック
        Dim szInput As String = ""
        ' Text still holds the value from before this key, so a character is rejected by replacing
        ' it with ChrW(0) only once the existing text is already longer than 100 characters.
        szInput = txtMeisho.Text
        If szInput.Length > 100 Then
            Beep()
            e.KeyChar = ChrW(0)
        End If

    End Sub
    ''' <summary>
    ''' 名称改行位置の設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtMeisho_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMeisho.Leave
        ' For a changed name, the text is passed with the row's LayNo grid cell to
        ' GetMeishoString, which returns the text to store. That result is set on the row, and the
        ' box is then reloaded from the parent so it shows exactly what was stored.
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then
            ' LayNo is read from the parent grid's row at igRowUp, so the grid row and the dataset
            ' row must share that index.
            Dim layNo As Integer = CInt(frmgMitMeisai.dv1.Rows.Item(igRowUp).Cells("LayNo").Value)
            ' 名称最大改行位置確認及び、マスタ更新
            txtMeisho.Text = frmgMitMeisai.GetMeishoString(txtMeisho.Text, layNo)
            ' データセット及び画面グリッドに設定
            frmgMitMeisai.SetMeisho(igRowUp, txtMeisho.Text)
            txtMeisho.Text = frmgMitMeisai.GetMeisho(igRowUp)
        End If

    End Sub

    ''' <summary>
    ''' Only marks the field changed; the write happens in txtMeisho_Leave.
    ''' </summary>
    Private Sub txtMeisho_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMeisho.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    Private Sub txtKikaku_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKikaku.KeyPress
        ' Same Enter and 100-character handling as the name box.
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' Shiftキーを押しながらEnterキーを押された場合でない場合
        If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift AndAlso e.KeyChar = vbCr Then

            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True

        End If
        ' 文字制限チェック
        Dim szInput As String = ""
        szInput = txtKikaku.Text
        If szInput.Length > 100 Then
            Beep()
            e.KeyChar = ChrW(0)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the name box using GetKikakuString and SetKikaku, but the box is not reloaded
    ''' afterwards.
    ''' </summary>
    Private Sub txtKikaku_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKikaku.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then
            Dim layNo As Integer = CInt(frmgMitMeisai.dv1.Rows.Item(igRowUp).Cells("LayNo").Value)
            ' 規格最大改行位置確認及び、マスタ更新
            txtKikaku.Text = frmgMitMeisai.GetKikakuString(txtKikaku.Text, layNo)
            ' データセット及び画面グリッドに設定
            frmgMitMeisai.SetKikaku(igRowUp, txtKikaku.Text)

        End If

    End Sub

    Private Sub txtKikaku_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKikaku.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    ''' <summary>
    ''' Same Enter and 100-character handling as the name box.
    ''' </summary>
    Private Sub txtBiko_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBiko.KeyPress
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' Shiftキーを押しながらEnterキーを押された場合でない場合
        If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift AndAlso e.KeyChar = vbCr Then

            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True

        End If
        ' 文字制限チェック
        Dim szInput As String = ""
        szInput = txtBiko.Text
        If szInput.Length > 100 Then
            Beep()
            e.KeyChar = ChrW(0)
        End If

    End Sub

    ''' <summary>
    ''' Remarks are stored as typed, with no reformatting.
    ''' </summary>
    Private Sub txtBiko_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBiko.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then
            frmgMitMeisai.SetBiko(igRowUp, txtBiko.Text)
        End If

    End Sub

    Private Sub txtBiko_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBiko.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    ' 先頭行へ
    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        ' The four navigation buttons only ask the parent to move; the parent decides which row
        ' comes next and how this form is reloaded.
        frmgMitMeisai.MoveFirstData()
    End Sub

    ' 一行上へ
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        frmgMitMeisai.MovePrevData(igRowUp)
    End Sub

    ' 一行下へ
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        frmgMitMeisai.MoveNextData(igRowUp)
    End Sub

    ' 最終行へ
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        frmgMitMeisai.MoveEndData()
    End Sub

    ''' <summary>
    ''' Enter moves focus and is swallowed. This handler and the other numeric KeyPress handlers do
    ''' not check bgInitEnd.
    ''' </summary>
    Private Sub cmbUnit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbUnit.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs on every Leave, with no bgInitEnd or bgChg check, so the current unit text is written
    ''' back even when unchanged. That also lets units missing from the master list be stored.
    ''' </summary>
    Private Sub cmbUnit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.Leave
        ' データセット及び画面グリッドに設定

        frmgMitMeisai.SetUnit(igRowUp, cmbUnit.Text)

    End Sub

    ' 単位の選択を変えた場合, マスタにない場合、入力を強制的に許す
    Private Sub cmbUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.SelectedIndexChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    ''' <summary>
    ''' Enter moves focus; Shift makes no difference here, unlike in the text fields.
    ''' </summary>
    Private Sub txtMitNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMitNum.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Leave with a change: non-numeric text beeps and becomes "0", while empty text goes straight
    ''' to formatting. The value is then formatted with the spinner's decimal places and set on the
    ''' parent. UpdateKingakuArari recomputes amount and profit, 金額更新後処理 refreshes the dependent
    ''' totals, and ResetAll reloads the form from the parent. For example, "12.345" with 2 quantity
    ''' decimals is formatted through GetKingakuStringKeta before being stored.
    ''' </summary>
    Private Sub txtMitNum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitNum.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 数量チェック
            If Len(txtMitNum.Text) <> 0 AndAlso IsNumeric(txtMitNum.Text) = False Then
                Beep()
                txtMitNum.Text = "0"
            End If

            ' 小数点以下桁数設定
            Dim iNum As Integer = CInt(nudNum.Value)
            ' 数量小数点以下桁数設定
            txtMitNum.Text = GetKingakuStringKeta(txtMitNum.Text, iNum)

            With frmgMitMeisai
                ' 見積数量設定
                .SetMitNum(igRowUp, txtMitNum.Text)

                ' 金額，粗利更新 
                .UpdateKingakuArari(igRowUp, True)

                ' 金額関連関数
                .金額更新後処理()

            End With
            ' Cleared before ResetAll, which does not touch bgChg, so the next Leave does nothing
            ' until the user edits again.
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

        End If
    End Sub

    ''' <summary>
    ''' Unlike the other fields, this one goes through 変更あり, which also sets the parent's change
    ''' flag.
    ''' </summary>
    Private Sub txtMitNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitNum.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        変更あり(True)

    End Sub

    Private Sub txtGenNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGenNum.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the estimate quantity, storing through SetGenNum.
    ''' </summary>
    Private Sub txtGenNum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenNum.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 数量チェック
            If Len(txtGenNum.Text) <> 0 AndAlso IsNumeric(txtGenNum.Text) = False Then
                Beep()
                txtGenNum.Text = "0"
            End If

            ' 小数点以下桁数設定
            Dim iNum As Integer = CInt(nudNum.Value)
            ' 数量小数点以下桁数設定
            txtGenNum.Text = GetKingakuStringKeta(txtGenNum.Text, iNum)

            With frmgMitMeisai
                ' 原価数量設定
                .SetGenNum(igRowUp, txtGenNum.Text)

                ' 金額，粗利更新 
                .UpdateKingakuArari(igRowUp, True)

                ' 金額関連関数
                .金額更新後処理()

            End With
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

        End If
    End Sub

    ''' <summary>
    ''' Only the local flag is set; the parent's change flag is left alone.
    ''' </summary>
    Private Sub txtGenNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenNum.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        bgChg = True

    End Sub

    Private Sub txtMitTanka_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMitTanka.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the quantities, but with the price decimal places from nudTanka and
    ''' SetMitTanka.
    ''' </summary>
    Private Sub txtMitTanka_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitTanka.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 金額チェック
            If Len(txtMitTanka.Text) <> 0 AndAlso IsNumeric(txtMitTanka.Text) = False Then
                Beep()
                txtMitTanka.Text = "0"
            End If

            ' 小数点以下桁数設定
            Dim iTanka As Integer = CInt(nudTanka.Value)
            ' 単価小数点以下桁数設定
            txtMitTanka.Text = GetKingakuStringKeta(txtMitTanka.Text, iTanka)

            With frmgMitMeisai
                ' 見積単価設定
                .SetMitTanka(igRowUp, txtMitTanka.Text)

                ' 金額，粗利更新 
                .UpdateKingakuArari(igRowUp, True)

                ' 金額関連関数
                .金額更新後処理()

            End With
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

        End If

    End Sub

    Private Sub txtMitTanka_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitTanka.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    Private Sub txtGenTanka_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGenTanka.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the estimate price, storing through SetGenTanka.
    ''' </summary>
    Private Sub txtGenTanka_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenTanka.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' 変更ありの場合,  変更処理実行
        If bgChg = True Then
            ' 金額チェック
            If Len(txtGenTanka.Text) <> 0 AndAlso IsNumeric(txtGenTanka.Text) = False Then
                Beep()
                txtGenTanka.Text = "0"
            End If
            ' 小数点以下桁数設定
            Dim iTanka As Integer = CInt(nudTanka.Value)
            ' 小数点以下桁数設定
            txtGenTanka.Text = GetKingakuStringKeta(txtGenTanka.Text, iTanka)
            ' データセット及び画面グリッドに設定

            With frmgMitMeisai
                ' 原価単価設定
                .SetGenTanka(igRowUp, txtGenTanka.Text)

                ' 金額，粗利更新 
                .UpdateKingakuArari(igRowUp, True)

                ' 金額関連関数
                .金額更新後処理()

            End With
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)
        End If


    End Sub

    Private Sub txtGenTanka_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenTanka.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    ' 現在入力単位が金額であることが前提
    Private Sub txtMitKingaku_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMitKingaku.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' An amount is set directly on the parent. No UpdateKingakuArari call is made, so the amount
    ''' is not recomputed from quantity × price before 金額更新後処理 and the reload.
    ''' </summary>
    Private Sub txtMitKingaku_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitKingaku.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 金額チェック
            If Len(txtMitKingaku.Text) <> 0 AndAlso IsNumeric(txtMitKingaku.Text) = False Then
                Beep()
                txtMitKingaku.Text = "0"
            End If

            ' 小数点以下桁数設定
            txtMitKingaku.Text = GetKingakuStringKeta(txtMitKingaku.Text, 0)

            With frmgMitMeisai

                ' 見積金額設定
                .SetMitKingaku(igRowUp, txtMitKingaku.Text)

                ' 金額関連関数
                .金額更新後処理()

            End With
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

        End If

    End Sub

    Private Sub txtMitKingaku_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitKingaku.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True

    End Sub

    Private Sub txtGenKingaku_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGenKingaku.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the estimate amount, storing through SetGenKingaku.
    ''' </summary>
    Private Sub txtGenKingaku_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenKingaku.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 金額チェック
            If Len(txtGenKingaku.Text) <> 0 AndAlso IsNumeric(txtGenKingaku.Text) = False Then
                Beep()
                txtGenKingaku.Text = "0"
            End If

            ' 小数点以下桁数設定
            txtGenKingaku.Text = GetKingakuStringKeta(txtGenKingaku.Text, 0)

            With frmgMitMeisai

                ' 原価金額設定
                .SetGenKingaku(igRowUp, txtGenKingaku.Text)

                ' 金額関連関数
                .金額更新後処理()

            End With
            bgChg = False

            '========================================
            ' そのほかの処理
            ' データセットで更新してから、表示を更新
            ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

        End If

    End Sub

    Private Sub txtGenKingaku_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenKingaku.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        bgChg = True

    End Sub

    ''' <summary>
    ''' Stores index + 1 as the discount format in szgFormat, sends it to the parent, reruns the
    ''' totals and reloads. The reload also reapplies the enable rules, so an UTIWAKE row switching
    ''' to format 9 unlocks the estimate amount at once.
    ''' </summary>
    Private Sub cmbNebiki_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNebiki.SelectedIndexChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' データセットに設定
        bgChg = True
        Dim iNebiki As Integer = cmbNebiki.SelectedIndex + 1
        ' フォーマット文字生成
        SetNebikiFormatString(szgFormat, iNebiki)
        With frmgMitMeisai
            .SetFormatString(igRowUp, szgFormat)

            ' 金額関連関数
            .金額更新後処理()

        End With
        ' データセットで更新してから、表示を更新
        ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

    End Sub

    ''' <summary>
    ''' The 1-based alignment is stored on the parent and its grid row is re-aligned; no reload is
    ''' needed because no amounts change.
    ''' </summary>
    Private Sub cmbAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAlign.SelectedIndexChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        bgChg = True
        ' 配置設定
        With frmgMitMeisai
            Dim iAlign As Integer = cmbAlign.SelectedIndex + 1
            ' データセットに設定
            .SetAlign(igRowUp, iAlign)
            ' 画面グリッドの配置設定
            .SetDvAlignRow(igRowUp)

        End With

    End Sub

    ''' <summary>
    ''' Places the form with its bottom at the parent's top edge, aligned left with it. If that
    ''' would go above the screen top it is clamped to 0. For example, a parent at Top 150 with this
    ''' form 400 high gives −250, so Top becomes 0.
    ''' </summary>
    Private Sub frmMeisaiTanpyo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim temp As Integer
        ' 親フォームの真上
        temp = frmgMitMeisai.Top - Me.Height
        If temp < 0 Then
            temp = 0
        End If
        Me.Left = frmgMitMeisai.Left
        Me.Top = temp

    End Sub

    Private Sub nudNum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.Leave

    End Sub

    ''' <summary>
    ''' Decimal places for quantities are kept between 0 and 2. Setting nudNum.Value inside this
    ''' handler raises ValueChanged again, and that nested call finds the value in range. Both
    ''' quantity boxes are reformatted, the format string is rebuilt from both spinners and sent to
    ''' the parent, the grid row's decimals are reset and totals are refreshed. No ResetAll runs
    ''' here.
    ''' </summary>
    Private Sub nudNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNum.ValueChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        Dim iNum As Integer
        ' 小数点以下桁数設定
        iNum = CInt(nudNum.Value)

        ' 範囲外チェック、ベル鳴らし
        If iNum < 0 Then
            Beep()
            nudNum.Value = 0
            iNum = 0
        End If

        ' For example, a value of 3 beeps and is set back to 2 before any formatting.
        If iNum > 2 Then
            Beep()
            nudNum.Value = 2
            iNum = 2
        End If


        txtMitNum.Text = GetKingakuStringKeta(txtMitNum.Text, iNum)
        txtGenNum.Text = GetKingakuStringKeta(txtGenNum.Text, iNum)


        SetKetaFormatString(szgFormat, CInt(nudNum.Value), CInt(nudTanka.Value))

        With frmgMitMeisai
            .SetFormatString(igRowUp, szgFormat)

            ' 小数点以下桁数関連関数
            .SetDv1小数点以下桁数設定Row(igRowUp)

            ' 金額関連関数
            .金額更新後処理()

        End With

    End Sub

    ''' <summary>
    ''' Same clamping and flow as nudNum_ValueChanged, applied to the two price boxes.
    ''' </summary>
    Private Sub nudTanka_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTanka.ValueChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' 小数点以下桁数設定
        Dim iTanka As Integer
        ' 小数点以下桁数設定
        iTanka = CInt(nudTanka.Value)
        ' 範囲外チェック、ベル鳴らし
        If iTanka < 0 Then
            Beep()
            nudTanka.Value = 0
            iTanka = 0
        End If

        If iTanka > 2 Then
            Beep()
            nudTanka.Value = 2
            iTanka = 2
        End If

        txtMitTanka.Text = GetKingakuStringKeta(txtMitTanka.Text, iTanka)
        txtGenTanka.Text = GetKingakuStringKeta(txtGenTanka.Text, iTanka)

        ' データセット及び画面グリッドに設定
        SetKetaFormatString(szgFormat, CInt(nudNum.Value), CInt(nudTanka.Value))
        With frmgMitMeisai
            .SetFormatString(igRowUp, szgFormat)
            ' 小数点以下桁数関連関数
            .SetDv1小数点以下桁数設定Row(igRowUp)

            ' 金額関連関数
            .金額更新後処理()

        End With

    End Sub

    ''' <summary>
    ''' Only the hidden flag in szgFormat changes; no totals are refreshed and no reload runs.
    ''' </summary>
    Private Sub chkHidden_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHidden.CheckedChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' 値設定
        SetHiddenFormatString(szgFormat, chkHidden.Checked)

        With frmgMitMeisai
            ' フォーマット設定
            .SetFormatString(igRowUp, szgFormat)

        End With

    End Sub

    ''' <summary>
    ''' Uses the project's default frmFontMeisai instance, loads it for this record ID and the unit
    ''' font setting, and shows it modally. The other font buttons differ only in the FontSetting
    ''' value.
    ''' </summary>
    Private Sub btnUnitFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.UNIT)
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the help topic for the active tab: tanpyo.html for tab 0 and TanpyoRomu.html for tab
    ''' 1. Any other index opens nothing.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & "File/Dokuritu/tanpyo.html")
            Case 1
                Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & "File/Dokuritu/TanpyoRomu.html")
        End Select
    End Sub

    Private Sub btnMeishoFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMeishoFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.MEISHO)
        frm.ShowDialog()

    End Sub

    Private Sub btnKikakuFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKikakuFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.KIKAKU)
        frm.ShowDialog()

    End Sub

    Private Sub btnNumFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNumFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.SURYO)
        frm.ShowDialog()

    End Sub

    Private Sub btnTankaFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTankaFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.TANKA)
        frm.ShowDialog()

    End Sub

    Private Sub btnKingakuFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKingakuFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.KINGAKU)
        frm.ShowDialog()

    End Sub

    Private Sub btnBikoFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBikoFont.Click
        Dim frm As frmFontMeisai

        ' フォントプレビュー選択画面
        frm = frmFontMeisai

        frm.ResetAll(igMeisaiID, FontSetting.BIKO)
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' After an OK/Cancel confirmation, sends the current quantity and price decimal places to the
    ''' parent, which applies them to every row. This row's szgFormat is not rebuilt here.
    ''' </summary>
    Private Sub btnKetaAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKetaAll.Click
        If MsgBox("小数点以下桁数を全行に適用しますか？", MsgBoxStyle.OkCancel, "小数点以下桁数") = MsgBoxResult.Cancel Then Exit Sub

        Dim iNum As Integer = CInt(nudNum.Value)
        Dim iTanka As Integer = CInt(nudTanka.Value)

        With frmgMitMeisai
            .SetDv1小数点以下桁数設定All(iNum, iTanka)
        End With

    End Sub

    ''' <summary>
    ''' The miscellaneous-cost rate is kept between 0 and 500. For example, 600 beeps and becomes
    ''' 500; the nested ValueChanged then sees 500 and writes the same value. The rate goes into
    ''' szgFormat, the parent refreshes totals, and the form reloads.
    ''' </summary>
    Private Sub nudRate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRate.ValueChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' データセットに設定
        Dim iRate As Integer = CInt(nudRate.Value)

        ' 範囲外チェック、ベル鳴らし
        If iRate < 0 Then
            Beep()
            nudRate.Value = 0
            iRate = 0
        End If

        If iRate > 500 Then
            Beep()
            nudRate.Value = 500
            iRate = 500
        End If

        ' フォーマット文字生成
        SetZappiFormatString(szgFormat, CInt(nudRate.Value))
        With frmgMitMeisai
            .SetFormatString(igRowUp, szgFormat)

            ' 金額関連関数
            .金額更新後処理()

        End With

        ' データセットで更新してから、表示を更新
        ResetAll(igRowUp, igMeisaiID, frmgMitMeisai)

    End Sub

    Private Sub TabPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub

    ''' <summary>
    ''' 労務分単価を設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRomuSetTanka_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRomuSetTanka.Click
        ' 累計分単価を設定

        Dim szSQL As String
        szSQL = "SELECT * FROM tblMasRomuTanka WHERE Todo = @Todo AND Meisho = @Meisho"

        Dim cnCurrnt As SqlConnection = Nothing
        Dim cmCurrnt As SqlCommand
        Dim rtn As SqlDataReader = Nothing

        Try
            cnCurrnt = New SqlConnection(GetCnStringMitumori(bgServer))
            cmCurrnt = New SqlCommand(szSQL, cnCurrnt)
            cmCurrnt.Parameters.AddWithValue("@Todo", cmbTodo.Text)
            cmCurrnt.Parameters.AddWithValue("@Meisho", cmbRomuCat.Text)
            cnCurrnt.Open()
            rtn = cmCurrnt.ExecuteReader
            If rtn.Read Then
                txtRomuTanka0.Text = GetKingakuStringKeta(rtn("KingakuTanka"), 0)
                txtRomuTanka1.Text = GetKingakuStringKeta(rtn("KingakuGenka"), 0)
            End If
            rtn.Close()
            cnCurrnt.Close()

        Catch ex As Exception
            MsgBox("見積書明細レコード更新に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            If rtn IsNot Nothing Then rtn.Close()
            If cnCurrnt IsNot Nothing Then cnCurrnt.Close()
        End Try

        累計分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuTanka0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuTanka0.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reformats to 0 decimals on Leave. If the text changes, TextChanged fires and recomputes
    ''' again.
    ''' </summary>
    Private Sub txtRomuTanka0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuTanka0.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuTanka0.Text = GetKingakuStringKeta(txtRomuTanka0.Text, 0)


    End Sub

    ''' <summary>
    ''' Runs on every keystroke. The accumulated amounts are computed first because the totals read
    ''' them, the totals and profit are written to the parent and tblMeisaiTmp, the parent's
    ''' dependent totals are refreshed and the change is flagged in both forms.
    ''' </summary>
    Private Sub txtRomuTanka0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuTanka0.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        累計分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuTanka1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuTanka1.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Cost price box; same formatting as the estimate price box.
    ''' </summary>
    Private Sub txtRomuTanka1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuTanka1.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuTanka1.Text = GetKingakuStringKeta(txtRomuTanka1.Text, 0)
    End Sub

    ''' <summary>
    ''' Same per-keystroke sequence as txtRomuTanka0_TextChanged, triggered from the cost side.
    ''' </summary>
    Private Sub txtRomuTanka1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuTanka1.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        累計分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuAddTanka0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuAddTanka0.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    Private Sub txtRomuAddTanka0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddTanka0.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuAddTanka0.Text = GetKingakuStringKeta(txtRomuAddTanka0.Text, 0)


    End Sub

    ''' <summary>
    ''' The additional part uses 追加分金額更新 in place of 累計分金額更新 and otherwise follows the same
    ''' per-keystroke sequence.
    ''' </summary>
    Private Sub txtRomuAddTanka0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddTanka0.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        追加分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuAddTanka1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuAddTanka1.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    Private Sub txtRomuAddTanka1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddTanka1.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuAddTanka1.Text = GetKingakuStringKeta(txtRomuAddTanka1.Text, 0)
    End Sub

    Private Sub txtRomuAddTanka1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddTanka1.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        追加分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuAddBugake0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuAddBugake0.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' 歩掛 boxes are formatted with 3 decimal places, unlike the 0 used for prices and amounts.
    ''' </summary>
    Private Sub txtRomuAddBugake0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddBugake0.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuAddBugake0.Text = GetKingakuStringKeta(txtRomuAddBugake0.Text, 3)
    End Sub

    Private Sub txtRomuAddBugake0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddBugake0.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        追加分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtRomuAddBugake1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRomuAddBugake1.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    Private Sub txtRomuAddBugake1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddBugake1.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' フォーマットの切る
        txtRomuAddBugake1.Text = GetKingakuStringKeta(txtRomuAddBugake1.Text, 3)
    End Sub

    Private Sub txtRomuAddBugake1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRomuAddBugake1.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        追加分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    ''' <summary>
    ''' Same master lookup as btnRomuSetTanka_Click, but the result goes into the additional price
    ''' boxes and the additional amounts are recalculated.
    ''' </summary>
    Private Sub btnRomuAddSetTanka_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRomuAddSetTanka.Click
        ' 追加分単価を設定

        Dim szSQL As String
        szSQL = "SELECT * FROM tblMasRomuTanka WHERE Todo = @Todo AND Meisho = @Meisho"

        Dim cnCurrnt As SqlConnection = Nothing
        Dim cmCurrnt As SqlCommand
        Dim rtn As SqlDataReader = Nothing

        Try
            cnCurrnt = New SqlConnection(GetCnStringMitumori(bgServer))
            cmCurrnt = New SqlCommand(szSQL, cnCurrnt)
            cmCurrnt.Parameters.AddWithValue("@Todo", cmbTodo.Text)
            cmCurrnt.Parameters.AddWithValue("@Meisho", cmbRomuCat.Text)
            cnCurrnt.Open()
            rtn = cmCurrnt.ExecuteReader
            If rtn.Read Then
                txtRomuAddTanka0.Text = GetKingakuStringKeta(rtn("KingakuTanka"), 0)
                txtRomuAddTanka1.Text = GetKingakuStringKeta(rtn("KingakuGenka"), 0)
            End If
            rtn.Close()
            cnCurrnt.Close()

        Catch ex As Exception
            MsgBox("見積書明細レコード更新に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            If rtn IsNot Nothing Then rtn.Close()
            If cnCurrnt IsNot Nothing Then cnCurrnt.Close()
        End Try

        追加分金額更新()
        労務費合計粗利更新()

        ' 金額関連関数
        frmgMitMeisai.金額更新後処理()

        変更あり(True)

    End Sub

    Private Sub txtMitBugake_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMitBugake.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The estimate 歩掛 is written by record ID through UpdateRomuMitBugake rather than through the
    ''' parent row, then the parent refreshes its totals. There is no reload, and bgChg stays True.
    ''' </summary>
    Private Sub txtMitBugake_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitBugake.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 歩掛チェック
            If Len(txtMitBugake.Text) <> 0 AndAlso IsNumeric(txtMitBugake.Text) = False Then
                Beep()
                txtMitBugake.Text = "0"
            End If

            ' 小数点以下桁数設定
            txtMitBugake.Text = GetKingakuStringKeta(txtMitBugake.Text, 3)

            ' 見積歩掛設定
            UpdateRomuMitBugake(igMeisaiID, Nzd(txtMitBugake.Text))

            ' 金額関連関数
            frmgMitMeisai.金額更新後処理()

        End If

    End Sub

    Private Sub txtMitBugake_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMitBugake.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない
        ' 値変更あり
        bgChg = True

    End Sub

    Private Sub txtGenBugake_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGenBugake.KeyPress
        If e.KeyChar = vbCr Then
            Me.SelectNextControl(sender, True, True, True, True)
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Cost counterpart of txtMitBugake_Leave, writing through UpdateRomuGenBugake.
    ''' </summary>
    Private Sub txtGenBugake_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenBugake.Leave
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If bgChg = True Then

            ' 歩掛チェック
            If Len(txtGenBugake.Text) <> 0 AndAlso IsNumeric(txtGenBugake.Text) = False Then
                Beep()
                txtGenBugake.Text = "0"
            End If

            ' 小数点以下桁数設定
            txtGenBugake.Text = GetKingakuStringKeta(txtGenBugake.Text, 3)

            ' 原価歩掛設定
            UpdateRomuGenBugake(igMeisaiID, Nzd(txtGenBugake.Text))

            ' 金額関連関数
            frmgMitMeisai.金額更新後処理()

        End If

    End Sub

    Private Sub txtGenBugake_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGenBugake.TextChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        ' 値変更あり
        bgChg = True

    End Sub

    ''' <summary>
    ''' Moving to the labour tab on a non-labour row is undone. bgInitEnd is cleared around the
    ''' reset so the change back to tab 0 does not re-enter this check, and a message explains why.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If bgInitEnd = False Then Exit Sub          ' 関数での初期値設定の場合、処理を行わない

        If igCategory <> EM_CATEGORY_ROMU Then
            bgInitEnd = False
            TabControl1.SelectedIndex = 0
            MsgBox("労務費行でないと、選択できません。", MsgBoxStyle.Information, "労務費")
            bgInitEnd = True
        End If


    End Sub

End Class
