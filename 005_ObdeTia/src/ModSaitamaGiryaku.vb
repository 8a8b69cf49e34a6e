''' <summary>
''' Builds a filled-in Excel workbook from a template and a temporary key/value text file, driving
''' Excel through late-bound COM automation. SaitamaGiryakuExOutMain checks the template exists,
''' confirms any overwrite, copies the template to the destination, starts Excel on the copy and
''' hands it to SaitamaGiryakuExOut. That routine first has 必要なシート数をコピー count the numbered row
''' entries and clone the template sheet so that each sheet holds nine rows. It then fills the
''' header cells and nine rows on every sheet. getSheetName must match the names Excel gives copied
''' sheets, because both the copier and the fill loop look sheets up by those names.
''' </summary>
Module ModSaitamaGiryaku

    ''' <summary>
    ''' Name of the template sheet, and also the base that getSheetName uses for the names of copied
    ''' sheets.
    ''' </summary>
    Private Const szgSheetNameOrg As String = "Sheet1"

    Public Sub SaitamaGiryakuExOutMain()

        If System.IO.File.Exists(szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Cancel leaves the existing file untouched. The delete is needed because File.Copy
        ' without the overwrite flag throws if the destination exists.
        If System.IO.File.Exists(szgDstFullPath) Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", vbOKCancel, "エクセル出力") = vbCancel Then
                Exit Sub
            Else
                System.IO.File.Delete(szgDstFullPath)
            End If
        End If
        System.IO.File.Copy(szgSrcFullPath, szgDstFullPath)

        Try
            ' Late binding: if Excel cannot be created, the exception lands in the catch below.
            ' Excel is left running for the user and is not quit here.
            Dim objExcel As Object = CreateObject("Excel.Application")

            objExcel.workbooks.open(szgDstFullPath)
            SaitamaGiryakuExOut(objExcel, True)

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try
    End Sub

    Public Sub SaitamaGiryakuExOut( _
                    ByRef objExcel As Object, _
                    bVisible As Boolean)
        ' Reads every value from tempSjis.txt in the temporary folder through getItemData. Header
        ' items are repeated on each sheet, and row entries are spread nine per sheet.
        Dim szFnameSjis As String
        Dim sheet As Object = Nothing
        Dim szValue As String = ""
        Dim wGengo As String = ""
        Dim wDay As String = ""
        Dim wMonth As String = ""
        Dim wYear As String = ""
        Dim i As Integer = 0
        Dim r As Integer = 0
        Dim iYosiNo As Integer = 0
        Dim iNumSheet As Integer = 0
        Dim szSheet As String = ""
        Dim tmpDate As Date = Now
        Dim szTmp As String = ""


        szFnameSjis = GetTmpFolder()
        AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "tempSjis.txt"

        If System.IO.File.Exists(szFnameSjis) = False Then
            MsgBox("ファイルがありません（" + szFnameSjis + "）", MsgBoxStyle.Information, "エクセル出力")
            ' Shows Excel even on this early exit, so the opened workbook does not stay hidden.
            objExcel.visible = True
            Exit Sub
        End If

        Try
            sheet = objExcel.sheets(szgSheetNameOrg)
            ' Runs before any copy is made, so every cloned sheet comes from the sheet as it is
            ' after this call.
            DeleteAddShape(sheet)

            必要なシート数をコピー(szFnameSjis, objExcel, sheet, iNumSheet)
            szSheet = szgSheetNameOrg
            iYosiNo = 0
            Do
                sheet = objExcel.sheets(szSheet)
                With sheet
                    ' A ja-JP culture with the Japanese calendar makes "gg" format the era name
                    ' and "y"/"yy" format the era year, not the Gregorian year.
                    Dim objJpCalendar As New System.Globalization.CultureInfo("ja-JP", True)
                    objJpCalendar.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                    .Range("S39:FK108").ShrinkToFit = True

                    ' Empty values leave the template's cell content as it is.
                    szValue = getItemData(szFnameSjis, "name")  '名称
                    If szValue.Length > 0 Then
                        .Cells(25, "AH") = szValue
                    End If

                    szValue = getItemData(szFnameSjis, "eigyo") '営業所所在地
                    If szValue.Length > 0 Then
                        .Cells(32, "AH") = szValue
                    End If

                    szValue = getItemData(szFnameSjis, "birthday")
                    If IsDate(szValue) Then
                        tmpDate = szValue
                        ' The era and era year are separated by two full-width spaces to fit the
                        ' form layout.
                        szTmp = tmpDate.ToString("gg　　y", objJpCalendar)
                        .cells(26, "DH") = szTmp
                        szTmp = tmpDate.ToString("MM", objJpCalendar)
                        .cells(26, "EE") = szTmp
                        szTmp = tmpDate.ToString("dd", objJpCalendar)
                        .cells(26, "ER") = szTmp
                    End If

                    szValue = getItemData(szFnameSjis, "shokumei")
                    If szValue.Length > 0 Then
                        .Cells(32, "DH") = szValue
                    End If

                    szValue = getItemData(szFnameSjis, "hiduke")
                    If IsDate(szValue) Then
                        tmpDate = szValue
                        ' "yy" gives a two-digit era year; MM and dd are zero-padded.
                        szTmp = tmpDate.ToString("yy", objJpCalendar)
                        .cells(117, "AF") = szTmp
                        szTmp = tmpDate.ToString("MM", objJpCalendar)
                        .cells(117, "AW") = szTmp
                        szTmp = tmpDate.ToString("dd", objJpCalendar)
                        .cells(117, "BN") = szTmp
                    End If

                    szValue = getItemData(szFnameSjis, "shomeisha")
                    If szValue.Length > 0 Then
                        .Cells(117, "DG") = szValue
                    End If

                    ' Row blocks start at row 46 and step by 7, so the nine entries use rows 46,
                    ' 53, …, 102. The completion date goes four rows lower (50 … 106).
                    r = 46
                    For iGyo As Integer = 0 To 8
                        ' Global entry index across sheets. For example, the second sheet (iYosiNo
                        ' = 1), row 0 gives i = 9 and reads keys k9c0 to k9c10.
                        i = iYosiNo * 9 + iGyo
                        '開始年月日（現場）
                        wGengo = "k" & i & "c0"
                        wGengo = getItemData(szFnameSjis, wGengo)
                        wYear = "k" & i & "c1"
                        wYear = getItemData(szFnameSjis, wYear)
                        wMonth = "k" & i & "c2"
                        wMonth = getItemData(szFnameSjis, wMonth)
                        wDay = "k" & i & "c3"
                        wDay = getItemData(szFnameSjis, wDay)
                        ' The date lines are written on every pass, even when the parts are empty,
                        ' unlike the name and amount fields, which skip empty values.
                        .cells(r, "V") = wGengo & " " & wYear & " 年 " & wMonth & " 月 " & wDay & " 日"
                        '完成年月日（現場）
                        wGengo = "k" & i & "c4"
                        wGengo = getItemData(szFnameSjis, wGengo)
                        wYear = "k" & i & "c5"
                        wYear = getItemData(szFnameSjis, wYear)
                        wMonth = "k" & i & "c6"
                        wMonth = getItemData(szFnameSjis, wMonth)
                        wDay = "k" & i & "c7"
                        wDay = getItemData(szFnameSjis, wDay)
                        .cells(r + 4, "V") = wGengo & " " & wYear & " 年 " & wMonth & " 月 " & wDay & " 日"
                        '工事名
                        szValue = "k" & i & "c8"
                        szValue = getItemData(szFnameSjis, szValue)
                        If szValue.Length > 0 Then
                            .Cells(r, "AX") = szValue
                        End If

                        '完工高
                        szValue = "k" & i & "c10"
                        szValue = getItemData(szFnameSjis, szValue)
                        If szValue.Length > 0 Then
                            .Cells(r, "CX") = szValue
                        End If

                        r = r + 7
                    Next

                    iYosiNo = iYosiNo + 1
                    ' The test comes after the fill, so the first sheet is always filled. If no
                    ' k0c1 exists, iNumSheet is 0 and the loop exits after one pass.
                    If iYosiNo >= iNumSheet Then
                        Exit Do
                    End If

                    szSheet = getSheetName(iYosiNo)
                End With
            Loop

            '写し終わったら必要なものを実行
            If bVisible Then 'TrueならVisible
                ' Activates the last sheet filled before showing Excel.
                sheet.activate()
                objExcel.visible = True '画面表示
            End If

        Catch ex As Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            If objExcel IsNot Nothing Then objExcel.visible = True
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Counts consecutive k{i}c1 keys starting from 0 and stops at the first missing one. It then
    ''' clones the sheet so there is one sheet per nine entries, and returns the sheet count in
    ''' iNumSheet.
    ''' </summary>
    Private Sub 必要なシート数をコピー( _
                    szFnameSjis As String, _
                    ByRef objExcel As Object, _
                    ByRef sheet As Object, _
                    ByRef iNumSheet As Integer)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim iKousko As Integer = 0
        Dim szItem As String = ""
        Dim szValue As String = ""

        i = 0
        i = 0

        Do
            szItem = "k" & i & "c1"
            If existItemData(szFnameSjis, szItem) = False Then
                Exit Do
            End If
            i = i + 1
        Loop

        ' i / 9 is floating-point division rounded on assignment to Integer, so the check below
        ' turns it into a ceiling. For i = 13, 1.44 rounds to 1 and 9 < 13 raises it to 2. For i =
        ' 14, 1.56 rounds to 2 and stays 2. For i = 9, the result is 1.
        iKousko = i / 9

        If iKousko * 9 < i Then
            iKousko = iKousko + 1
        End If

        ' Makes iKousko − 1 copies. The j = 2 pass creates the sheet getSheetName(1) names,
        ' "Sheet1 (2)".
        For j = 2 To iKousko
            sheet.Copy(after:=sheet)

            szValue = getSheetName(j - 1)

            Threading.Thread.Sleep(100)

            szValue = getSheetName(j - 1)
            ' 現在操作されているシートをコピーした後は、コピーしたシートが選択されて
            ' アクティブになるので、これを操作する
            sheet = objExcel.sheets(szValue)
        Next

        iNumSheet = iKousko
    End Sub


    ''' <summary>
    ''' Index 0 maps to the template name; index n maps to "Sheet1 (n+1)", so index 2 gives "Sheet1
    ''' (3)". Trim here turns the integer into a string.
    ''' </summary>
    Private Function getSheetName(iSheetNo As Integer) As String
        Dim szReturn As String
        If iSheetNo = 0 Then
            szReturn = szgSheetNameOrg
        Else
            szReturn = "Sheet1 (" & Trim(iSheetNo + 1) & ")"
        End If

        Return szReturn
    End Function
End Module
