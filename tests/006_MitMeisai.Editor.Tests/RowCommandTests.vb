Imports Xunit

' Row commands of the editor's menus, on estimate 1: 建築工事 (内装 10,000, 塗装 6,000, an empty
' row), its total, the tax rows (10 %, cut).
Public Class RowCommandTests

    <Fact>
    Public Sub LayerInsertAddsParentDetailsAndTotalNumbered()
        Using ed As New Editor()
            ' Pair 3 is the empty row. The new layer goes in before it, under 建築工事, and is
            ' numbered (3) after (1) and (2). It gets a parent row, five blank rows and its own
            ' total, and the old empty row follows.
            ed.SelectPair(3)
            ed.LayerName = "電気工事"
            ed.Form.階層挿入LToolStripMenuItem.PerformClick()
            Assert.Equal({"2:1.建築工事", "1:(1)内装", "1:(2)塗装", "2:(3)電気工事", "1:", "1:", "1:", "1:", "1:", "4:(3)電気工事　合計", "1:",
                          "4:1.建築工事　合計", "5:税抜合計金額", "6:消費税額", "7:税込合計金額"}, ed.Rows())
            ' tblMeisaiTmp holds the editor's working rows, and Category 2 marks layer parents.
            ' The new one has LayNo 2.
            Dim dt As DataTable = Editor.Table("SELECT LayNo, Meisho FROM tblMeisaiTmp WHERE MitID = 1 AND RowCat = 1 AND Category = 2 ORDER BY RowNo")
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal("(3)電気工事", dt.Rows(1)("Meisho").ToString.Trim())
            Assert.Equal(2, CInt(dt.Rows(1)("LayNo")))
            Assert.Equal("(3)電気工事", ed.Form.tv1.Nodes(0).Nodes(0).Text)
            ' The cursor is on the new layer's parent row.
            Assert.Equal(6, ed.Form.dv1.CurrentCell.RowIndex)
            ' Cancelling the name inserts nothing.
            ed.LayerName = ""
            ed.Form.階層挿入LToolStripMenuItem.PerformClick()
            Assert.Equal(15, ed.Rows().Length)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPasteAndDeleteRenumberTheRows()
        Using ed As New Editor()
            ' Pasting at pair 3 inserts the copy before the empty row as (3). Both its estimate
            ' amount (10000) and cost amount (8000) come with it, and the layer total becomes
            ' 10000 + 6000 + 10000 = 26000.
            ed.SelectPair(1)
            ed.Form.コピーCToolStripMenuItem.PerformClick()
            ed.SelectPair(3)
            ed.Form.貼り付けPToolStripMenuItem.PerformClick()
            Assert.Equal({"2:1.建築工事", "1:(1)内装", "1:(2)塗装", "1:(3)内装", "1:", "4:1.建築工事　合計"}, ed.Rows().Take(6).ToArray())
            Assert.Equal(10000D, ed.Amount(3))
            Assert.Equal(8000D, ed.Amount(3, 1))
            Assert.Equal(26000D, ed.Amount(5))
            ed.SelectPair(1)
            ' After the delete, the rows are renumbered: 塗装 becomes (1) and the copy (2), and the
            ' total is 6000 + 10000 = 16000. No working row keeps "(1)内装".
            ed.Form.削除DToolStripMenuItem.PerformClick()
            Assert.Equal({"2:1.建築工事", "1:(1)塗装", "1:(2)内装", "1:", "4:1.建築工事　合計"}, ed.Rows().Take(5).ToArray())
            Assert.Equal(16000D, ed.Amount(4))
            Assert.Equal(0, Editor.Table("SELECT ID FROM tblMeisaiTmp WHERE MitID = 1 AND Meisho LIKE '%(1)内装%'").Rows.Count)
            ' Tax rows cannot be copied.
            ed.SelectPair(6)
            ed.Form.コピーCToolStripMenuItem.PerformClick()
            Assert.Contains(ed.Messages, Function(m) m.Contains("行コピーできません"))
        End Using
    End Sub

    <Fact>
    Public Sub SubtotalIsComputedAsItIsInserted()
        Using ed As New Editor()
            ed.SelectPair(3)
            ' The subtotal goes in at pair 3 as 16000. The layer total, net 16000, tax 10 % = 1600
            ' and gross 17600 follow after the empty row.
            ed.Form.小計挿入SToolStripMenuItem.PerformClick()
            Assert.Equal({16000D, 16000D, 16000D, 1600D, 17600D}, {ed.Amount(3), ed.Amount(5), ed.Amount(6), ed.Amount(7), ed.Amount(8)})
        End Using
    End Sub

    <Fact>
    Public Sub SubtotalSundryDiscountAndTaxRowsAreComputed()
        Using ed As New Editor()
            ed.SelectPair(3)
            ' This inserts a subtotal (16000) and a sundry row (Category 15, 1600), so the layer
            ' total becomes 17600.
            ed.Form.小計雑費挿入AToolStripMenuItem.PerformClick()
            Assert.Equal({"1:(2)塗装", "3:小計", "15:雑費", "1:", "4:1.建築工事　合計"}, ed.Rows().Skip(2).Take(5).ToArray())
            Assert.Equal(16000D, ed.Amount(3))
            Assert.Equal(1600D, ed.Amount(4))
            Assert.Equal(17600D, ed.Amount(6))
            ed.SelectPair(6)
            ' At pair 6 (the layer total) this inserts a discount row that removes the part under
            ' 1000: 17600 − 600 = 17000. Net 17000, tax 1700 and gross 18700 follow.
            ed.Form.千円未満ToolStripMenuItem.PerformClick()
            Assert.Equal(-600D, ed.Amount(6))
            Assert.Equal(17000D, ed.Amount(7))
            Assert.Equal(17000D, ed.Amount(8))
            Assert.Equal(1700D, ed.Amount(9))
            Assert.Equal(18700D, ed.Amount(10))
            ' Nothing goes below the tax rows.
            ed.SelectPair(9)
            ed.Form.行挿入IToolStripMenuItem.PerformClick()
            Assert.Contains("ここには挿入できません。", ed.Messages)
        End Using
    End Sub

End Class
