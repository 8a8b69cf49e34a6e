' Lets the user pick a row from the t_MasOrder table in a grid, optionally filtered by search
' text, with one of two address sets shown in its columns. ResetAll must run before the form is
' used: it stores the calling frmMitHyosi form, takes that form's igmOrdID as the row to
' highlight, and loads the grid. Later changes to the search text or the address buttons reload
' the grid through DispDv1, which rebuilds the columns with SetDv1 and reselects the remembered
' id. OK passes the chosen id back to the calling form and closes.
Option Explicit On

Imports System.Data.SqlClient

Public Class frmMitAtena

    ''' <summary>
    ''' Stays False while ResetAll sets up the form, so the change handlers do not reload the grid
    ''' during setup.
    ''' </summary>
    Private bgmInitEnd As Boolean = False
    ''' <summary>
    ''' Set only in ResetAll. It is Nothing until then, and btnOK_Click calls members on it.
    ''' </summary>
    Private frmgMitHyosi As frmMitHyosi
    ''' <summary>
    ''' Holds the id that DispDv1 tries to reselect. It comes from the calling form in ResetAll and
    ''' is updated by clicks in the grid.
    ''' </summary>
    Private igmOrdID As Integer = 0
    ''' <summary>
    ''' An empty search lists every row. Otherwise the search is a parameterized LIKE on the Kensaku
    ''' column with % on both sides, so "ab" matches any value that contains ab.
    ''' </summary>
    Private Sub DispDv1(ByVal iDispID As Integer)
        Dim SqlMas As String = ""
        Dim skensaku = (txtKensaku.Text)

        If Len(skensaku) = 0 Then
            SqlMas = "SELECT * FROM t_MasOrder ORDER BY szOrderNo"
        Else
            SqlMas = "SELECT * FROM t_MasOrder WHERE Kensaku LIKE @Kensaku ORDER BY szOrderNo"
        End If

        ' Clears the grid before it is refilled, so each reload replaces the rows instead of
        ' adding to them.
        SetDv1()

        Try


            Dim strCn As String = GetCnStringMitumori(bgServer)
            Using cn As SqlConnection = New SqlConnection(strCn)

                Dim cmd As New SqlCommand(SqlMas, cn)
                If Len(skensaku) <> 0 Then
                    cmd.Parameters.AddWithValue("@Kensaku", "%" & skensaku & "%")
                End If
                cn.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()

                    Dim j As Integer = 0
                    Dim iCurPos As Integer = 0
                    Dim row1() As String
                    Dim row2() As String

                    While dr.Read()

                        ' The address buttons only decide which postal code and address fields (1
                        ' or 2) fill the shared Yubin and Adr columns. The order of each array
                        ' must match the column order set in SetDv1.
                        If rbAdr1.Checked Then
                            row1 = New String() {dr("id").ToString(), _
                                                  dr("kensaku").ToString(), _
                                                  dr("szOrderNo").ToString(), _
                                                    dr("name").ToString(), _
                                                    dr("Keisho").ToString(), _
                                                    dr("Yubin1").ToString(), _
                                                    dr("Adr1").ToString(), _
                                                    dr("Eigyosho").ToString(), _
                                                    dr("TantoName").ToString()}

                            dv1.Rows.Add(row1)

                        Else

                            row2 = New String() {dr("id").ToString(), _
                            dr("kensaku").ToString(), _
                            dr("szOrderNo").ToString(), _
                            dr("name").ToString(), _
                            dr("Keisho").ToString(), _
                            dr("Yubin2").ToString(), _
                            dr("Adr2").ToString(), _
                            dr("Eigyosho").ToString(), _
                            dr("TantoName").ToString()}

                            dv1.Rows.Add(row2)
                        End If

                        ' When no row has the id, iCurPos stays 0 and the first row is selected.
                        If iDispID = dr("id") Then
                            iCurPos = j
                        End If

                        j = j + 1

                        ' Stops after the 100th row is added (j reaches 100 there) and shows a
                        ' notice, so rows past the first 100 in szOrderNo order are never listed.
                        If j >= 100 Then
                            MsgBox("得意先が100件以上あります。最初の100件までしか表示されませんので、検索文字を入力して、対象を絞り込んで下さい。", vbInformation, "宛先の選択")
                            Exit While
                        End If
                    End While

                    dr.Close()
                    cn.Close()

                    If dv1.Rows.Count > 0 Then
                        ' Setting the current cell also selects its whole row because of
                        ' FullRowSelect, and btnOK_Click reads that selection.
                        dv1.CurrentCell = dv1.Rows(iCurPos).Cells("Name")
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' Any error shows only this generic message. Rows added before the failure stay in the
            ' grid.
            MsgBox("DispDv1() Error", vbInformation)
        End Try
    End Sub

    ''' <summary>
    ''' DispDv1 fills cells by position, so these column positions must match the field order of its
    ''' row arrays. The ID column is hidden but keeps the key that is read back on OK.
    ''' </summary>
    Private Sub SetDv1()
        Dim i As Integer = 0

        With dv1
            .ColumnCount = 9
            .Columns(0).Name = "ID"
            .Columns(1).Name = "Kensaku"
            .Columns(2).Name = "OrderNo"
            .Columns(3).Name = "Name"
            .Columns(4).Name = "Keisho"
            .Columns(5).Name = "Yubin"
            .Columns(6).Name = "Adr"
            .Columns(7).Name = "Eigyo"
            .Columns(8).Name = "Tanto"

            .Columns("OrderNo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("Keisho").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .Columns("Kensaku").HeaderText = "検索文字"
            .Columns("OrderNo").HeaderText = "得意先番号"
            .Columns("Name").HeaderText = "名称または商号"
            .Columns("Keisho").HeaderText = "敬称"
            .Columns("Yubin").HeaderText = "郵便番号"
            .Columns("Adr").HeaderText = "住所"
            .Columns("Eigyo").HeaderText = "営業所"
            .Columns("Tanto").HeaderText = "担当者"

            For i = 0 To .ColumnCount - 1
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(i).HeaderCell.Style.Font = New Font("ＭＳ ゴシック", 9)
            Next

            .Columns("ID").Visible = False
            .Columns("Keisho").Visible = False
            .Columns("Kensaku").Width = 60
            .Columns("OrderNo").Width = 90
            .Columns("Name").Width = 150
            .Columns("Yubin").Width = 60
            .Columns("Adr").Width = 150
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AllowUserToAddRows = False
            .ScrollBars = ScrollBars.Vertical
            .AlternatingRowsDefaultCellStyle.BackColor() = Color.LightGray
            .Rows.Clear()
        End With


    End Sub

    ''' <summary>
    ''' Sets rbAdr1 while bgmInitEnd is False, so its change handler skips the reload and the grid
    ''' is loaded exactly once here.
    ''' </summary>
    Public Sub ResetAll(ByRef frm1 As frmMitHyosi)
        bgmInitEnd = False
        frmgMitHyosi = frm1
        rbAdr1.Checked = True
        igmOrdID = frmgMitHyosi.igmOrdID
        DispDv1(igmOrdID)
        bgmInitEnd = True
    End Sub

    Private Sub frmMitAtena_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim KeyID As Integer

        If dv1.SelectedRows.Count = 0 Then
            MsgBox("選択されていません", vbInformation, "宛先の選択")
            Exit Sub
        End If

        With frmgMitHyosi
            ' The grid allows a single selection only, so the first selected row is the user's
            ' choice.
            Dim iIndex = dv1.SelectedRows(0).Index
            KeyID = CInt(dv1.Rows(iIndex).Cells("ID").Value)

            .igmOrdID = KeyID
            .SetCmbAtena(KeyID)
            ' Passes the state of the address button so the calling form receives the same address
            ' set the grid showed.
            .SetAtenaFromID(KeyID, rbAdr1.Checked)
            .変更あり(True)
        End With

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        '21.08.05 ヘルプメニュー-1
        Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & _
                                      "File/Dokuritu/Atena.html")
    End Sub

    ''' <summary>
    ''' Reloads the grid on every keystroke, keeping the remembered id selected if it is still in
    ''' the filtered list.
    ''' </summary>
    Private Sub txtKensaku_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKensaku.TextChanged
        If bgmInitEnd = False Then Exit Sub
        DispDv1(igmOrdID)
    End Sub

    Private Sub rbAdr1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAdr1.CheckedChanged
        If bgmInitEnd = False Then Exit Sub
        DispDv1(igmOrdID)
    End Sub

    Private Sub rbAdr2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAdr2.CheckedChanged
        If bgmInitEnd = False Then Exit Sub
        DispDv1(igmOrdID)
    End Sub

    Private Sub frmMitAtena_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeProcess()
    End Sub
    Private Sub ResizeProcess()
        ' Fits the grid to the client width, leaving room for the buttons. For example, width 800,
        ' grid left 10 and button width 75 give a grid 685 wide, with the buttons at 710 and a
        ' 15-pixel margin to their right.
        Dim dv1X As Integer = Me.ClientSize.Width - dv1.Left - (btnOK.Width) - 30
        If dv1X > 0 Then dv1.Width = dv1X

        Dim iMX As Integer = dv1.Left + dv1.Width + 15
        btnOK.Left = iMX
        btnCancel.Left = iMX
        btnHelp.Left = iMX

        'dv1
        Dim dv1Y As Integer = Me.ClientSize.Height - dv1.Top - 10
        ' Skips the height change when the form is too short for a positive height.
        If dv1Y <= 0 Then Exit Sub
        dv1.Height = dv1Y

    End Sub

    Private Sub dv1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dv1.CellContentClick
        If dv1.SelectedRows.Count = 0 Then
            MsgBox("選択されていません", vbInformation, "宛先の選択")
            Exit Sub
        End If
        Dim i = dv1.SelectedRows(0).Index
        ' Remembers the clicked row's id so later reloads from the search box or address buttons
        ' keep this row selected.
        igmOrdID = CInt(dv1.Item("ID", i).Value)
    End Sub
End Class
