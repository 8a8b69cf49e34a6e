Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports MitMeisai
Imports MitMeisai.ModVariable

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' One estimate opened in the editor as the product opens it: a store with masters and estimate 1
' (a layer 建築工事 with two priced rows and an empty one, then the tax rows), MitMeisai.ini with
' Mode 2, then frmStart shown, which opens the editor. Message boxes and the layer-name dialog are
' answered from a timer while the code waits on them.
Friend Class Editor
    Implements IDisposable

    Friend ReadOnly Form As frmMitMeisai
    Friend ReadOnly Messages As New List(Of String)
    Friend LayerName As String = ""
    Friend ReadOnly Folder As String
    Private ReadOnly closer As New Timer With {.Interval = 50}

    Private Shared ReadOnly Fixture() As String = {
        "INSERT INTO t_Corp (CompName, Eigyosho) VALUES ('山田建設株式会社', '本社')",
        "INSERT INTO t_MasOrder (No, szOrderNo, Kensaku, Name, Keisho, szPayJyoken, Eigyosho, TantoName, Yubin1, Adr1, Yubin2, Adr2) VALUES " &
            "(1, '0001', 'ヤマ', '山川工務店', '御中', '月末締翌月末払', '本店', '川口', '111-0001', '大阪市北区1', '222-0001', '京都市中京区2'), " &
            "(2, '0002', 'タニ', '谷口商事', '様', '', '名古屋店', '谷', '111-0002', '名古屋市3', '222-0002', '岐阜市4'), " &
            "(3, '0003', 'ヤマシ', '山下不動産', '御中', '', '', '', '111-0003', '札幌市5', '222-0003', '旭川市6')",
        "INSERT INTO t_MasEigyosho (No, Name) VALUES (1, '本社'), (2, '大阪支店')",
        "INSERT INTO t_MasEmploy (No, Name) VALUES (1, '佐藤'), (2, '鈴木')",
        "INSERT INTO t_Teikei (Teikei) VALUES ('一式'), ('別途工事')",
        "INSERT INTO t_Bunrui (Code, Name) VALUES ('01', '仮設工事')",
        "INSERT INTO t_Meisai (ID1, Code, Name, Kikaku, Unit, Genka, Tanka1, Tanka2, Tanka3, RomuGenka, RomuTanka1, Tekiyo) VALUES " &
            "(1, '001', '枠組足場', 'W900', 'm2', 800, 1200, 1100, 1000, 0.05, 0.1, '手すり先行')",
        "INSERT INTO tblMasRomuTanka (Todo, Meisho, KingakuTanka, KingakuGenka) VALUES ('東京都', '特殊作業員', 25000, 20000), ('大阪府', '大工', 23000, 19000)",
        "INSERT INTO t_Mitumori (FileInfo, No, Date, KojiYosiki, TaxKubun, TaxRate, TaxDecimal, HasuDecimal, OrderID, Atena, Keisho, Kenmei, Corp, Eigyosho, " &
            "MeishoKikaku, TankaNo, RowNo1, RowNo2, RowNo3, RowNo4, RowNo5, RowNo6, RowNoAuto, SetShiftAuto, ShiftCount, KikakuShiftCount, CreateDate, UpdateDate) VALUES " &
            "('事務所改修', '1101', '2026/12/01 00:00:00', 1, 1, 10, 1, 1, 1, '山川工務店', '御中', '事務所改修工事', '山田建設株式会社', '本社', " &
            "1, 1, 2, 6, 1, 3, 5, 7, 1, 1, 2, 2, '2026/12/01 00:00:00', '2026/12/01 00:00:00')",
        "INSERT INTO t_MitMeisai (MitID, LayNo1, LayNo, NoInLay, Category, Align, No, Meisho, MitNum, MitTanka, MitKingaku, GenNum, GenTanka, GenKingaku) VALUES " &
            "(1, 1, 1, 0, 2, 1, 1, '建築工事', 1, NULL, NULL, 1, NULL, NULL), " &
            "(1, 1, 2, 0, 1, 1, 2, '内装', 2, 5000, 10000, 2, 4000, 8000), " &
            "(1, 1, 2, 1, 1, 1, 3, '塗装', 3, 2000, 6000, 3, 1500, 4500), " &
            "(1, 1, 2, 2, 1, 1, 4, '', NULL, NULL, NULL, NULL, NULL, NULL), " &
            "(1, 1, 2, 0, 4, 2, 5, '建築工事　合計', NULL, NULL, NULL, NULL, NULL, NULL), " &
            "(1, 0, 0, 0, 5, 2, 30100, '税抜合計金額', NULL, NULL, NULL, NULL, NULL, NULL), " &
            "(1, 0, 0, 0, 6, 2, 30200, '消費税額', NULL, NULL, NULL, NULL, NULL, NULL), " &
            "(1, 0, 0, 0, 7, 2, 30300, '税込合計金額', NULL, NULL, NULL, NULL, NULL, NULL)"}

    Friend Sub New()
        Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("HOME", Folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, ".config"))
        Environment.SetEnvironmentVariable("SQLCLIENT_STORE_DIR", Path.Combine(Folder, "store"))
        Environment.SetEnvironmentVariable("TMPDIR", Folder)
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        bgSuper = False
        Dim szTemp As String = Path.Combine(Folder, ".config", "AlmeVel", "Mitumori", "temp")
        Directory.CreateDirectory(szTemp)
        File.WriteAllText(Path.Combine(szTemp, "MitMeisai.ini"),
                          "[Env]" & vbCrLf & "All User=False" & vbCrLf & "Mode=2" & vbCrLf & "MitID=1" & vbCrLf & "CorpID=1" & vbCrLf & "Server=True" & vbCrLf &
                          "MitumoriFolder=" & Folder & vbCrLf & "ShokeiStr=小計" & vbCrLf & "ZappiStr=雑費" & vbCrLf &
                          "NebikiStr=値引" & vbCrLf & "RomuhiStr=労務費" & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
        For Each szSql As String In Fixture
            ModTable.UpdateRecord(szSql, True)
        Next
        AddHandler closer.Tick, AddressOf Answer
        closer.Start()
        Dim start As New frmStart
        start.Show()
        Form = Application.OpenForms.OfType(Of frmMitMeisai)().Single()
        Pump(Function() CBool(GetType(frmMitMeisai).GetField("bgmInitEnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form)))
        ' The font files that FntCnv.exe (the stand-in) writes as the editor opens; 設定 reads them.
        Dim szFont As New FileInfo(Path.Combine(szTemp, "MitMeisai", "fntMei1.ini"))
        Pump(Function() szFont.Exists AndAlso szFont.Length > 0)
    End Sub

    ' Answers message boxes with OK (recording their text) and the layer-name dialog with LayerName.
    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                f.DialogResult = DialogResult.OK
            ElseIf TypeOf f Is frmMeisho AndAlso f.Visible Then
                CType(f, frmMeisho).txtMeisho.Text = LayerName
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ' Lets the forms run (timers, events) until bDone holds or 10 s have passed.
    Friend Shared Sub Pump(bDone As Func(Of Boolean), Optional iMs As Integer = 10000)
        Dim t As Date = Now.AddMilliseconds(iMs)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until bDone() OrElse Now > t
    End Sub

    ' 上書き保存, once the editor's timer has enabled it for the change.
    Friend Sub Save()
        Pump(Function() Form.保存SToolStripMenuItem.Enabled)
        Form.保存SToolStripMenuItem.PerformClick()
    End Sub

    ' Input through the X server as a user gives it: a click at point p of c, or xdotool's words.
    Friend Shared Sub Click(c As Control, p As Drawing.Point)
        Dim pt As Drawing.Point = c.PointToScreen(p)
        Xdotool("mousemove --sync " & pt.X & " " & pt.Y & " click 1")
    End Sub

    Friend Shared Sub Xdotool(szArgs As String)
        Process.Start(New ProcessStartInfo("xdotool", szArgs) With {.UseShellExecute = False}).WaitForExit()
        Pump(Function() False, 300)
    End Sub

    ' Puts the grid's current cell on the first line of row pair iPair (0-based).
    Friend Sub SelectPair(iPair As Integer)
        Pump(Function() False, 300)
        Form.dv1.ClearSelection()
        Form.dv1.CurrentCell = Form.dv1.Rows(iPair * 2).Cells("Meisho")
        Pump(Function() False, 200)
    End Sub

    ' The grid's rows as "Category:Meisho" (first line of each pair).
    Friend Function Rows() As String()
        Dim r As New List(Of String)
        For i As Integer = 0 To Form.dv1.Rows.Count - 2 Step 2
            r.Add(Form.dv1.Rows(i).Cells("Category").Value.ToString & ":" & Form.dv1.Rows(i).Cells("Meisho").Value.ToString.Trim())
        Next
        Return r.ToArray()
    End Function

    Friend Function Amount(iPair As Integer, Optional iLine As Integer = 0) As Decimal
        Return ModKingaku.GetKingaku(Form.dv1.Rows(iPair * 2 + iLine).Cells("Kingaku").Value)
    End Function

    Friend Shared Function Table(szSql As String) As DataTable
        Return ModTable.GetData(szSql, True)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.bgmChgFlag = False
        Form.dv1.bChgFlag = False
        Form.Close()
        If Form.frmgMitHyo IsNot Nothing Then Form.frmgMitHyo.Dispose()
        Form.Dispose()
        closer.Dispose()
    End Sub

End Class
