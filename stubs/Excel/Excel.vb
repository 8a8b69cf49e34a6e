' Stand-in for Microsoft Excel, which 005_ObdeTia drives late-bound through
' CreateObject("Excel.Application"). There is no COM here: Microsoft.VisualBasic's CreateObject finds
' the class below by its ProgId among the assemblies beside the program. It is not a rebuilt Excel:
' it holds only the members 005 calls and hands the workbook work on to NPOI. Workbooks.Open reads
' the file, sheets and shapes are those of the file (a missing one throws, as in Excel), written
' values and formats go into its cells, and setting Visible = True (where Excel shows the finished
' workbook) saves every open workbook to the file it was opened from. Formatting that NPOI cannot
' apply in a call or two is accepted and left out.
Option Strict Off
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

<ComVisible(True), ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks()
    Private bVisible As Boolean

    ''' <summary>The sheets of the active (last opened) workbook.</summary>
    Public ReadOnly Property Sheets As Sheets
        Get
            If Workbooks.List.Count = 0 Then Throw New COMException("ブックが開かれていません。")
            Return Workbooks.List(Workbooks.List.Count - 1).Sheets
        End Get
    End Property

    ''' <summary>Showing Excel shows the finished workbooks: here they are saved to their files.</summary>
    Public Property Visible As Boolean
        Get
            Return bVisible
        End Get
        Set(value As Boolean)
            bVisible = value
            If value Then
                For Each wb In Workbooks.List
                    wb.Save()
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored but read by no member here, so it changes nothing. In Excel, setting it to False
    ''' suppresses prompts and alert messages while the code runs.
    ''' </summary>
    Public Property DisplayAlerts As Boolean = True

    ''' <summary>Quitting closes the workbooks without saving them.</summary>
    Public Sub Quit()
        Workbooks.List.Clear()
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly List As New List(Of Workbook)

    Public Function Open(Filename As String) As Workbook
        Dim wb As New Workbook(Filename.Replace("\"c, Path.DirectorySeparatorChar))
        List.Add(wb)
        Return wb
    End Function
End Class

Public Class Workbook
    Friend ReadOnly FileName As String
    Friend ReadOnly Book As IWorkbook

    Friend Sub New(szFname As String)
        FileName = szFname
        Using ms As New MemoryStream(File.ReadAllBytes(szFname))
            Book = WorkbookFactory.Create(ms)
        End Using
    End Sub

    Public ReadOnly Property Sheets As Sheets
        Get
            Return New Sheets(Me)
        End Get
    End Property

    Public Sub Save()
        Using fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            Book.Write(fs)
        End Using
    End Sub
End Class

Public Class Sheets
    Implements IEnumerable
    Private ReadOnly Wb As Workbook

    Friend Sub New(wb As Workbook)
        Me.Wb = wb
    End Sub

    ''' <summary>A sheet by its name or 1-based position; a missing one throws, as in Excel.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            Dim i As Integer
            If TypeOf Index Is String Then
                i = Wb.Book.GetSheetIndex(CStr(Index))
            Else
                i = CInt(Index) - 1
            End If
            If i < 0 OrElse i >= Wb.Book.NumberOfSheets Then
                Throw New COMException("インデックスが有効範囲にありません。(" & CStr(Index) & ")", &H8002000B)
            End If
            Return New Worksheet(Wb, Wb.Book.GetSheetAt(i))
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim list As New List(Of Worksheet)
        For i As Integer = 0 To Wb.Book.NumberOfSheets - 1
            list.Add(New Worksheet(Wb, Wb.Book.GetSheetAt(i)))
        Next
        Return list.GetEnumerator()
    End Function
End Class

Public Class Worksheet
    Friend ReadOnly Wb As Workbook
    Friend ReadOnly Sheet As ISheet

    Friend Sub New(wb As Workbook, sheet As ISheet)
        Me.Wb = wb
        Me.Sheet = sheet
    End Sub

    Public Property Name As String
        Get
            Return Sheet.SheetName
        End Get
        Set(value As String)
            Wb.Book.SetSheetName(Wb.Book.GetSheetIndex(Sheet), value)
        End Set
    End Property

    ''' <summary>Cells(row, column): column is a number or column letters.</summary>
    Public Property Cells(RowIndex As Object, ColumnIndex As Object) As Object
        Get
            Dim r As Integer = CInt(RowIndex) - 1
            Dim c As Integer
            If TypeOf ColumnIndex Is String AndAlso Not IsNumeric(ColumnIndex) Then
                c = CellReference.ConvertColStringToIndex(CStr(ColumnIndex))
            Else
                c = CInt(ColumnIndex) - 1
            End If
            Return New Global.Excel.Range(Me, New CellRangeAddress(r, r, c, c))
        End Get
        Set(value As Object)
            Cells(RowIndex, ColumnIndex).Value = value
        End Set
    End Property

    ''' <summary>Range("A1") or Range("A1:B2").</summary>
    Public Property Range(Cell1 As Object) As Object
        Get
            Return New Global.Excel.Range(Me, CellRangeAddress.ValueOf(CStr(Cell1).Replace("$", "")))
        End Get
        Set(value As Object)
            Range(Cell1).Value = value
        End Set
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Return New Shapes(Me)
        End Get
    End Property

    ''' <summary>Copies the sheet beside itself; the copy is named "name (2)", "name (3)"... as Excel does.</summary>
    Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
        ' Excel takes off only a last " (n)", keeping any other space (NPOI trims the name)
        Dim m = Text.RegularExpressions.Regex.Match(Sheet.SheetName, "^(.+) \((\d+)\)$")
        Dim szBase As String = If(m.Success, m.Groups(1).Value, Sheet.SheetName)
        Dim k As Integer = If(m.Success, CInt(m.Groups(2).Value) + 1, 2)
        While Wb.Book.GetSheetIndex(szBase & " (" & k & ")") >= 0
            k += 1
        End While
        Dim copied As ISheet = Wb.Book.CloneSheet(Wb.Book.GetSheetIndex(Sheet))
        If (szBase & " (" & k & ")").Length <= 31 Then Wb.Book.SetSheetName(Wb.Book.GetSheetIndex(copied), szBase & " (" & k & ")")
        Dim pos As Integer
        If After IsNot Nothing Then
            pos = Wb.Book.GetSheetIndex(CType(After, Worksheet).Sheet) + 1
        ElseIf Before IsNot Nothing Then
            pos = Wb.Book.GetSheetIndex(CType(Before, Worksheet).Sheet)
        Else
            ' With neither Before nor After given, the copy goes last in the same workbook. Excel
            ' instead puts the copy alone in a new workbook.
            pos = Wb.Book.NumberOfSheets - 1
        End If
        Wb.Book.SetSheetOrder(copied.SheetName, pos)
    End Sub

    Public Sub Activate()
        Wb.Book.SetActiveSheet(Wb.Book.GetSheetIndex(Sheet))
    End Sub

    Public Sub [Select](Optional Replace As Object = Nothing)
        ' Replace is ignored, and the sheet only becomes active. In Excel, passing Replace as
        ' False adds the sheet to the current selection of sheets instead of replacing it.
        Activate()
    End Sub

    ' Position and size in points, from the sheet's column widths and row heights
    Friend Function ColWidth(c As Integer) As Double
        If Sheet.IsColumnHidden(c) Then Return 0
        Return Sheet.GetColumnWidthInPixels(c) * 0.75
    End Function

    Friend Function RowHeight(r As Integer) As Double
        Dim row As IRow = Sheet.GetRow(r)
        If row Is Nothing Then Return Sheet.DefaultRowHeightInPoints
        If row.ZeroHeight Then Return 0
        Return row.HeightInPoints
    End Function

    Friend Function ColLeft(c As Integer) As Double
        Dim x As Double = 0
        For i As Integer = 0 To c - 1
            x += ColWidth(i)
        Next
        Return x
    End Function

    Friend Function RowTop(r As Integer) As Double
        Dim y As Double = 0
        For i As Integer = 0 To r - 1
            y += RowHeight(i)
        Next
        Return y
    End Function
End Class

Public Class Range
    Friend ReadOnly Ws As Worksheet
    Friend ReadOnly Area As CellRangeAddress

    Friend Sub New(ws As Worksheet, area As CellRangeAddress)
        Me.Ws = ws
        Me.Area = area
    End Sub

    Friend Iterator Function EachCell() As IEnumerable(Of ICell)
        For r As Integer = Area.FirstRow To Area.LastRow
            Dim row As IRow = CellUtil.GetRow(r, Ws.Sheet)
            For c As Integer = Area.FirstColumn To Area.LastColumn
                Yield CellUtil.GetCell(row, c)
            Next
        Next
    End Function

    Private Sub SetStyle(szProperty As String, value As Object)
        For Each cell In EachCell()
            CellUtil.SetCellStyleProperty(cell, szProperty, value)
        Next
    End Sub

    ''' <summary>The value of the first cell; setting it fills every cell of the range.</summary>
    Public Property Value As Object
        Get
            ' Only the first cell is read, even for a range of several cells. Excel returns a
            ' two-dimensional array of every cell's value for such a range.
            Dim row As IRow = Ws.Sheet.GetRow(Area.FirstRow)
            Dim cell As ICell = If(row Is Nothing, Nothing, row.GetCell(Area.FirstColumn))
            If cell Is Nothing Then Return Nothing
            Dim t As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case t
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Numeric
                    Return cell.NumericCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(value As Object)
            ' A cell of the file cannot hold a NUL character (the code pads digits with them)
            If TypeOf value Is String Then value = CStr(value).Replace(vbNullChar, "")
            For Each cell In EachCell()
                If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                    cell.SetBlank()
                ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
                    cell.SetCellValue(CStr(value))
                ElseIf TypeOf value Is Boolean Then
                    cell.SetCellValue(CBool(value))
                ElseIf TypeOf value Is Date Then
                    cell.SetCellValue(CDate(value))
                Else
                    cell.SetCellValue(CDbl(value))
                End If
            Next
        End Set
    End Property

    Public Sub Merge(Optional Across As Object = Nothing)
        ' Across is ignored, so the whole range becomes one merged area. In Excel, passing Across
        ' as True merges each row of the range separately.
        MergeCells = True
    End Sub

    ''' <summary>True when the range lies in one merged area. Setting it replaces the merged areas it touches.</summary>
    Public Property MergeCells As Object
        Get
            For Each m In Ws.Sheet.MergedRegions
                If m.IsInRange(Area.FirstRow, Area.FirstColumn) AndAlso m.IsInRange(Area.LastRow, Area.LastColumn) Then Return True
            Next
            Return False
        End Get
        Set(value As Object)
            For i As Integer = Ws.Sheet.NumMergedRegions - 1 To 0 Step -1
                If Ws.Sheet.GetMergedRegion(i).Intersects(Area) Then Ws.Sheet.RemoveMergedRegion(i)
            Next
            If CBool(value) AndAlso Area.NumberOfCells > 1 Then Ws.Sheet.AddMergedRegion(Area)
        End Set
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(Me)
        End Get
    End Property

    ''' <summary>Excel's xlHAlign constants (xlCenter -4108, xlLeft -4131, xlRight -4152 ...).</summary>
    Public WriteOnly Property HorizontalAlignment As Object
        Set(value As Object)
            Dim align As NPOI.SS.UserModel.HorizontalAlignment
            Select Case CInt(value)
                Case -4108 : align = NPOI.SS.UserModel.HorizontalAlignment.Center
                Case -4131 : align = NPOI.SS.UserModel.HorizontalAlignment.Left
                Case -4152 : align = NPOI.SS.UserModel.HorizontalAlignment.Right
                Case -4130 : align = NPOI.SS.UserModel.HorizontalAlignment.Justify
                Case -4117 : align = NPOI.SS.UserModel.HorizontalAlignment.Distributed
                Case 5 : align = NPOI.SS.UserModel.HorizontalAlignment.Fill
                Case 7 : align = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
                Case Else : align = NPOI.SS.UserModel.HorizontalAlignment.General
            End Select
            SetStyle(CellUtil.ALIGNMENT, align)
        End Set
    End Property

    Public WriteOnly Property NumberFormatLocal As Object
        Set(value As Object)
            SetStyle(CellUtil.DATA_FORMAT, Ws.Wb.Book.CreateDataFormat().GetFormat(CStr(value)))
        End Set
    End Property

    Public WriteOnly Property ShrinkToFit As Object
        Set(value As Object)
            SetStyle(CellUtil.SHRINK_TO_FIT, CBool(value))
        End Set
    End Property

    Public WriteOnly Property WrapText As Object
        Set(value As Object)
            SetStyle(CellUtil.WRAP_TEXT, CBool(value))
        End Set
    End Property

    ''' <summary>Degrees, or xlVertical (-4166), xlUpward (-4171), xlDownward (-4170), xlHorizontal (-4128).</summary>
    Public WriteOnly Property Orientation As Object
        Set(value As Object)
            Dim rot As Short
            Select Case CInt(value)
                Case -4166 : rot = 255
                Case -4171 : rot = 90
                Case -4170 : rot = -90
                Case -4128 : rot = 0
                Case Else : rot = CShort(value)
            End Select
            SetStyle(CellUtil.ROTATION, rot)
        End Set
    End Property

    ''' <summary>Borders(xlEdgeLeft 7 | xlEdgeTop 8 | xlEdgeBottom 9 | xlEdgeRight 10).</summary>
    Public ReadOnly Property Borders(Index As Object) As Border
        Get
            Return New Border(Me, CInt(Index))
        End Get
    End Property

    Public ReadOnly Property Left As Double
        Get
            Return Ws.ColLeft(Area.FirstColumn)
        End Get
    End Property

    Public ReadOnly Property Top As Double
        Get
            Return Ws.RowTop(Area.FirstRow)
        End Get
    End Property

    Public ReadOnly Property Width As Double
        Get
            Return Ws.ColLeft(Area.LastColumn + 1) - Ws.ColLeft(Area.FirstColumn)
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return Ws.RowTop(Area.LastRow + 1) - Ws.RowTop(Area.FirstRow)
        End Get
    End Property
End Class

Public Class Font
    Private ReadOnly Rng As Range

    Friend Sub New(rng As Range)
        Me.Rng = rng
    End Sub

    ' Gives each cell its font with the size or the underline changed: one of the book's fonts, or a new one
    Private Sub Change(dPoints As Double, u As FontUnderlineType?)
        Dim book As IWorkbook = Rng.Ws.Wb.Book
        For Each cell In Rng.EachCell()
            Dim f As IFont = cell.CellStyle.GetFont(book)
            Dim height As Short = If(dPoints > 0, CShort(dPoints * 20), CShort(f.FontHeight))
            Dim ul As FontUnderlineType = If(u, f.Underline)
            Dim nf As IFont = book.FindFont(f.IsBold, f.Color, height, f.FontName, f.IsItalic, f.IsStrikeout, f.TypeOffset, ul)
            If nf Is Nothing Then
                nf = book.CreateFont()
                nf.FontName = f.FontName
                nf.FontHeight = height
                nf.IsBold = f.IsBold
                nf.IsItalic = f.IsItalic
                nf.IsStrikeout = f.IsStrikeout
                nf.Color = f.Color
                nf.TypeOffset = f.TypeOffset
                nf.Underline = ul
            End If
            CellUtil.SetFont(cell, nf)
        Next
    End Sub

    Public WriteOnly Property Size As Object
        Set(value As Object)
            Change(CDbl(value), Nothing)
        End Set
    End Property

    ''' <summary>xlUnderlineStyleNone (-4142) or False, xlUnderlineStyleSingle (2) or True, xlUnderlineStyleDouble (-4119).</summary>
    Public WriteOnly Property Underline As Object
        Set(value As Object)
            Dim u As FontUnderlineType
            If TypeOf value Is Boolean Then
                u = If(CBool(value), FontUnderlineType.Single, FontUnderlineType.None)
            Else
                Select Case CInt(value)
                    Case 2 : u = FontUnderlineType.Single
                    Case -4119 : u = FontUnderlineType.Double
                    Case 4 : u = FontUnderlineType.SingleAccounting
                    Case 5 : u = FontUnderlineType.DoubleAccounting
                    Case Else : u = FontUnderlineType.None
                End Select
            End If
            Change(0, u)
        End Set
    End Property
End Class

Public Class Border
    Private ReadOnly Rng As Range
    Private ReadOnly Index As Integer

    Friend Sub New(rng As Range, index As Integer)
        Me.Rng = rng
        Me.Index = index
    End Sub

    ''' <summary>xlContinuous (1), xlDash (-4115), xlDot (-4118), xlDouble (-4119), xlLineStyleNone (-4142).</summary>
    Public WriteOnly Property LineStyle As Object
        Set(value As Object)
            Dim style As BorderStyle
            Select Case CInt(value)
                Case 1 : style = BorderStyle.Thin
                Case -4115 : style = BorderStyle.Dashed
                Case -4118 : style = BorderStyle.Dotted
                Case -4119 : style = BorderStyle.Double
                ' Excel's other line styles, such as xlDashDot (4), fall to None here, which
                ' removes the border instead of drawing it.
                Case Else : style = BorderStyle.None
            End Select
            Dim a As CellRangeAddress = Rng.Area
            ' Other indexes, such as xlInsideVertical (11) and xlInsideHorizontal (12), are
            ' ignored here. Excel draws those borders between the cells of the range.
            Select Case Index
                Case 7 : RegionUtil.SetBorderLeft(style, a, Rng.Ws.Sheet)
                Case 8 : RegionUtil.SetBorderTop(style, a, Rng.Ws.Sheet)
                Case 9 : RegionUtil.SetBorderBottom(style, a, Rng.Ws.Sheet)
                Case 10 : RegionUtil.SetBorderRight(style, a, Rng.Ws.Sheet)
            End Select
        End Set
    End Property
End Class

Public Class Shapes
    Implements IEnumerable
    Private ReadOnly Ws As Worksheet

    Friend Sub New(ws As Worksheet)
        Me.Ws = ws
    End Sub

    Private ReadOnly Property Drawing As Object
        Get
            Return If(Ws.Sheet.DrawingPatriarch, Ws.Sheet.CreateDrawingPatriarch())
        End Get
    End Property

    Private Function List() As List(Of Shape)
        Dim result As New List(Of Shape)
        If Ws.Sheet.DrawingPatriarch Is Nothing Then Return result
        Dim d As Object = Drawing
        For Each s In d.GetShapes()
            result.Add(New Shape(d, s))
        Next
        Return result
    End Function

    ''' <summary>A shape by its name or 1-based position; a missing one throws, as in Excel.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Shape
        Get
            Dim all As List(Of Shape) = List()
            If TypeOf Index Is String Then
                For Each s In all
                    If s.Name = CStr(Index) Then Return s
                Next
            ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= all.Count Then
                Return all(CInt(Index) - 1)
            End If
            Throw New ArgumentException("指定した名前のアイテムが見つかりませんでした。(" & CStr(Index) & ")")
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List().GetEnumerator()
    End Function

    ''' <summary>A line from (BeginX, BeginY) to (EndX, EndY), in points.</summary>
    Public Function AddLine(BeginX As Object, BeginY As Object, EndX As Object, EndY As Object) As Shape
        Dim s As Object = Place(Math.Min(CDbl(BeginX), CDbl(EndX)), Math.Min(CDbl(BeginY), CDbl(EndY)),
                                Math.Abs(CDbl(EndX) - CDbl(BeginX)), Math.Abs(CDbl(EndY) - CDbl(BeginY)), True)
        ' A line drawn right-to-left or bottom-to-top is its box flipped
        Dim flipH As Boolean = CDbl(EndX) < CDbl(BeginX), flipV As Boolean = CDbl(EndY) < CDbl(BeginY)
        If TypeOf s Is XSSFSimpleShape Then
            Dim xfrm = CType(s, XSSFSimpleShape).GetCTShape().spPr.xfrm
            xfrm.flipH = flipH
            xfrm.flipV = flipV
        Else
            s.FlipHorizontal = flipH
            s.FlipVertical = flipV
        End If
        Return New Shape(Drawing, s)
    End Function

    ''' <summary>AddShape(msoShapeRectangle 1 | msoShapeOval 9 | ..., Left, Top, Width, Height), in points.</summary>
    Public Function AddShape(Type As Object, Left As Object, Top As Object, Width As Object, Height As Object) As Shape
        Dim s As Object = Place(CDbl(Left), CDbl(Top), CDbl(Width), CDbl(Height), False)
        If TypeOf s Is XSSFSimpleShape Then
            ' Every type but 9 becomes a rectangle here. Excel draws whatever AutoShape the type
            ' number names.
            s.ShapeType = If(CInt(Type) = 9, ShapeTypes.Ellipse, ShapeTypes.Rectangle)
        Else
            s.ShapeType = If(CInt(Type) = 9, HSSFSimpleShape.OBJECT_TYPE_OVAL, HSSFSimpleShape.OBJECT_TYPE_RECTANGLE)
        End If
        Return New Shape(Drawing, s)
    End Function

    ' A new simple shape over the box (x, y, w, h) in points, anchored to the cells under it
    Private Function Place(x As Double, y As Double, w As Double, h As Double, bLine As Boolean) As Object
        Dim c1, r1, c2, r2 As Integer
        Dim dx1, dy1, dx2, dy2 As Double
        Locate(x, y, c1, dx1, r1, dy1)
        Locate(x + w, y + h, c2, dx2, r2, dy2)
        Dim d As Object = Drawing
        If TypeOf d Is XSSFDrawing Then
            Const EMU As Integer = 12700
            Dim anchor As New XSSFClientAnchor(CInt(dx1 * EMU), CInt(dy1 * EMU), CInt(dx2 * EMU), CInt(dy2 * EMU), c1, r1, c2, r2)
            Dim s As XSSFSimpleShape = CType(d, XSSFDrawing).CreateSimpleShape(anchor)
            If bLine Then s.ShapeType = ShapeTypes.Line
            Return s
        Else
            Dim anchor As New HSSFClientAnchor(Frac(dx1, Ws.ColWidth(c1), 1023), Frac(dy1, Ws.RowHeight(r1), 255),
                                               Frac(dx2, Ws.ColWidth(c2), 1023), Frac(dy2, Ws.RowHeight(r2), 255), c1, r1, c2, r2)
            Dim s As HSSFSimpleShape = CType(d, HSSFPatriarch).CreateSimpleShape(anchor)
            If bLine Then s.ShapeType = HSSFSimpleShape.OBJECT_TYPE_LINE
            Return s
        End If
    End Function

    Private Shared Function Frac(d As Double, size As Double, full As Integer) As Integer
        Return If(size <= 0, 0, CInt(Math.Min(full, d / size * full)))
    End Function

    ' The cell (column, row) under the point (x, y) and the offset in points within it
    Private Sub Locate(x As Double, y As Double, ByRef c As Integer, ByRef dx As Double, ByRef r As Integer, ByRef dy As Double)
        c = 0
        While x >= Ws.ColWidth(c) AndAlso c < 16383
            x -= Ws.ColWidth(c)
            c += 1
        End While
        r = 0
        While y >= Ws.RowHeight(r) AndAlso r < 1048575
            y -= Ws.RowHeight(r)
            r += 1
        End While
        dx = x
        dy = y
    End Sub
End Class

Public Class Shape
    Private ReadOnly Drawing As Object
    Friend ReadOnly Shp As Object

    Friend Sub New(drawing As Object, shp As Object)
        Me.Drawing = drawing
        Me.Shp = shp
    End Sub

    Public Property Name As String
        Get
            Return If(Shp.ShapeName, "")
        End Get
        Set(value As String)
            ' Only shapes of an .xlsx book are renamed. A shape of an .xls book keeps its old
            ' name, while Excel renames shapes in either format.
            If TypeOf Shp Is XSSFSimpleShape Then
                CType(Shp, XSSFSimpleShape).GetCTShape().nvSpPr.cNvPr.name = value
            ElseIf TypeOf Shp Is XSSFConnector Then
                CType(Shp, XSSFConnector).GetCTConnector().nvCxnSpPr.cNvPr.name = value
            End If
        End Set
    End Property

    Public Sub Delete()
        If TypeOf Drawing Is XSSFDrawing Then
            CType(Drawing, XSSFDrawing).GetCTDrawing().CellAnchors.Remove(CType(Shp, XSSFShape).cellanchor)
        Else
            CType(Drawing, HSSFPatriarch).RemoveShape(CType(Shp, HSSFShape))
        End If
    End Sub

    Public ReadOnly Property TextFrame As TextFrame
        Get
            Return New TextFrame(Me)
        End Get
    End Property

    Public ReadOnly Property Line As LineFormat
        Get
            Return New LineFormat(Me)
        End Get
    End Property

    Public ReadOnly Property Fill As FillFormat
        Get
            Return New FillFormat(Me)
        End Get
    End Property
End Class

Public Class TextFrame
    Private ReadOnly Shape As Shape

    Friend Sub New(shape As Shape)
        Me.Shape = shape
    End Sub

    Public Function Characters(Optional Start As Object = Nothing, Optional Length As Object = Nothing) As Characters
        ' Start and Length are ignored, so Text reads and replaces the shape's whole text. In
        ' Excel they select the run of characters from Start onward.
        Return New Characters(Shape)
    End Function
End Class

Public Class Characters
    Private ReadOnly Shape As Shape

    Friend Sub New(shape As Shape)
        Me.Shape = shape
    End Sub

    Public Property Text As String
        Get
            If TypeOf Shape.Shp Is XSSFSimpleShape Then Return CType(Shape.Shp, XSSFSimpleShape).Text
            Dim s As IRichTextString = CType(Shape.Shp, HSSFSimpleShape).String
            Return If(s Is Nothing, "", s.String)
        End Get
        Set(value As String)
            If TypeOf Shape.Shp Is XSSFSimpleShape Then
                CType(Shape.Shp, XSSFSimpleShape).SetText(value)
            Else
                CType(Shape.Shp, HSSFSimpleShape).String = New HSSFRichTextString(value)
            End If
        End Set
    End Property
End Class

Public Class LineFormat
    Private ReadOnly Shape As Shape

    Friend Sub New(shape As Shape)
        Me.Shape = shape
    End Sub

    Public WriteOnly Property Visible As Object
        Set(value As Object)
            Shape.Shp.LineStyle = If(CBool(value), NPOI.SS.UserModel.LineStyle.Solid, NPOI.SS.UserModel.LineStyle.None)
        End Set
    End Property

    Public ReadOnly Property ForeColor As ColorFormat
        Get
            Return New ColorFormat(Shape)
        End Get
    End Property
End Class

Public Class ColorFormat
    Private ReadOnly Shape As Shape

    Friend Sub New(shape As Shape)
        Me.Shape = shape
    End Sub

    ''' <summary>The colour as VB's RGB() gives it: red + green * 256 + blue * 65536.</summary>
    Public WriteOnly Property RGB As Object
        Set(value As Object)
            Dim v As Integer = CInt(value)
            Shape.Shp.SetLineStyleColor(v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
        End Set
    End Property
End Class

Public Class FillFormat
    Private ReadOnly Shape As Shape

    Friend Sub New(shape As Shape)
        Me.Shape = shape
    End Sub

    ''' <summary>1 leaves the shape unfilled.</summary>
    Public WriteOnly Property Transparency As Object
        Set(value As Object)
            ' Values below 1 leave the fill as it is. Excel accepts any fraction from 0 (opaque)
            ' to 1 (clear) and fades the fill by that amount.
            Shape.Shp.IsNoFill = CDbl(value) >= 1
        End Set
    End Property
End Class
