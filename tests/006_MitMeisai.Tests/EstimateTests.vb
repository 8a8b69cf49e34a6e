Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports MitMeisai
Imports MitMeisai.ModVariable

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test changes state the whole process shares: the HOME, XDG_CONFIG_HOME,
''' SQLCLIENT_STORE_DIR and TMPDIR variables, the global bgSuper, the default form instances and
''' Application.OpenForms. That is why the assembly attribute above turns off parallel test runs.
''' </summary>
Public Class EstimateTests

    ' A new user folder and estimate store, MitMeisai.ini with these [Env] keys and one company,
    ' as the product leaves them before it starts MitMeisai.exe.
    Private Shared ReadOnly szTmp As String = Path.GetTempPath()

    ''' <summary>
    ''' Each call points the four variables at a new random folder, so every test starts with an
    ''' empty store. The keys given are written after All User=False and CorpID=1. The temp folder
    ''' is returned because MakeLayer.ini is also read from there.
    ''' </summary>
    Private Shared Function NewStore(ParamArray keys() As String) As String
        Dim szHome As String = Path.Combine(szTmp, Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("HOME", szHome)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(szHome, ".config"))
        Environment.SetEnvironmentVariable("SQLCLIENT_STORE_DIR", Path.Combine(szHome, "store"))
        Environment.SetEnvironmentVariable("TMPDIR", szHome)
        ' Relative paths used by the code under test then resolve against the test output folder,
        ' whatever an earlier test left as current.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' bgSuper is a shared global, so it is reset here in case an earlier test in the same
        ' process changed it.
        bgSuper = False
        Dim szTemp As String = Path.Combine(szHome, ".config", "AlmeVel", "Mitumori", "temp")
        Directory.CreateDirectory(szTemp)
        File.WriteAllText(Path.Combine(szTemp, "MitMeisai.ini"),
                          "[Env]" & vbCrLf & "All User=False" & vbCrLf & "CorpID=1" & vbCrLf & String.Join(vbCrLf, keys) & vbCrLf,
                          Encoding.GetEncoding("Shift_JIS"))
        ' This is the company that CorpID=1 selects; the first test expects its name, office and
        ' address copied into the new estimate.
        ModTable.UpdateRecord("INSERT INTO t_Corp (CompName, Eigyosho, Adr) VALUES ('山田建設株式会社', '本社', '東京都')", True)
        Return szTemp
    End Function

    ''' <summary>
    ''' Each row becomes one string of its values joined with "|" using ToString, so a NULL column
    ''' comes out empty; for example, a blank row with no Meisho and no MitNum reads "1||4|1|".
    ''' </summary>
    Private Shared Function Rows(szSql As String) As String()
        Dim r As New List(Of String)
        For Each dr As DataRow In ModTable.GetData(szSql, True).Rows
            r.Add(String.Join("|", dr.ItemArray.Select(Function(o) o.ToString())))
        Next
        Return r.ToArray()
    End Function

    <Fact>
    Public Sub WizardMakesTheEstimateAndItsRowsFromTheTree()
        ' Mode=1 with MitID=0 asks for a new estimate; afterwards MakeLayer.ini should carry the
        ' ID it was given.
        Dim szTemp As String = NewStore("Mode=1", "MitID=0")
        InitGlobalVar()
        Dim frm As frmLayer1 = MitMeisai.My.MyProject.Forms.frmLayer1
        frm.Show()
        With frm.tv1
            .Nodes.Clear()
            .Nodes.Add("改修工事")
            .Nodes(0).Nodes.Add("内装")
            .Nodes(0).Nodes(0).Nodes.Add("床")
            .Nodes(0).Nodes.Add("塗装")
            ' Scrolled so that the root is out of sight.
            .ExpandAll()
            ' The tree is shorter than its four expanded nodes, so setting TopNode scrolls it; the
            ' rows below must still start from the root 改修工事.
            .Height = 40
            .TopNode = .Nodes(0).Nodes(1)
        End With

        ' This runs while frmLayer1 is still open, because the data is read from its tv1.
        ModMitumori.MakeMitumoriData(2)
        frm.Close()

        Assert.Equal({"1|改修工事|山田建設株式会社|本社|東京都"}, Rows("SELECT ID, Kenmei, Corp, Eigyosho, Address FROM t_Mitumori"))
        ' In the rows below, each node becomes a category 2 row one layer deeper than its parent.
        ' A leaf gets two blank category 1 rows and a category 4 total, and 床 at layer 3 puts its
        ' rows at layer 4. The three summary rows close layer 1 at NoInLay 2 to 4.
        Assert.Contains("MitID=1", File.ReadAllText(Path.Combine(szTemp, "MakeLayer.ini")))
        ' Category|Meisho|LayNo|NoInLay|MitNum, in No order.
        Assert.Equal({"2|改修工事|1|1|1", "2|内装|2|1|1", "2|床|3|1|1", "1||4|1|", "1||4|2|", "4|床　合計|4|3|",
                      "4|内装　合計|3|2|", "2|塗装|2|2|1", "1||3|1|", "1||3|2|", "4|塗装　合計|3|3|", "4|改修工事　合計|2|3|",
                      "5|税抜合計金額|1|2|", "6|消費税|1|3|", "7|税込合計金額|1|4|"},
                     Rows("SELECT Category, Meisho, LayNo, NoInLay, CAST(MitNum AS int) FROM t_MitMeisai WHERE MitID = 1 ORDER BY No"))
        ' Every row must have both font columns filled, and the temporary table must be emptied
        ' after the build.
        Assert.Empty(Rows("SELECT ID FROM t_MitMeisai WHERE MeishoFont = '' OR TekiyoFont = ''"))
        Assert.Empty(Rows("SELECT ID FROM tblMeisaiTmp"))
    End Sub

    ' An estimate: layer 内装 with two rows priced and costed, its total, then the tax rows.
    Private Shared Sub AddEstimate()
        ' Figures: クロス 2 × 5000 = 10000 costing 8000, margin 2000 (0.2); 塗装 3 × 2000 = 6000
        ' costing 4500, margin 1500 (0.25). The tax rows are numbered 30100 to 30300 so they sort
        ' last.
        ModTable.UpdateRecord("INSERT INTO t_Mitumori (FileInfo, No, Kenmei, TaxKubun, TaxRate, TaxDecimal, HasuDecimal, RowNoAuto, SetShiftAuto, MeishoKikaku, TankaNo) " &
                              "VALUES ('改修', '1101', '改修工事', 1, 10, 1, 1, 0, 0, 1, 1)", True)
        ModTable.UpdateRecord("INSERT INTO t_MitMeisai (MitID, LayNo1, LayNo, NoInLay, Category, Align, No, Meisho, MitNum, MitTanka, MitKingaku, GenNum, GenTanka, GenKingaku, Format, Arari, ArariRitu, MeishoFont) VALUES " &
                              "(1, 1, 1, 1, 2, 1, 1, '内装', 1, NULL, NULL, 1, NULL, NULL, '', NULL, NULL, 'ＭＳ 明朝,太字,12,中央,True'), " &
                              "(1, 1, 2, 1, 1, 1, 2, 'クロス', 2, 5000, 10000, 2, 4000, 8000, '0,2,0,0,3,0', 2000, 0.2, ''), " &
                              "(1, 1, 2, 2, 1, 1, 3, '塗装', 3, 2000, 6000, 3, 1500, 4500, '', 1500, 0.25, ''), " &
                              "(1, 1, 2, 3, 4, 2, 4, '内装　合計', NULL, NULL, NULL, NULL, NULL, NULL, '', NULL, NULL, ''), " &
                              "(1, 2, 1, 2, 5, 2, 30100, '税抜合計金額', NULL, NULL, NULL, NULL, NULL, NULL, '', NULL, NULL, ''), " &
                              "(1, 3, 1, 3, 6, 2, 30200, '消費税', NULL, NULL, NULL, NULL, NULL, NULL, '', NULL, NULL, ''), " &
                              "(1, 4, 1, 4, 7, 2, 30300, '税込合計金額', NULL, NULL, NULL, NULL, NULL, NULL, '', NULL, NULL, '')", True)
    End Sub

    ' frmStart opens the editor; it is waited for until it has loaded.
    Private Shared Function OpenEditor() As frmMitMeisai
        Dim start As New frmStart
        start.Show()
        ' Single fails unless showing frmStart opened exactly one editor.
        Dim frm As frmMitMeisai = Application.OpenForms.OfType(Of frmMitMeisai)().Single()
        ' The loop pumps messages until the editor's private bgmInitEnd flag is set. After 10
        ' seconds it returns anyway, so a stuck load fails the assertions instead of hanging.
        Dim t As Date = Now.AddSeconds(10)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until CBool(GetType(frmMitMeisai).GetField("bgmInitEnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)) OrElse Now > t
        Return frm
    End Function

    ''' <summary>
    ''' The private handler is looked up by name and invoked. DoEvents then lets any work it posted
    ''' run before the caller checks results.
    ''' </summary>
    Private Shared Sub Handler(frm As frmMitMeisai, szName As String, ParamArray args() As Object)
        GetType(frmMitMeisai).GetMethod(szName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, args)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub OpenEditSaveAndReopenAnEstimate()
        NewStore("Mode=2", "MitID=1")
        AddEstimate()
        ' These two columns are not shown in the grid, so the test can check that saving keeps
        ' them.
        ModTable.UpdateRecord("UPDATE t_MitMeisai SET RomuMitBugake = 0.5, Tekiyo = '別途' WHERE No = 3", True)
        Dim frm As frmMitMeisai = OpenEditor()
        ' The first eight grid rows, minus index 1, show each row followed by a RowCat 2 row with
        ' an empty name.
        Assert.Equal({"1|内装", "1|クロス", "2|", "1|塗装", "2|", "1|内装　合計", "2|"}, frm.dv1.Rows.Cast(Of DataGridViewRow)().Take(8).
                     Where(Function(r) r.Index <> 1).Select(Function(r) r.Cells("RowCat").Value.ToString & "|" & r.Cells("Meisho").Value.ToString.Trim()).ToArray())
        ' Row 5 holds 塗装's cost figures, the Gen columns, and row 4 its estimate figures.
        Assert.Equal({"3", "1500", "4500"}, {frm.dv1.Rows(5).Cells("Num").Value, frm.dv1.Rows(5).Cells("Tanka").Value, frm.dv1.Rows(5).Cells("Kingaku").Value}.Select(Function(o) CDec(o).ToString("0")).ToArray())
        ' Opening the estimate records this machine's name; after closing, the column is empty
        ' again.
        Assert.Equal({ModDataBase.GetHostName()}, Rows("SELECT EditPcName FROM t_Mitumori"))

        ' 塗装's quantity 3 -> 4: 8,000; the layer 18,000, tax 1,800.
        frm.dv1.Rows(4).Cells("Num").Value = 4
        ' Setting Value alone does not run the handler, so it is called for column Num, row 4. The
        ' result is 4 × 2000 = 8000, so the layer total and header read 10000 + 8000 = 18000.
        Handler(frm, "dv1_CellEndEdit", frm.dv1, New DataGridViewCellEventArgs(frm.dv1.Columns("Num").Index, 4))
        Assert.Equal(8000D, CDec(frm.dv1.Rows(4).Cells("Kingaku").Value))
        Assert.Equal(18000D, CDec(frm.dv1.Rows(6).Cells("Kingaku").Value))
        Assert.Equal(18000D, CDec(frm.dv1.Rows(0).Cells("Kingaku").Value))
        Handler(frm, "保存SToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' The fonts have gone to the store (FntCnv.exe, the stand-in, logs it) when the save returns.
        Assert.Contains("FntCnv.exe MIT,Set", File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("TMPDIR"), "products.log")))
        frm.Close()
        ' The close work has to run before the store is queried.
        Application.DoEvents()

        ' Tax is 10% of 18000 = 1800, giving 19800 in all.
        Assert.Equal({"18000|1800|19800|"}, Rows("SELECT CAST(Kingaku AS int), CAST(Tax AS int), CAST(KingakuTax AS int), EditPcName FROM t_Mitumori"))
        Assert.Equal({"塗装|4|2000|8000|3|1500|4500|0.5000|別途"}, Rows("SELECT Meisho, CAST(MitNum AS int), CAST(MitTanka AS int), CAST(MitKingaku AS int), " &
                                                       "CAST(GenNum AS int), CAST(GenTanka AS int), CAST(GenKingaku AS int), RomuMitBugake, Tekiyo FROM t_MitMeisai WHERE Meisho LIKE '%塗装'"))

        ' The stamp is kept so the second save can be checked against it.
        Dim szUpdated() As String = Rows("SELECT UpdateDate FROM t_Mitumori")
        Assert.NotEqual("", szUpdated(0))

        ' Reopened: the saved figures; the save that keeps UpdateDate.
        frm = OpenEditor()
        Assert.Equal(8000D, CDec(frm.dv1.Rows(4).Cells("Kingaku").Value))
        Assert.Equal(4500D, CDec(frm.dv1.Rows(5).Cells("Kingaku").Value))
        frm.dv1.Rows(4).Cells("Num").Value = 5
        Handler(frm, "dv1_CellEndEdit", frm.dv1, New DataGridViewCellEventArgs(frm.dv1.Columns("Num").Index, 4))
        ' The quantity change to 5 must be saved without changing UpdateDate.
        Handler(frm, "最終更新日時を更新しないで上書き保存UToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        frm.Close()
        Application.DoEvents()
        Assert.Equal({"5"}, Rows("SELECT CAST(MitNum AS int) FROM t_MitMeisai WHERE Meisho LIKE '%塗装'"))
        Assert.Equal(szUpdated, Rows("SELECT UpdateDate FROM t_Mitumori"))
    End Sub

    ' An estimate stored with price-set number 0 (the column's default) opens with price set 1 listed.
    <Fact>
    Public Sub EstimateWithoutPriceSetListsPriceSetOne()
        NewStore("Mode=2", "MitID=1")
        AddEstimate()
        ' TankaNo 0 is the price-set number under test here.
        ModTable.UpdateRecord("UPDATE t_Mitumori SET TankaNo = 0", True)
        ModTable.UpdateRecord("INSERT INTO t_Bunrui (Code, Name) VALUES ('01', '仮設工事')", True)
        ModTable.UpdateRecord("INSERT INTO t_Meisai (ID1, Code, Name, Tanka1, Tanka2) VALUES (1, '001', '枠組足場', 1200, 1100)", True)
        Dim frm As frmMitMeisai = OpenEditor()
        ' 1200 is Tanka1, not Tanka2's 1100, so price set 1 is the one listed.
        Assert.Equal(1200D, CDec(frm.dvTanka.Rows(0).Cells("Tanka").Value))
        frm.Close()
        Application.DoEvents()
    End Sub

End Class
