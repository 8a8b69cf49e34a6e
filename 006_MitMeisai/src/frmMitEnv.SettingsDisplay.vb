' Loads module-level settings (the ig*, bg* and szg* values) into the controls of the environment
' form, and copies them back out again. Each 表示 routine fills a list or grid and selects the
' stored value. The matching 取得 routine reads the controls back into the same globals, so the
' display call has to run first. The font tab fills two grids from per-estimate Shift_JIS ini
' files. The first-page routine fills its controls from the ModStdLayout lookups for the current
' print layout.
Imports System.io
Imports System.Text
Imports MitMeisai.ModFont
Imports MitMeisai.ModLayNo
Imports MitMeisai.ModStdYosiki


Partial Public Class frmMitEnv
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the six-row level grid, where row n holds level n. Its Format cell shows the
    ''' layout-number format for that level. 全般設定取得 later reads rows 0 to 5 of this grid by index,
    ''' so the row count and order here must stay as they are.
    ''' </summary>
    Private Sub SetDvNo()
        SetCmbLayNo()
        With DvNo
            .ColumnCount = 2
            .Columns(0).Name = "Kaiso"
            .Columns(1).Name = "Format"
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(0).HeaderText = "階層"
            .Columns(1).HeaderText = "番号様式"
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).Width = 60
            ' The Format column takes whatever width the 60-pixel level column leaves, so together
            ' the two columns fill the grid. For example, a 300-pixel grid gives a 240-pixel
            ' Format column.
            .Columns(1).Width = .Width - .Columns(0).Width
            .Columns(0).ReadOnly = True
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
            .AllowUserToAddRows = False
            .ScrollBars = ScrollBars.Vertical
            '整列不可
            Dim i As Integer = 0
            For i = 0 To .ColumnCount - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            .Rows.Clear()

            Dim r1() As String
            Dim r2() As String
            Dim r3() As String
            Dim r4() As String
            Dim r5() As String
            Dim r6() As String
            ' Levels 1 to 6 map to igRowNoFmt0 to igRowNoFmt5 in order. Each stored index is
            ' turned into its display string here, and 全般設定取得 turns it back into an index with
            ' GetLayNoFormatIndexFromStr.
            r1 = New String() {"1", GetLayNoFormatFromIndex(igRowNoFmt0)}
            r2 = New String() {"2", GetLayNoFormatFromIndex(igRowNoFmt1)}
            r3 = New String() {"3", GetLayNoFormatFromIndex(igRowNoFmt2)}
            r4 = New String() {"4", GetLayNoFormatFromIndex(igRowNoFmt3)}
            r5 = New String() {"5", GetLayNoFormatFromIndex(igRowNoFmt4)}
            r6 = New String() {"6", GetLayNoFormatFromIndex(igRowNoFmt5)}

            .Rows.Add(r1)
            .Rows.Add(r2)
            .Rows.Add(r3)
            .Rows.Add(r4)
            .Rows.Add(r5)
            .Rows.Add(r6)
            ' Focus starts on the first level's format. Its value, and the on-screen rectangle of
            ' cell (column 1, row 0), are passed to DispCmbLayNo. The last argument is False.
            .CurrentCell = .Rows(0).Cells("Format")
            Dim s As String = DvNo.Rows(0).Cells("Format").Value.ToString
            DispCmbLayNo(s, DvNo.GetCellDisplayRectangle(1, 0, True), False)
            DvNo.CurrentCell.ReadOnly = True
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

        End With

        Me.chkAutoNo.Checked = bgRowNoAuto
        Me.chkSetShiftAuto.Checked = bgSetShiftAuto

    End Sub

    ''' <summary>
    ''' Fills the general tab from the globals. It must run before 全般設定取得, which reads the controls
    ''' and the DvNo rows this routine sets up.
    ''' </summary>
    Private Sub 全般設定表示()
        Dim i As Integer
        With Me.cmbMeisho
            .Items.Clear()
            .Items.Add("名称と規格を縦に並べる（それぞれ１行）")
            .Items.Add("名称と規格を横に並べる")
            .Items.Add("名称のみ使用")
            ' igMeishoKikaku is stored 1-based against these three entries. For example, 2 selects
            ' the side-by-side entry at index 1. A stored 0 or a value above 3 gives an index
            ' outside the list.
            .SelectedIndex = igMeishoKikaku - 1
        End With

        SetDvNo()

        '工事件名を表示するかどうか
        chkKojiYosiki.Checked = bgKoji

        i = 0
        With Me.dudTopLayer
            .Items.Clear()
            ' The list runs from 5 down to 0, so the item for value v sits at index 5 - v. For
            ' example, igMinLayer = 2 selects index 3, whose text is "2".
            For i = 5 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            .SelectedIndex = 5 - igMinLayer
        End With

        With Me.dudShiftCount
            .Items.Clear()
            For i = 20 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            ' The same descending layout is used for 0 to 20. igShiftCount = 4 selects index 16.
            ' Values outside 0 to 20 fall outside the list.
            .SelectedIndex = 20 - igShiftCount
        End With

        With Me.dudKikakuShiftCount
            .Items.Clear()
            For i = 20 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            .SelectedIndex = 20 - igKikakuShiftCount
        End With

        ' If igTaxKubun matches neither constant, neither radio button is set here. 全般設定取得 then
        ' stores TAXKUBUN_IN, because it treats anything other than rbTaxOut as inclusive.
        Select Case igTaxKubun
            Case TAXKUBUN_OUT
                Me.rbTaxOut.Checked = True
            Case TAXKUBUN_IN
                Me.rbTaxIn.Checked = True
        End Select

        With Me.dudTaxRate
            .Items.Clear()
            For i = 20 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            ' Tax rate is a whole number from 0 to 20. For example, 10 selects index 10, which
            ' displays "10".
            .SelectedIndex = 20 - igTaxRate
        End With

        With Me.cmbTaxDecimal
            .Items.Clear()
            .Items.Add("切り捨て")
            .Items.Add("四捨五入")
            .Items.Add("切り上げ")
            ' igTaxDecimal is 1-based in the order truncate, round, round up. igHasuDecimal and
            ' igTankaNo below use the same offset.
            .SelectedIndex = igTaxDecimal - 1
        End With

        With Me.cmbTanka
            .Items.Clear()
            .Items.Add("単価1")
            .Items.Add("単価2")
            .Items.Add("単価3")
            .SelectedIndex = igTankaNo - 1
        End With

        With Me.cmbHasuDecimal
            .Items.Clear()
            .Items.Add("切り捨て")
            .Items.Add("四捨五入")
            .Items.Add("切り上げ")
            .SelectedIndex = igHasuDecimal - 1
        End With

    End Sub

    ''' <summary>
    ''' Copies the general tab back into the globals. This is the reverse of 全般設定表示, and each
    ''' 1-based value is restored as SelectedIndex + 1.
    ''' </summary>
    Private Sub 全般設定取得()

        ' Guarded so the global is written only when the selection actually differs.
        If igMeishoKikaku <> Me.cmbMeisho.SelectedIndex + 1 Then
            igMeishoKikaku = Me.cmbMeisho.SelectedIndex + 1
        End If

        bgKoji = Me.chkKojiYosiki.Checked

        ' DvNo must still hold the six rows from SetDvNo. Row n's Format text is converted back to
        ' the index stored for level n + 1.
        igRowNoFmt0 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(0).Cells("Format").Value)
        igRowNoFmt1 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(1).Cells("Format").Value)
        igRowNoFmt2 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(2).Cells("Format").Value)
        igRowNoFmt3 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(3).Cells("Format").Value)
        igRowNoFmt4 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(4).Cells("Format").Value)
        igRowNoFmt5 = GetLayNoFormatIndexFromStr(Me.DvNo.Rows(5).Cells("Format").Value)

        If Me.chkAutoNo.Checked = True Then
            bgRowNoAuto = True
        Else
            bgRowNoAuto = False
        End If
        ' The grid numbers its rows by bgSetItemNo, which the editor loads from the same RowNoAuto.
        bgSetItemNo = bgRowNoAuto

        If Me.rbTaxOut.Checked Then
            igTaxKubun = TAXKUBUN_OUT
        Else
            igTaxKubun = TAXKUBUN_IN
        End If

        ' The DomainUpDown's text, such as "10", is converted to the integer global. The same
        ' applies to the shift counts below.
        igTaxRate = Me.dudTaxRate.Text
        igTaxDecimal = Me.cmbTaxDecimal.SelectedIndex + 1

        ' The layer depth is reset on the main form only when the top layer actually changes. An
        ' unchanged value does not trigger the reset.
        If igMinLayer <> Nz(Me.dudTopLayer.Text) Then
            igMinLayer = Nz(Me.dudTopLayer.Text)
            frmgMitMeisai.ResetLayDepthAbsolute()
        End If

        If Me.chkSetShiftAuto.Checked = True Then
            bgSetShiftAuto = True
        Else
            bgSetShiftAuto = False
        End If

        igShiftCount = Me.dudShiftCount.Text
        igKikakuShiftCount = dudKikakuShiftCount.Text
        igTankaNo = Me.cmbTanka.SelectedIndex + 1
        igHasuDecimal = Me.cmbHasuDecimal.SelectedIndex + 1

    End Sub

    ''' <summary>
    ''' Checks chkSep and renames the fourth tab, index 3, to match. With separate first-page
    ''' printing the tab is titled as the first page; otherwise it is titled as the print layout.
    ''' </summary>
    Private Sub SetPrnSep(ByVal bPrnSep12 As Boolean)
        If bPrnSep12 Then
            chkSep.Checked = True
            tabCtl.TabPages(3).Text = "1ﾍﾟｰｼﾞ目"
        Else
            chkSep.Checked = False
            tabCtl.TabPages(3).Text = "印刷ﾚｲｱｳﾄ"
        End If

    End Sub

    ''' <summary>
    ''' Fills the print tab from the globals. 印刷設定取得 reads the same controls back.
    ''' </summary>
    Private Sub 印刷設定表示()
        SetPrnSep(bgPrnSep12)
        chkFontSetInd.Checked = bgFontSetInd

        chkSameYosiki.Checked = bgSameYosiki

        '数量負号付加
        Me.cmbMinus.Items.Clear()
        Me.cmbMinus.Items.Add("-")
        Me.cmbMinus.Items.Add("△")
        Me.cmbMinus.Items.Add("▲")
        ' An unmatched szgMinusChar leaves no item selected after the Clear. 印刷設定取得 then stores
        ' the combo's Text as it stands, rather than one of the three marks.
        Select Case szgMinusChar
            Case "-"
                Me.cmbMinus.SelectedIndex = 0
            Case "△"
                Me.cmbMinus.SelectedIndex = 1
            Case "▲"
                Me.cmbMinus.SelectedIndex = 2
        End Select
        '金額を赤くする
        Me.chkMinusKingaku.Checked = bgMinusKingakuAka

        Me.cmbTaxFmt.Items.Clear()
        Me.cmbTaxFmt.Items.Add("\1,234.-")
        Me.cmbTaxFmt.Items.Add("\1,234")
        Me.cmbTaxFmt.Items.Add("1,234")
        ' Each of the three total-format combos maps a PRNGOUKEI constant to indexes 0, 1 and 2.
        ' 印刷設定取得 writes back SelectedIndex + 1, so the round trip holds when those constants are
        ' 1, 2 and 3 in this order.
        Select Case igGoukeiTaxFmt
            Case PRNGOUKEI_YENBAR
                Me.cmbTaxFmt.SelectedIndex = 0
            Case PRNGOUKEI_YEN
                Me.cmbTaxFmt.SelectedIndex = 1
            Case PRNGOUKEI_NONE
                Me.cmbTaxFmt.SelectedIndex = 2
        End Select


        Me.cmbGoukeiNoTaxFmt.Items.Clear()
        Me.cmbGoukeiNoTaxFmt.Items.Add("\1,234.-")
        Me.cmbGoukeiNoTaxFmt.Items.Add("\1,234")
        Me.cmbGoukeiNoTaxFmt.Items.Add("1,234")
        Select Case igGoukeiKingakuNoTaxFmt
            Case PRNGOUKEI_YENBAR
                Me.cmbGoukeiNoTaxFmt.SelectedIndex = 0
            Case PRNGOUKEI_YEN
                Me.cmbGoukeiNoTaxFmt.SelectedIndex = 1
            Case PRNGOUKEI_NONE
                Me.cmbGoukeiNoTaxFmt.SelectedIndex = 2
        End Select


        Me.cmbGoukeiTaxFmt.Items.Clear()
        Me.cmbGoukeiTaxFmt.Items.Add("\1,234.-")
        Me.cmbGoukeiTaxFmt.Items.Add("\1,234")
        Me.cmbGoukeiTaxFmt.Items.Add("1,234")
        Select Case igGoukeiKingakuTaxFmt
            Case PRNGOUKEI_YENBAR
                Me.cmbGoukeiTaxFmt.SelectedIndex = 0
            Case PRNGOUKEI_YEN
                Me.cmbGoukeiTaxFmt.SelectedIndex = 1
            Case PRNGOUKEI_NONE
                Me.cmbGoukeiTaxFmt.SelectedIndex = 2
        End Select

    End Sub


    ''' <summary>
    ''' Copies the print tab back into the globals.
    ''' </summary>
    Private Sub 印刷設定取得()
        '1ページ目
        bgPrnSep12 = Me.chkSep.Checked
        bgFontSetInd = Me.chkFontSetInd.Checked
        bgSameYosiki = Me.chkSameYosiki.Checked

        bgMinusKingakuAka = Me.chkMinusKingaku.Checked
        ' The minus sign is stored as the displayed character itself, not as an index, and 印刷設定表示
        ' matches it by that text.
        szgMinusChar = Me.cmbMinus.Text

        igGoukeiTaxFmt = Me.cmbTaxFmt.SelectedIndex + 1
        igGoukeiKingakuNoTaxFmt = Me.cmbGoukeiNoTaxFmt.SelectedIndex + 1
        igGoukeiKingakuTaxFmt = Me.cmbGoukeiTaxFmt.SelectedIndex + 1

    End Sub

    ''' <summary>
    ''' Fills the font choice combos, then the cover-font grid and the detail-font grid.
    ''' </summary>
    Private Sub フォント設定表示()
        SetCmbFnt()
        DispDvFntHyo()

        DispDvFntMei()

    End Sub

    ''' <summary>
    ''' Fills the fixed choices for font name, style, size (6 to 15 points in ascending order) and
    ''' alignment. No item is selected here.
    ''' </summary>
    Private Sub SetCmbFnt()
        Dim i As Integer

        With Me.cmbFntName
            .Items.Clear()
            .Items.Add("明朝")
            .Items.Add("ゴシック")
        End With

        With Me.cmbFntStyle
            .Items.Clear()
            .Items.Add("標準")
            .Items.Add("太字")
        End With

        With Me.cmbFntSize
            .Items.Clear()
            i = 0
            For i = 6 To 15
                .Items.Add(i.ToString)
            Next
        End With
        With Me.cmbFntAlign
            .Items.Clear()
            .Items.Add("左寄せ")
            .Items.Add("中央")
            .Items.Add("右寄せ")
        End With
    End Sub

    ''' <summary>
    ''' Sets up the five-column cover-font grid, then fills it from the cover font ini file for the
    ''' current igMitID. The file holds one row per section, as shown in the reading loop below.
    ''' </summary>
    Private Sub DispDvFntHyo()
        Dim i As Integer = 0
        Dim j As Integer = 0

        With Me.DvFntHyo
            '列の数（ふつうは実データの項目数よりも大きくする）
            .ColumnCount = 5

            '列のヘッダーの名前を指定
            .Columns(0).Name = "Element"
            .Columns(1).Name = "FntName"
            .Columns(2).Name = "FntStyle"
            .Columns(3).Name = "FntSize"
            .Columns(4).Name = "FntAlign"

            '各列のセルのスタイルを設定する
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

            '列のヘッダーのテキストを指定する
            .Columns(0).HeaderText = "項目名"
            .Columns(1).HeaderText = "種類"
            .Columns(2).HeaderText = "ｽﾀｲﾙ"
            .Columns(3).HeaderText = "ｻｲｽﾞ"
            .Columns(4).HeaderText = "位置"

            '各列のヘッダーのスタイルを設定する
            i = 0
            For i = 0 To 4
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            .Columns(0).Width = 70

            ' The remaining width is split four ways, and "/" yields a Double that is rounded into
            ' the Integer. For example, a 400-pixel grid gives (400 - 70) / 4 = 82.5, which rounds
            ' to 82. The columns are then 82, 72, 67 and 107 pixels; the adjustments cancel, so
            ' they still total 328.
            j = (.Width - .Columns(0).Width) / 4
            For i = 1 To 4
                Select Case i
                    Case 1
                        .Columns(i).Width = j
                    Case 2
                        .Columns(i).Width = j - 10
                    Case 3
                        .Columns(i).Width = j - 15
                    Case 4
                        .Columns(i).Width = j + 25
                    Case Else
                        .Columns(i).Width = j
                End Select
            Next

            ''セルを編集不可
            .Columns(0).ReadOnly = True

            '行ヘッダーを表示しない
            .RowHeadersVisible = False
            '全体を選択可能にする
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            '１つのセルだけ選択可能
            .MultiSelect = False

            '行の追加「false」
            .AllowUserToAddRows = False

            '行が多い時にはスクロールバーを表示する
            .ScrollBars = ScrollBars.Vertical

            'ユーザーによる並び替えを禁止
            Dim iCol As Integer = 0
            For iCol = 0 To .ColumnCount - 1
                .Columns(iCol).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End With

        Dim T_szSeqFname As String
        T_szSeqFname = GetFntHyoIniFname(ModVariable.igMitID)

        ' A missing file shows a notice and returns before Rows.Clear. Any rows already in the
        ' grid stay as they were.
        If Not System.IO.File.Exists(T_szSeqFname) Then
            MsgBox("表紙部ﾌｫﾝﾄが見つかりません", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim T_dstream As StreamReader
        Dim T_szLine As String
        Dim T_szelName As String
        Dim T_szFntName As String
        Dim T_szFntStyle As String
        Dim T_szFntSize As String
        Dim T_szFntAlign As String

        Dim T_DataRowStr() As String

        ' The font files are ini files, written through the ini API in Shift_JIS (the ANSI code page
        ' of a Japanese Windows; Mono's default encoding is UTF-8).
        T_dstream = New StreamReader(T_szSeqFname, Encoding.GetEncoding("Shift_JIS"))
        T_szLine = ""

        With DvFntHyo
            .Rows.Clear()
            ' The Finally block closes the reader even when reading or Rows.Add throws.
            Try
                ' Each section is expected as a "[name]" line followed by exactly four lines in
                ' the order FntName, FntStyle, FntSize, FntAlign. Lines outside a section header
                ' are ignored. If the file ends partway through a section, reading stops and no
                ' partial row is added.
                Do
                    T_szLine = T_dstream.ReadLine
                    If T_szLine Is Nothing Then
                        Exit Do
                    End If
                    ' Empty lines are skipped; any other line is checked for a leading "[".
                    If T_szLine.Length > 0 AndAlso StrComp(T_szLine.Substring(0, 1), "[") = 0 Then
                        ' The section name drops the first and last characters. For example,
                        ' "[Title]" (7 characters) gives Substring(1, 5) = "Title", so the "]" has
                        ' to be the final character.
                        T_szelName = T_szLine.Substring(1, T_szLine.Length - 2)
                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        ' A line whose key is not the expected one yields an empty cell rather
                        ' than a skipped row. The order of the keys therefore matters.
                        T_szFntName = GetValFromLine(T_szLine, "FntName")

                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntStyle = GetValFromLine(T_szLine, "FntStyle")

                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntSize = GetValFromLine(T_szLine, "FntSize")

                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntAlign = GetValFromLine(T_szLine, "FntAlign")

                        T_DataRowStr = {T_szelName, T_szFntName, T_szFntStyle, T_szFntSize, T_szFntAlign}
                        .Rows.Add(T_DataRowStr)

                    End If
                Loop
            Finally
                '閉じる
                T_dstream.Close()
            End Try
            ' The header and every loaded row get a 7-point MS Gothic font, applied after loading
            ' so it covers the rows just added.
            .ColumnHeadersDefaultCellStyle.Font = New Font("ＭＳ ゴシック", 7, FontStyle.Regular)
            For i = 0 To .Rows.Count - 1
                .Rows(i).DefaultCellStyle.Font = New Font("ＭＳ ゴシック", 7, FontStyle.Regular)
            Next
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

        End With

    End Sub

    ''' <summary>
    ''' Returns the text after the key and one more character. For example, "FntName=明朝" (10
    ''' characters) with key "FntName" (7 characters) gives Substring(8, 2) = "明朝". The separator
    ''' character is skipped without being checked. A line whose start is not the key yields "".
    ''' </summary>
    Private Function GetValFromLine(ByVal szLine As String, ByVal szElName As String) As String
        Dim T_szFName As String
        If StrComp(szLine.Substring(0, szElName.Length), szElName) = 0 Then
            T_szFName = szLine.Substring(szElName.Length + 1, szLine.Length - szElName.Length - 1)
        Else
            T_szFName = ""
        End If

        Return T_szFName

    End Function
    ''' <summary>
    ''' Builds the same kind of grid for the detail fonts, with four columns and no alignment
    ''' column. It reads sections of three value lines from the detail font ini file, with the same
    ''' rules for missing files, truncated sections and mismatched keys as DispDvFntHyo.
    ''' </summary>
    Private Sub DispDvFntMei()
        Dim i As Integer = 0
        Dim j As Integer = 0

        With Me.DvFntMei
            '列の数（ふつうは実データの項目数よりも大きくする）
            .ColumnCount = 4

            '列のヘッダーの名前を指定
            .Columns(0).Name = "Element"
            .Columns(1).Name = "FntName"
            .Columns(2).Name = "FntStyle"
            .Columns(3).Name = "FntSize"

            '各列のセルのスタイルを設定する
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            '列のヘッダーのテキストを指定する
            .Columns(0).HeaderText = "項目名"
            .Columns(1).HeaderText = "種類"
            .Columns(2).HeaderText = "ｽﾀｲﾙ"
            .Columns(3).HeaderText = "ｻｲｽﾞ"

            '各列のヘッダーのスタイルを設定する
            i = 0
            For i = 0 To 3
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            .Columns(0).Width = 70

            ' The three value columns share the remaining width equally. For example, a 400-pixel
            ' grid gives (400 - 70) / 3 = 110 pixels each.
            j = (.Width - .Columns(0).Width) / 3
            For i = 1 To 3
                .Columns(i).Width = j
            Next

            '''セルを編集不可
            .Columns(0).ReadOnly = True

            '行ヘッダーを表示しない
            .RowHeadersVisible = False
            '全体を選択可能にする
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            '１つのセルだけ選択可能
            .MultiSelect = False

            '行の追加「false」
            .AllowUserToAddRows = False

            '行が多い時にはスクロールバーを表示する
            .ScrollBars = ScrollBars.Vertical

            'ユーザーによる並び替えを禁止
            Dim iCol As Integer = 0
            For iCol = 0 To .ColumnCount - 1
                .Columns(iCol).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End With

        Dim T_szSeqFname As String
        T_szSeqFname = GetFntMeiIniFname(ModVariable.igMitID)

        If Not System.IO.File.Exists(T_szSeqFname) Then
            MsgBox("明細部ﾌｫﾝﾄが見つかりません", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim T_dstream As StreamReader
        Dim T_szLine As String
        Dim T_szelName As String
        Dim T_szFntName As String
        Dim T_szFntStyle As String
        Dim T_szFntSize As String

        Dim T_DataRowStr() As String

        T_dstream = New StreamReader(T_szSeqFname, Encoding.GetEncoding("Shift_JIS"))
        T_szLine = ""

        With DvFntMei
            .Rows.Clear()
            Try
                Do
                    T_szLine = T_dstream.ReadLine
                    If T_szLine Is Nothing Then
                        Exit Do
                    End If
                    ' Empty lines are skipped by the length test before the first character is
                    ' taken.
                    If T_szLine.Length > 0 AndAlso StrComp(T_szLine.Substring(0, 1), "[") = 0 Then
                        T_szelName = T_szLine.Substring(1, T_szLine.Length - 2)
                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntName = GetValFromLine(T_szLine, "FntName")

                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntStyle = GetValFromLine(T_szLine, "FntStyle")

                        T_szLine = T_dstream.ReadLine
                        If T_szLine Is Nothing Then
                            Exit Do
                        End If
                        T_szFntSize = GetValFromLine(T_szLine, "FntSize")

                        ' Rows here have four cells to match the column count set above.
                        T_DataRowStr = {T_szelName, T_szFntName, T_szFntStyle, T_szFntSize}
                        .Rows.Add(T_DataRowStr)

                    End If
                Loop
            Finally
                '閉じる
                T_dstream.Close()
            End Try
            .ColumnHeadersDefaultCellStyle.Font = New Font("ＭＳ ゴシック", 7, FontStyle.Regular)
            For i = 0 To .Rows.Count - 1
                .Rows(i).DefaultCellStyle.Font = New Font("ＭＳ ゴシック", 7, FontStyle.Regular)
            Next
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

        End With

    End Sub

    ''' <summary>
    ''' Margin lists run from 1000 down to 0, so margin m sits at index 1000 - m. For example, 25
    ''' selects index 975. Margins outside 0 to 1000 fall outside the list.
    ''' </summary>
    Private Sub SetDudMargin(ByRef dud1 As DomainUpDown, ByVal iMargin As Integer)
        Dim i As Integer = 0
        With dud1
            .Items.Clear()
            For i = 1000 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            .SelectedIndex = 1000 - iMargin
        End With
    End Sub

    ''' <summary>
    ''' Row-number lists run from 99 down to 0, and the second argument is the value itself. For
    ''' example, 3 selects index 96, which shows "3".
    ''' </summary>
    Private Sub SetDudRowNum(ByRef dud1 As DomainUpDown, ByVal iSelIndex As Integer)
        Dim i As Integer = 0
        With dud1
            .Items.Clear()
            For i = 99 To 0 Step -1
                .Items.Add(i.ToString)
            Next
            .SelectedIndex = 99 - iSelIndex
        End With
    End Sub

    ''' <summary>
    ''' Unlike the DomainUpDown helpers, the list helpers take the index directly: 0 is cover, 1 is
    ''' cover/detail, and 2 is detail.
    ''' </summary>
    Private Sub SetLstHm(ByRef lst1 As ListBox, ByVal iSelIndex As Integer)
        With lst1
            .Items.Clear()
            .Items.Add("表紙")
            .Items.Add("表紙/明細")
            .Items.Add("明細")
            .SelectedIndex = iSelIndex
        End With
    End Sub

    Private Sub SetLstSize(ByRef lst1 As ListBox, ByVal iSelIndex As Integer)
        With lst1
            .Items.Clear()
            .Items.Add("A4")
            .Items.Add("B5")
            .SelectedIndex = iSelIndex
        End With
    End Sub

    Private Sub SetLstHoko(ByRef lst1 As ListBox, ByVal iSelIndex As Integer)
        With lst1
            .Items.Clear()
            .Items.Add("縦")
            .Items.Add("横")
            .SelectedIndex = iSelIndex
        End With
    End Sub

    ''' <summary>
    ''' Six colour entries, indexes 0 to 5, with the last meaning none. The index comes from
    ''' GetStdColorIndex unchanged.
    ''' </summary>
    Private Sub SetLstColor(ByRef lst1 As ListBox, ByVal iSelIndex As Integer)
        With lst1
            .Items.Clear()
            .Items.Add("ｸﾞﾚｲ")
            .Items.Add("緑")
            .Items.Add("ｸﾘｰﾑ")
            .Items.Add("青")
            .Items.Add("ﾋﾟﾝｸ")
            .Items.Add("無")
            .SelectedIndex = iSelIndex
        End With

    End Sub

    ''' <summary>
    ''' Page-number modes at indexes 0 to 2: none, page number, and page number over total pages.
    ''' </summary>
    Private Sub SetCmbPageNo(ByRef cmb1 As ComboBox, ByVal iSelIndex As Integer)
        With cmb1
            .Items.Clear()
            .Items.Add("ﾍﾟｰｼﾞ番号なし")
            .Items.Add("ﾍﾟｰｼﾞ番号")
            .Items.Add("ﾍﾟｰｼﾞ番号/総ﾍﾟｰｼﾞ数")
            .SelectedIndex = iSelIndex
        End With

    End Sub

    ''' <summary>
    ''' Fills the first-page layout controls from ModStdLayout for igPrnLayoutNo1. iIndex1 is used
    ''' only when the layout is neither standard nor registered, as the index into cmbUser1.
    ''' </summary>
    Private Sub 一ページ目設定表示(ByVal iIndex1 As Integer)
        '1枚目
        '工事名表示ﾁｪｯｸﾎﾞｯｸｽ
        If ModStdLayout.GetStdKoji(igPrnLayoutNo1) Then
            ' Koji checkbox mirrors GetStdKoji for the current first-page layout.
            chkKoji.Checked = True
        Else
            chkKoji.Checked = False
        End If

        '1行目番号
        Me.SetDudRowNum(dudRow1, ModStdLayout.GetStdNumRow(ModVariable.igPrnLayoutNo1))

        '備考行ﾁｪｯｸﾎﾞｯｸｽ
        If ModStdLayout.GetStdBiko(ModVariable.igPrnLayoutNo1) Then
            chkBiko1.Checked = True
        Else
            chkBiko1.Checked = False
        End If

        'ﾘｽﾄﾎﾞｯｸｽ表紙/明細
        SetLstHm(lstHM1, ModStdLayout.GetStdHMIndex(ModVariable.igPrnLayoutNo1))
        'ﾘｽﾄﾎﾞｯｸｽ用紙
        SetLstSize(lstSize1, ModStdLayout.GetStdSizeIndex(ModVariable.igPrnLayoutNo1))
        'ﾘｽﾄﾎﾞｯｸｽ方向
        SetLstHoko(lstHoko1, ModStdLayout.GetStdHokoIndex(ModVariable.igPrnLayoutNo1))
        'ﾘｽﾄﾎﾞｯｸｽ色
        SetLstColor(lstColor1, ModStdLayout.GetStdColorIndex(ModVariable.igPrnLayoutNo1))
        'ＣＢＯﾍﾟｰｼﾞ番号
        SetCmbPageNo(cmbPageNo1, ModStdLayout.GetStdPageNoIndex(ModVariable.igPrnLayoutNo1))

        '標準様式をデフォルト
        If ModStdLayout.IsStdFormat(ModVariable.igPrnLayoutNo1) Then
            ' A standard format selects the standard radio button, resets the user list to its
            ' first entry when it has one, and locks the list.
            rbYosi1.Checked = True
            If cmbUser1.Items.Count > 0 Then
                cmbUser1.SelectedIndex = 0
            End If
            cmbUser1.Enabled = False
        ElseIf ModStdLayout.IsRegistFormat(ModVariable.igPrnLayoutNo1) Then
            ' A registered format also resets and locks the user list, but leaves both radio
            ' buttons as they were.
            If cmbUser1.Items.Count > 0 Then
                cmbUser1.SelectedIndex = 0
            End If
            cmbUser1.Enabled = False
        Else
            ' Any other layout is treated as a user layout. iIndex1 must be a valid index when the
            ' list is not empty.
            rbUser1.Checked = True
            If cmbUser1.Items.Count > 0 Then
                cmbUser1.SelectedIndex = iIndex1
            End If
        End If
        ' With no user layouts available, the standard radio button is forced on, whichever branch
        ' ran above.
        If cmbUser1.Items.Count = 0 Then
            rbYosi1.Checked = True
        End If

        ' Called after the radio buttons and the user list are set.
        SetLayoutEnabled(0)


        'マージン（DomainUpDown使用）
        SetDudMargin(dudLM1, igPrnLM1)
        ' Each stored margin becomes an index through SetDudMargin, so each must lie between 0 and
        ' 1000.
        SetDudMargin(dudTM1, igPrnTM1)
        SetDudMargin(dudRM1, igPrnRM1)
        SetDudMargin(dudBM1, igPrnBM1)

    End Sub


End Class
