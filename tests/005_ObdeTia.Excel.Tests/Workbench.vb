Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the host product gives a workbook job before 実行: its own application-data folder with
''' the product's temp folder and tempSjis.txt, a template holding the named sheets, and the
''' destination path; the program's globals set as the ini and frmMain set them. Run closes the
''' code's message boxes and keeps their text.
''' </summary>
Friend Class Workbench
    Friend ReadOnly Home As String
    Friend ReadOnly Temp As String
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Errors As New List(Of String)
    Private ReadOnly Template As New XSSFWorkbook()

    Friend Sub New(szSheet As String, szTodo As String, ParamArray sheetNames() As String)
        Home = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home)
        Temp = Path.Combine(Home, "AlmeVel", "FenvovexPremium", "temp") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Temp)
        ObdeTia.ModMain.szgProductType = "FenvovexPM"
        ObdeTia.ModMain.szgSheet = szSheet
        ObdeTia.ModMain.szgTodo = szTodo
        ObdeTia.ModMain.igSeibikyoku = 3
        ObdeTia.ModMain.bgKani = False
        ObdeTia.ModMain.bgPrintImage = True
        ObdeTia.ModMain.igKousinShpNum = 0
        ObdeTia.ModMain.szgSrcFullPath = Path.Combine(Home, "template.xlsx")
        ObdeTia.ModMain.szgDstFullPath = Path.Combine(Home, "out.xlsx")
        For Each s In sheetNames
            Sheet(s)
        Next
    End Sub

    ''' <summary>The template's sheet of this name (made on first use).</summary>
    Friend Function Sheet(szName As String) As ISheet
        Return If(Template.GetSheet(szName), Template.CreateSheet(szName))
    End Function

    ''' <summary>Adds named rectangles to a template sheet, as the forms carry them.</summary>
    Friend Sub Shapes(szSheet As String, ParamArray names() As String)
        Dim d As XSSFDrawing = CType(Sheet(szSheet).CreateDrawingPatriarch(), XSSFDrawing)
        For i As Integer = 0 To names.Length - 1
            Dim s As XSSFSimpleShape = d.CreateSimpleShape(New XSSFClientAnchor(0, 0, 0, 0, i, 0, i + 1, 1))
            s.GetCTShape().nvSpPr.cNvPr.name = names(i)
        Next
    End Sub

    ''' <summary>tempSjis.txt as the host writes it: "item","value" lines in Shift_JIS.</summary>
    Friend Sub Items(ParamArray pairs() As String)
        Dim sb As New StringBuilder()
        For i As Integer = 0 To pairs.Length - 2 Step 2
            sb.Append("""" & pairs(i) & """,""" & pairs(i + 1) & """" & vbCrLf)
        Next
        File.WriteAllText(Temp & "tempSjis.txt", sb.ToString(), Encoding.GetEncoding("Shift_JIS"))
    End Sub

    Friend Sub SaveTemplate()
        Using fs As New FileStream(ObdeTia.ModMain.szgSrcFullPath, FileMode.Create)
            Template.Write(fs)
        End Using
    End Sub

    ''' <summary>
    ''' Saves the template and runs the job. A timer that ticks inside the message box's loop closes
    ''' each box (Cancel where there is one) and keeps its text in Messages, and in Errors the
    ''' exception the code had caught when it showed the box.
    ''' </summary>
    Friend Sub Run(job As Action)
        SaveTemplate()
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, AddressOf CloseMessageBoxes
            closer.Start()
            job()
        End Using
    End Sub

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                Dim ex As Exception = Err.GetException()
                If ex IsNot Nothing Then Errors.Add(ex.GetType().Name & ": " & ex.Message & " " & ex.StackTrace.Split(CChar(vbLf)).FirstOrDefault(Function(l) l.Contains("ObdeTia.Mod")))
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>The saved workbook (the destination file).</summary>
    Friend Function Result() As IWorkbook
        Assert.True(File.Exists(ObdeTia.ModMain.szgDstFullPath), "no workbook saved; messages: " & String.Join(" / ", Messages) & "; errors: " & String.Join(" / ", Errors))
        Using fs As New FileStream(ObdeTia.ModMain.szgDstFullPath, FileMode.Open, FileAccess.Read)
            Return WorkbookFactory.Create(fs)
        End Using
    End Function

    ''' <summary>The text of a cell of the saved workbook ("" for an empty one).</summary>
    Friend Function Cell(szSheet As String, szAddress As String) As String
        Dim wb As IWorkbook = Result()
        Dim s As ISheet = wb.GetSheet(szSheet)
        Assert.NotNull(s)
        Dim ref As New CellReference(szAddress)
        Dim row As IRow = s.GetRow(ref.Row)
        Dim c As ICell = If(row Is Nothing, Nothing, row.GetCell(ref.Col))
        Return If(c Is Nothing, "", New DataFormatter().FormatCellValue(c))
    End Function

    ''' <summary>Names of the shapes on a sheet of the saved workbook.</summary>
    Friend Function ShapeNames(szSheet As String) As List(Of String)
        Dim d As XSSFDrawing = TryCast(Result().GetSheet(szSheet).DrawingPatriarch, XSSFDrawing)
        If d Is Nothing Then Return New List(Of String)
        Return d.GetShapes().Select(Function(s) s.ShapeName).ToList()
    End Function

    ''' <summary>The text of a named shape on a sheet of the saved workbook.</summary>
    Friend Function ShapeText(szSheet As String, szName As String) As String
        Dim d As XSSFDrawing = CType(Result().GetSheet(szSheet).DrawingPatriarch, XSSFDrawing)
        Return CType(d.GetShapes().First(Function(s) s.ShapeName = szName), XSSFSimpleShape).Text
    End Function
End Class
