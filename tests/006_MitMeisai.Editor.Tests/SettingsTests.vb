Imports System.IO
Imports System.Text
Imports Xunit
Imports MitMeisai

' 設定 (frmMitEnv) and 単票 (frmMeisaiTanpyo) acting on the open estimate.
Public Class SettingsTests

    <Fact>
    Public Sub NumberingAndTaxSettingsActOnTheGridAndAreSaved()
        Using ed As New Editor()
            ' The font files may hold empty lines between their records.
            Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
            For Each szFile As String In {ModFont.GetFntHyoIniFname(1), ModFont.GetFntMeiIniFname(1)}
                ' An empty line is put before each section header, and the dialog must still read
                ' 4 cover fonts and 7 detail fonts.
                File.WriteAllText(szFile, File.ReadAllText(szFile, sjis).Replace(vbLf & "[", vbLf & vbLf & "["), sjis)
            Next
            Dim env As New frmMitEnv
            env.ResetAll(ed.Form)
            env.Show()
            ' The test waits on the dialog's private init flag before touching its grids.
            Editor.Pump(Function() CBool(GetType(frmMitEnv).GetField("bgmInitEnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(env)))
            Assert.Equal({4, 7}, {env.DvFntHyo.Rows.Count, env.DvFntMei.Rows.Count})
            ' Rows 0 and 1 hold the formats of layers 0 and 1. Renumber applies them to the grid
            ' at once, before OK.
            env.DvNo.Rows(0).Cells("Format").Value = "Ａ．"
            env.DvNo.Rows(1).Cells("Format").Value = "（１）"
            env.btnRenum.PerformClick()
            Assert.Equal({"2:Ａ．建築工事", "1:（１）内装", "1:（２）塗装", "1:", "4:Ａ．建築工事　合計"}, ed.Rows().Take(5).ToArray())

            env.rbTaxIn.Checked = True
            ' The rate list runs down from 20, so index 12 is 8 %, as the saved TaxRate 8 shows.
            ' Inside tax: 16000 × 8 / 108 = 1185.19, giving 1185 tax and 14815 net, while the
            ' gross stays 16000.
            env.dudTaxRate.SelectedIndex = 20 - 8
            env.cmbTaxDecimal.SelectedIndex = 1
            env.btnApply.PerformClick()
            Assert.Equal({16000D, 14815D, 1185D, 16000D}, {ed.Amount(4), ed.Amount(5), ed.Amount(6), ed.Amount(7)})
            ' Without automatic numbering a pasted row keeps the number it had.
            env.chkAutoNo.Checked = False
            ' OK with automatic numbering off means the paste below is not renumbered.
            env.btnOK.PerformClick()
            ed.SelectPair(1)
            ed.Form.コピーCToolStripMenuItem.PerformClick()
            ed.SelectPair(3)
            ed.Form.貼り付けPToolStripMenuItem.PerformClick()
            Assert.Equal({"1:（１）内装", "1:（２）塗装", "1:（１）内装"}, ed.Rows().Skip(1).Take(3).ToArray())
            ed.Save()
            Dim dr As DataRow = Editor.Table("SELECT TaxKubun, TaxRate, TaxDecimal, Kingaku, Tax, KingakuTax, RowNo1, RowNo2, RowNoAuto FROM t_Mitumori WHERE ID = 1").Rows(0)
            ' 26000 × 8 / 108 = 1925.93 saves as 1926 tax and 24074 net, so list index 1 rounds
            ' rather than cuts and is stored as 2. The formats Ａ． and （１） save as codes 3 and 5.
            Assert.Equal({2D, 8D, 2D, 24074D, 1926D, 26000D, 3D, 5D, 0D}, dr.ItemArray.Select(Function(o) CDec(o)))
        End Using
    End Sub

    <Fact>
    Public Sub LabourRowTakesThePriceOfPrefectureAndTrade()
        Using ed As New Editor()
            ed.SelectPair(3)
            ' The labour row (Category 16) goes in at pair 3 and is numbered (3).
            ed.Form.労務費行挿入RToolStripMenuItem.PerformClick()
            Assert.Equal("16:(3)労務費", ed.Rows()(3))
            Dim iID As Integer = CInt(ed.Form.dv1.Rows(6).Cells("ID").Value)
            Dim t As frmMeisaiTanpyo = MitMeisai.My.MyProject.Forms.frmMeisaiTanpyo
            ' The form opens on that row's working ID. The two list indexes pick the prefecture
            ' and trade shown in the assert.
            t.ResetAll(6, iID, ed.Form)
            t.Show()
            t.cmbTodo.SelectedIndex = 26
            t.cmbRomuCat.SelectedIndex = 33
            Assert.Equal("大阪府/大工", t.cmbTodo.Text & "/" & t.cmbRomuCat.Text)
            ' The price lookup reads tblMasRomuTanka. KingakuTanka goes to the estimate price and
            ' KingakuGenka to the cost price, both shown with separators and written to the
            ' working row at once.
            t.btnRomuSetTanka.PerformClick()
            Assert.Equal("23,000/19,000", t.txtRomuTanka0.Text & "/" & t.txtRomuTanka1.Text)
            Dim dr As DataRow = Editor.Table("SELECT RomuMitTanka, RomuGenTanka FROM tblMeisaiTmp WHERE ID = " & iID).Rows(0)
            Assert.Equal({23000D, 19000D}, dr.ItemArray.Select(Function(o) CDec(o)))
            ' A prefecture and trade without a price leave the prices as they are.
            t.cmbTodo.SelectedIndex = 0
            t.btnRomuSetTanka.PerformClick()
            Assert.Equal("23,000", t.txtRomuTanka0.Text)
            ' 次 moves to the next row.
            ' A cleared man-hour box counts as 0.
            t.txtMitBugake.Text = ""
            ' The Leave handler is called directly, because no focus change happens without real
            ' input.
            GetType(frmMeisaiTanpyo).GetMethod("txtMitBugake_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {t, EventArgs.Empty})
            Assert.Equal(0D, CDec(Editor.Table("SELECT RomuMitBugake FROM tblMeisaiTmp WHERE ID = " & iID).Rows(0)(0)))
            t.btnNext.PerformClick()
            ' 次 loads grid row 8, the first line of the next pair.
            Assert.Equal(CInt(ed.Form.dv1.Rows(8).Cells("ID").Value), CInt(GetType(frmMeisaiTanpyo).GetField("igMeisaiID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(t)))
            t.Close()
        End Using
    End Sub

    ' A font of a row, set through 単票's font button, counts as a change of the editor frmStart opened.
    <Fact>
    Public Sub RowFontMarksTheEstimateChanged()
        Using ed As New Editor()
            ' The flag is cleared first, so only the font change can set it again.
            ed.Form.bgmChgFlag = False
            Dim fnt As frmFontMeisai = MitMeisai.My.MyProject.Forms.frmFontMeisai
            fnt.ResetAll(CInt(ed.Form.dv1.Rows(2).Cells("ID").Value), ModMitMeisai.FontSetting.MEISHO)
            fnt.Show()
            fnt.lstSize.SelectedIndex = 10
            fnt.btnOK.PerformClick()
            Assert.True(ed.Form.bgmChgFlag)
        End Using
    End Sub

End Class
