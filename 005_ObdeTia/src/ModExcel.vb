' Helpers for the Excel export that read named values from a Shift_JIS text file of quoted
' name/value pairs, find sheets by name, shift column letters, and remove shapes from or shut down
' a late-bound Excel instance. existItemData and getItemData share one line format, and each call
' opens and scans the file from the top, so many lookups mean many full reads. The Excel helpers
' take plain Object arguments, so members such as Name, Shapes, Delete and Quit are resolved only
' at run time.
Imports System.IO

Module ModExcel

    ''' <summary>
    ''' Returns False when "_月" appears anywhere in the text and True otherwise, because InStr gives
    ''' 0 only when the text is absent.
    ''' </summary>
    Function isYukoDate(ByVal szTmp As String) As Boolean
        If InStr(szTmp, "_月") > 0 Then
            isYukoDate = False
        Else
            isYukoDate = True
        End If
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first sheet whose Name equals sheetName, or 0 when none
    ''' matches; iIndex counts the sheets already passed, so a match on the third sheet gives 3.
    ''' </summary>
    Function getSheetIndex(ByVal sheetName As String, ByVal shs As Object) As Integer
        Dim iIndex As Integer
        For Each sh In shs
            If (sheetName = sh.Name) Then
                getSheetIndex = iIndex + 1
                Exit Function
            Else
                iIndex = iIndex + 1
            End If
        Next
        getSheetIndex = 0
    End Function

    ''' <summary>
    '''     ファイルからアイテム名があるかを取得する
    ''' </summary>
    ''' <param name="szFname">ファイル名</param>
    ''' <param name="szItemName">アイテム名</param>
    ''' <returns>アイテムの値</returns>
    ''' <remarks>True / False のみ返す</remarks>
    Public Function existItemData(ByVal szFname As String, ByVal szItemName As String) As Boolean
        ' ファイルが存在しなければ空白を返す
        If Not System.IO.File.Exists(szFname) Then
            Return False
        End If

        ' ファイルを開く
        Using objReader As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim szTmp As String = ""

        ' ファイルを最後まで読み込む
        While objReader.Peek() >= 0
            Dim szLine As String = objReader.ReadLine

            Dim iPos As Integer
            Dim szItem As String = ""
            Dim szData As String = ""

            ' カンマがあるか調べる
            iPos = InStr(szLine, ",")
            szItem = ""
            szData = ""
            ' Only lines shaped like "name","value" are split, at the first comma, which needs two
            ' or more characters on each side; other lines leave item and value empty. Example:
            ' "date","R5" is 11 characters with the comma at InStr position 7, so the item is
            ' Substring(0, 6) with its quotes then cut, and the data is Substring(8, 2) = R5.
            If ((iPos > 2) And (iPos <= szLine.Length - 2) And (szLine.Length > 4)) Then
                ' カンマがある場合は、前と後ろに分ける
                szItem = szLine.Substring(0, iPos - 1)
                szData = szLine.Substring(iPos + 1, Len(szLine) - iPos - 2)

                ' 先頭と最後の"を削除する
                szItem = szItem.Substring(1, Len(szItem) - 2)
            End If

            ' The first line whose name matches decides, so a later duplicate is never read; Exit
            ' Function still disposes the reader because it sits inside Using.
            If (szItem = szItemName) Then
                existItemData = True
                objReader.Close()
                Exit Function
            End If
        End While

        objReader.Close()
        End Using
        existItemData = False
    End Function

    ''' <summary>
    '''     ファイルからアイテムの値を取得する
    ''' </summary>
    ''' <param name="szFname">ファイル名</param>
    ''' <param name="szItemName">アイテム名</param>
    ''' <returns>アイテムの値</returns>
    ''' <remarks></remarks>
    Public Function getItemData(ByVal szFname As String, ByVal szItemName As String) As String
        ' ファイルが存在しなければ空白を返す
        If Not System.IO.File.Exists(szFname) Then
            Return ""
        End If

        ' ファイルを開く
        Using objReader As New System.IO.StreamReader(szFname, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim szTmp As String = ""
        Dim szValue As String = ""

        ' ファイルを最後まで読み込む
        While objReader.Peek() >= 0
            Dim szLine As String = objReader.ReadLine

            Dim iPos As Integer
            Dim szItem As String

            ' カンマがあるか調べる
            iPos = InStr(szLine, ",")
            szItem = ""
            ' The value is reset on every line, so a line that fails the shape test cannot carry
            ' an earlier value into the match below.
            szValue = ""
            If ((iPos > 2) And (iPos <= szLine.Length - 2) And (szLine.Length > 4)) Then
                ' カンマがある場合は、前と後ろに分ける
                szItem = szLine.Substring(0, iPos - 1)
                szValue = szLine.Substring(iPos + 1, Len(szLine) - iPos - 2)

                ' 先頭と最後の"を削除する
                szItem = szItem.Substring(1, Len(szItem) - 2)
            End If

            If (szItem = szItemName) Then
                getItemData = szValue
                objReader.Close()
                Exit Function
            End If
        End While

        objReader.Close()
        End Using
        ' An empty result means either no match or an empty value; existItemData tells these
        ' apart.
        getItemData = ""
    End Function

    ''' <summary>
    ''' Shifts a one- or two-letter column name right by iOffset columns; for a two-letter name only
    ''' its first and last characters are used, and each loop pass subtracts 26 from the letter code
    ''' and raises the leading letter by one.
    ''' </summary>
    Public Function GetSzCol(ByVal szAlpha As String, ByVal iOffset As Long) As String
        Dim szSuji As String
        Dim i As Integer = 0

        If (Len(szAlpha) = 1) Then
            ' 列が 単にA、B、C になっている場合
            szSuji = ""

            ' iOffset ずらした列をもとめる
            i = Asc(szAlpha) + iOffset
            If i <= Asc("Z") Then
                GetSzCol = szSuji & Chr(i)   ' 1桁名の列に収まる場合
            Else
                ' Example: Y shifted by 3 gives code 92, past Z (90); one pass sets the prefix to
                ' A and the code to 66, giving AB.
                Do
                    If Len(szSuji) = 0 Then
                        szSuji = "A"
                    Else
                        szSuji = Chr(Asc(szSuji) + 1)
                    End If
                    i = i - 26
                Loop While (i > Asc("Z"))  ' アルファベット一周分を超えている間ループ
                GetSzCol = szSuji & Chr(i)
            End If
        Else
            ' 列が AA、AB、AC になっている場合
            szSuji = Left(szAlpha, 1)

            ' iOffset ずらした列をもとめる
            i = Asc(Right(szAlpha, 1)) + iOffset
            If i <= Asc("Z") Then
                GetSzCol = szSuji & Chr(i)   ' 1桁名の列に収まる場合
            Else
                ' Example: AZ shifted by 1 gives code 91; one pass turns A into B and the code
                ' into 65, giving BA.
                Do
                    szSuji = Chr(Asc(szSuji) + 1)
                    i = i - 26
                Loop While (i > Asc("Z"))  ' アルファベット一周分を超えている間ループ
                GetSzCol = szSuji & Chr(i)
            End If
        End If
    End Function

    ' ****************************************************************
    '	機能	：　図形を削除する（すでにあったものはおそらく前売りのロボットのボタン）
    '	引数	：　sheet			＞　ワークシート
    ' ****************************************************************
    Public Sub DeleteAddShape(ByRef sheet As Object)
        Dim shape As Object
        Dim szShapeName As String

        For Each shape In sheet.Shapes
            szShapeName = shape.Name
            ' The length test keeps a shape named exactly KCSHAPE; only names with more characters
            ' after that prefix are deleted.
            If Len(szShapeName) > Len("KCSHAPE") Then
                If StrComp(Left(szShapeName, Len("KCSHAPE")), "KCSHAPE") = 0 Then
                    shape.Delete()
                End If
            End If
        Next
    End Sub

    ' Closes an Excel instance without the save prompt, for a fill that failed or left it hidden.
    Public Sub QuitExcel(ByRef objExcel As Object)
        If objExcel Is Nothing Then Exit Sub
        Try
            objExcel.DisplayAlerts = False
            objExcel.Quit()
        Catch
        End Try
        ' Release is in its own Try so the COM reference is still released when Quit throws;
        ' objExcel is ByRef, so the caller's variable ends up Nothing.
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
        Catch
        End Try
        objExcel = Nothing
    End Sub
End Module
