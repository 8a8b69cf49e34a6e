Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports MitMeisai

' The cover form and its recipient, 新規保存, preview and print.
Public Class EstimateTests

    <Fact>
    Public Sub RecipientFromTheComboAndFromTheSearchDialogIsSaved()
        Using ed As New Editor()
            Dim cover As frmMitHyosi = ed.Form.frmgMitHyo
            Assert.Equal("山川工務店", cover.cmbAtena.Text)
            ' Choosing a recipient in the combo fills the name, the first address and the
            ' honorific from that master row.
            cover.cmbAtena.SelectedIndex = 2
            Assert.Equal("谷口商事", cover.txtAtena.Text)
            Assert.Equal("名古屋市3", cover.txtAtenaAdr.Text)
            Assert.Equal("様", cover.cmbKeisho.Text)

            Dim dlg As New frmMitAtena
            ' ResetAll ties the dialog to the cover, so OK writes the chosen row back into it.
            ' Before any search, all three master rows are listed.
            dlg.ResetAll(cover)
            dlg.Show()
            Assert.Equal(3, dlg.dv1.Rows.Count)
            ' The search text narrows the list to the two names whose reading starts with ヤマ.
            dlg.txtKensaku.Text = "ヤマ"
            Assert.Equal({"山川工務店", "山下不動産"}, dlg.dv1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Name").Value.ToString))
            ' The second-address option switches the shown address and postal code to Adr2 and
            ' Yubin2.
            dlg.rbAdr2.Checked = True
            Assert.Equal("旭川市6", dlg.dv1.Rows(1).Cells("Adr").Value)
            dlg.dv1.Rows(1).Selected = True
            dlg.btnOK.PerformClick()
            Assert.Equal("山下不動産", cover.txtAtena.Text)
            Assert.Equal("旭川市6", cover.txtAtenaAdr.Text)
            Assert.Equal("222-0003", cover.txtAtenaYubin.Text)

            ' Saving stores the chosen master's No (3) as OrderID, together with the name, address
            ' and postal code taken from the dialog.
            ed.Save()
            Dim dr As DataRow = Editor.Table("SELECT OrderID, Atena, AtesakiAdr, AtesakiYubin FROM t_Mitumori WHERE ID = 1").Rows(0)
            Assert.Equal({"3", "山下不動産", "旭川市6", "222-0003"}, dr.ItemArray.Select(Function(o) o.ToString))
        End Using
    End Sub

    ' Mono gives no mouse input to a form shown while another runs a modal loop.
    <Fact>
    Public Sub CoverFormTakesClicksAndTyping()
        Using ed As New Editor()
            Dim cover As frmMitHyosi = ed.Form.frmgMitHyo
            ' The clicks go through the X server as real input. The (5, 5) offset keeps each click
            ' inside the second tab's rectangle and inside the text box.
            Editor.Click(cover.TabControl1, cover.TabControl1.GetTabRect(1).Location + New Drawing.Size(5, 5))
            Editor.Click(cover.txtKenmei, New Drawing.Point(5, 5))
            ' ctrl+a selects the existing project name, so the typed text replaces it rather than
            ' adding to it.
            Editor.Xdotool("key ctrl+a type Warehouse")
            ' Typing in the cover sets the editor's change flag, so the test waits on that flag.
            Editor.Pump(Function() ed.Form.bgmChgFlag)
            Assert.Equal("Warehouse", cover.txtKenmei.Text)
        End Using
    End Sub

    ' Totals go to t_tMitumori, where a cover opened again reads them.
    <Fact>
    Public Sub TotalsOfAChangedQuantitySurviveHidingTheCover()
        Using ed As New Editor()
            Dim dv As DataGridView = ed.Form.dv1
            ' Grid row 2 is the first line of 内装. Its quantity 2 is replaced by 4.
            Editor.Click(dv, dv.GetCellDisplayRectangle(dv.Columns("Num").Index, 2, False).Location + New Drawing.Size(10, 8))
            Editor.Xdotool("type 4")
            ' A click elsewhere ends the edit (Return sent here does not reach the grid).
            Editor.Click(dv, dv.GetCellDisplayRectangle(dv.Columns("Num").Index, 4, False).Location + New Drawing.Size(10, 8))
            ' 4 × 5000 = 20000 once the edit has been taken in.
            Editor.Pump(Function() ed.Amount(1) = 20000D)
            ' The first click hides the cover and the second shows it again, which reads the
            ' totals back.
            ed.Form.表紙部ToolStripMenuItem.PerformClick()
            ed.Form.表紙部ToolStripMenuItem.PerformClick()
            ed.Save()
            Dim dr As DataRow = Editor.Table("SELECT Kingaku, Tax, KingakuTax FROM t_Mitumori WHERE ID = 1").Rows(0)
            ' 20000 + 6000 = 26000 net, 10 % cut gives 2600 tax, and the gross is 28600.
            Assert.Equal({26000D, 2600D, 28600D}, dr.ItemArray.Select(Function(o) CDec(o)))
        End Using
    End Sub

    <Fact>
    Public Sub NewSaveMakesAnotherEstimateWithTheCoverAndRows()
        Using ed As New Editor()
            ed.Form.frmgMitHyo.txtKenmei.Text = "倉庫改修工事"
            ' The copy takes the cover, including its edited name, plus all 8 detail rows under ID
            ' 2. The shared igMitID then points at the copy, while ID 1 keeps its old name.
            ed.Form.新規保存NToolStripMenuItem.PerformClick()
            Assert.Equal(2, ModVariable.igMitID)
            Assert.Equal("事務所改修工事", Editor.Table("SELECT Kenmei FROM t_Mitumori WHERE ID = 1").Rows(0)(0))
            Dim dr As DataRow = Editor.Table("SELECT Kenmei, Atena, Corp, No FROM t_Mitumori WHERE ID = 2").Rows(0)
            Assert.Equal({"倉庫改修工事", "山川工務店", "山田建設株式会社", "1101"}, dr.ItemArray.Select(Function(o) o.ToString))
            Assert.Equal(8, Editor.Table("SELECT ID FROM t_MitMeisai WHERE MitID = 1").Rows.Count)
            Assert.Equal(8, Editor.Table("SELECT ID FROM t_MitMeisai WHERE MitID = 2").Rows.Count)
            ' Later saves go on to the new estimate.
            ed.Form.frmgMitHyo.txtGaiyo.Text = "外壁"
            ed.Save()
            Assert.Equal("外壁", Editor.Table("SELECT Gaiyo FROM t_Mitumori WHERE ID = 2").Rows(0)(0))
            Assert.Equal("", Editor.Table("SELECT Gaiyo FROM t_Mitumori WHERE ID = 1").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewAndPrintStartTheProductWithTheEstimate()
        Using ed As New Editor()
            ' Each program the editor launches leaves its command line in this log. Printed keeps
            ' only the launch lines.
            Dim szLog As String = Path.Combine(ed.Folder, "products.log")
            ' Printing passes the mode, the report and estimate ID 1 on the command line.
            ed.Form.見積書MToolStripMenuItem1.PerformClick()
            Editor.Pump(Function() File.Exists(szLog) AndAlso Printed(szLog).Length > 0)
            Assert.Equal({"Mitumori.exe PRN MIT 1"}, Printed(szLog))
            ' Unsaved changes are saved first (the question is answered OK); preview waits.
            ed.Form.frmgMitHyo.txtKenmei.Text = "倉庫改修工事"
            ' The changed name must be saved before a preview can start. The timer answers the
            ' question with OK, so the save happens before the launch.
            ed.Form.粗利粗利率AToolStripMenuItem.PerformClick()
            Assert.Contains("変更を保存しないと続行できません。変更を保存していいですか？", ed.Messages)
            Assert.Equal({"Mitumori.exe PRN MIT 1", "Mitumori.exe PRV ARA 1"}, Printed(szLog))
            Assert.Equal("倉庫改修工事", Editor.Table("SELECT Kenmei FROM t_Mitumori WHERE ID = 1").Rows(0)(0))
            Assert.True(ed.Form.Visible)
            ' With the cover form closed, the editor comes back after a preview too.
            ed.Form.表紙部ToolStripMenuItem.PerformClick()
            ed.Form.粗利粗利率AToolStripMenuItem.PerformClick()
            Assert.Equal(3, Printed(szLog).Length)
            Assert.True(ed.Form.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Lines that do not start with the program name are ignored.
    ''' </summary>
    Private Shared Function Printed(szLog As String) As String()
        Return File.ReadAllLines(szLog).Where(Function(l) l.StartsWith("Mitumori")).ToArray()
    End Function

End Class
