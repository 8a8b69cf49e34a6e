''' <summary>
''' Builds the numbering labels placed in front of list items and strips such labels back off names.
''' GetItemNumber looks up a format code for a layer and hands it, with a zero-based index, to
''' GetItemNumberFromFormat. That function renders a one-based label in digits or letters, half- or
''' full-width, followed by a period or wrapped in parentheses. GetMeishoNoNumber goes the other
''' way: it picks a helper from the first character to remove a leading number, uppercase letter run
''' or bracketed label. GetFirstBlankString and GetMeishoNoBlank deal with leading half- and
''' full-width spaces.
''' </summary>
Module ModItemNo
    '// Get Item Number
    Public Function GetItemNumber(ByVal iLayNo As Integer, ByVal iLayInNo As Integer) As String

        ' The layer picks one of the igRowNoFmt0 to igRowNoFmt5 format codes.
        Dim iFmt As Integer = GetItemNumberFormatFromLayer(iLayNo)

        ' iLayInNo is zero-based. GetItemNumberFromFormat adds one to it and returns "" for a
        ' negative value.
        GetItemNumber = GetItemNumberFromFormat(iFmt, iLayInNo)
    End Function

    Private Function GetItemNumberFormatFromLayer(ByVal iLayNo As Integer) As Integer

        Dim iFmt As Integer
        Select Case iLayNo
            Case 0 : iFmt = igRowNoFmt0
            Case 1 : iFmt = igRowNoFmt1
            Case 2 : iFmt = igRowNoFmt2
            Case 3 : iFmt = igRowNoFmt3
            Case 4 : iFmt = igRowNoFmt4
            Case 5 : iFmt = igRowNoFmt5
            ' Any layer outside 0 to 5, negative ones included, falls back to layer 0's format.
            Case Else : iFmt = igRowNoFmt0
        End Select
        GetItemNumberFormatFromLayer = iFmt
    End Function
    '// Get Alpha String
    '// Alpha + Numeric (e.g. A, B, C,... Z, AA, BB, CC...)
    Public Function GetAlphaStr(ByVal iNo As Integer) As String

        Dim szC As String = ""

        ' Counts in base 26 with no zero digit. Each pass takes (iNo-1) Mod 26 as an offset from
        ' "A" and prepends that letter, then carries Int((iNo-1)/26). For 28: 27 Mod 26 = 1 gives
        ' "B" and carries 1, then 0 gives "A", so the result is "AB". 26 gives "Z" and 27 gives
        ' "AA". Callers must pass iNo of 1 or more; GetItemNumberFromFormat only passes iNo+1 with
        ' iNo at least 0.
        Do
            Dim iAmari As String = (iNo - 1) Mod 26
            szC = Chr(65 + iAmari) & szC
            iNo = Int((iNo - 1) / 26)
        Loop While iNo <> 0
        GetAlphaStr = szC
    End Function
    '// ㈱など名称コードを外す
    Public Function GetMeishoNoBlank(ByVal szStr As String) As String

        ' Uses the length of the leading blank run as the cut point. For "  ABC", iLen is 2 and
        ' Mid returns "ABC". A string with no leading blank comes back as it was.
        Dim iLen As Integer = Len(GetFirstBlankString(szStr))
        If iLen > 0 Then
            GetMeishoNoBlank = Mid(szStr, iLen + 1, Len(szStr) - iLen)
        Else
            GetMeishoNoBlank = szStr
        End If
    End Function
    '// 先頭のブランクを検索
    Public Function GetFirstBlankString(ByVal szStr As String) As String
        Dim i As Integer
        Dim szC As String

        ' Stops at the first character that is neither a half-width nor a full-width space. If
        ' every character is blank, i ends at Len+1 and the whole string is returned. An empty
        ' string gives "".
        For i = 1 To Len(szStr)
            szC = Mid(szStr, i, 1)
            If (StrComp(szC, " ", vbBinaryCompare) <> 0) And (StrComp(szC, "　", vbBinaryCompare) <> 0) Then Exit For
        Next

        ' i > 1 means at least one leading blank was found.
        If i > 1 Then
            GetFirstBlankString = Left(szStr, i - 1)
        Else
            GetFirstBlankString = ""
        End If
    End Function
    '// Get Meisho No. from Meisho
    Public Function GetMeishoNoNumber(ByVal szStr As String) As String

        Dim c As Integer
        Dim szS As String

        ' LTrim removes only half-width spaces. A leading full-width space therefore falls through
        ' to the final branch and the string is returned unchanged.
        szS = LTrim(szStr)
        ' The character ranges are tested against Asc of the full-width characters themselves
        ' rather than against fixed numbers.
        c = Asc(Left(szS, 1))
        If ((c >= 48 And c <= 57) Or _
           (c >= Asc("０") And c <= Asc("９"))) Then
            '// 先頭が［数字］
            GetMeishoNoNumber = GetMeishoNoNumberNum(szS)
        ElseIf ((c >= 65 And c <= 90) Or _
                (c >= Asc("Ａ") And c <= Asc("Ｚ"))) Then
            '// 先頭が［英字］
            GetMeishoNoNumber = GetMeishoNoNumberAlp(szS)
        ElseIf c = 40 Or c = Asc("（") Then
            '// 先頭が［カッコ(全角カッコ)］
            GetMeishoNoNumber = GetMeishoNoNumberKak(szS)
        Else
            ' Any other first character, lowercase letters included, leaves the trimmed string
            ' untouched.
            GetMeishoNoNumber = szS
        End If
    End Function

    '// 先頭が［数字］
    Private Function GetMeishoNoNumberNum(ByVal szStr As String) As String

        Dim l As Integer = Len(szStr)
        Dim i As Integer
        Dim c As Integer

        ' Afterwards i points at the first character that is not a half- or full-width digit.
        For i = 1 To l
            c = Asc(Mid(szStr, i, 1))
            If ( _
             (c < 48 Or c > 57) And _
             (c < Asc("０") Or c > Asc("９")) _
             ) Then Exit For
        Next

        ' A string made only of digits has no label to strip.
        If i > l Then
            GetMeishoNoNumberNum = szStr
            Exit Function
        End If
        ' Only a half- or full-width period right after the digits counts as a label. Right keeps
        ' everything after the period, untrimmed. For "12. Pipe", l = 8 and i = 3, so the result
        ' is " Pipe".
        Select Case Mid(szStr, i, 1)
            Case "．", "."
                GetMeishoNoNumberNum = Right(szStr, l - i)
            Case Else
                GetMeishoNoNumberNum = szStr
        End Select
    End Function

    '// 先頭が［英字］
    Private Function GetMeishoNoNumberAlp(ByVal szStr As String) As String

        Dim l As Integer = Len(szStr)
        Dim i As Integer
        Dim c As Integer

        ' Same scan as the numeric case, but over uppercase half- and full-width letters. A
        ' lowercase letter ends the run, so "Ab." is returned unchanged.
        For i = 1 To l
            c = Asc(Mid(szStr, i, 1))
            If ( _
             (c < 65 Or c > 90) And _
             (c < Asc("Ａ") Or c > Asc("Ｚ")) _
             ) Then Exit For
        Next

        If i > l Then
            GetMeishoNoNumberAlp = szStr
            Exit Function
        End If
        Select Case Mid(szStr, i, 1)
            Case "．", "."
                GetMeishoNoNumberAlp = Right(szStr, l - i)
            Case Else
                GetMeishoNoNumberAlp = szStr
        End Select

    End Function

    '// 先頭が［括弧(全角括弧)］
    Private Function GetMeishoNoNumberKak(ByVal szStr As String) As String

        Dim l As Integer = Len(szStr)
        Dim c As Integer

        ' A bracketed label needs at least an opening bracket, one character and a closing
        ' bracket.
        If l < 3 Then
            GetMeishoNoNumberKak = szStr
        Else
            '// 2文字目
            c = Asc(Mid(szStr, 2, 1))
            '// 先頭が［英字］
            If ((c >= 65 And c <= 90) Or _
                (c >= Asc("Ａ") And c <= Asc("Ｚ"))) Then
                ' The second character decides whether the bracket holds letters or digits.
                ' Anything else returns the string as is.
                GetMeishoNoNumberKak = GetMeishoNoNumberKakAlp(szStr)
            '// 先頭が［数字］
            ElseIf ((c >= 48 And c <= 57) Or _
               (c >= Asc("０") And c <= Asc("９"))) Then
                GetMeishoNoNumberKak = GetMeishoNoNumberKakNum(szStr)
            Else
                GetMeishoNoNumberKak = szStr
            End If
        End If

    End Function

    '// 先頭が［Kakko］-［英字］
    Private Function GetMeishoNoNumberKakAlp(ByVal szStr As String) As String

        Dim l As Integer = Len(szStr)
        Dim i As Integer
        Dim c As Integer

        If l < 3 Then
            GetMeishoNoNumberKakAlp = szStr
        Else
            '// 1文字目
            c = Asc(Mid(szStr, 1, 1))
            ' Re-checks the opening bracket so the scan can safely start at the second character.
            If c <> 40 And c <> Asc("（") Then
                GetMeishoNoNumberKakAlp = szStr
            Else
                '// 2文字目
                For i = 2 To l
                    c = Asc(Mid(szStr, i, 1))
                    If ( _
                     (c < 65 Or c > 90) And _
                     (c < Asc("Ａ") Or c > Asc("Ｚ")) _
                     ) Then Exit For
                Next

                If i > l Then
                    GetMeishoNoNumberKakAlp = szStr
                    Exit Function
                End If
                ' A half- or full-width closing bracket is accepted whichever opening bracket was
                ' used.
                Select Case Mid(szStr, i, 1)
                    Case "）", ")"
                        GetMeishoNoNumberKakAlp = Right(szStr, l - i)
                    Case Else
                        GetMeishoNoNumberKakAlp = szStr
                End Select
            End If
        End If

    End Function

    '// 先頭が［Kakko］-［数字］
    Private Function GetMeishoNoNumberKakNum(ByVal szStr As String) As String

        Dim l As Integer = Len(szStr)
        Dim i As Integer
        Dim c As Integer

        If l < 3 Then
            GetMeishoNoNumberKakNum = szStr
        Else
            '// 1文字目
            c = Asc(Mid(szStr, 1, 1))
            ' As in the letter case, the first character must be an opening bracket.
            If c <> 40 And c <> Asc("（") Then
                GetMeishoNoNumberKakNum = szStr
            Else
                '// 2文字目
                For i = 2 To l
                    c = Asc(Mid(szStr, i, 1))
                    If ( _
                     (c < 48 Or c > 57) And _
                     (c < Asc("０") Or c > Asc("９")) _
                     ) Then Exit For
                Next
                If i > l Then
                    GetMeishoNoNumberKakNum = szStr
                    Exit Function
                End If
                Select Case Mid(szStr, i, 1)
                    Case "）", ")"
                        ' For "(12) Bolt", l = 9 and the digit scan stops at i = 4 on ")".
                        ' Right(9-4) gives " Bolt".
                        GetMeishoNoNumberKakNum = Right(szStr, l - i)
                    Case Else
                        GetMeishoNoNumberKakNum = szStr
                End Select
            End If
        End If
    End Function

    '// Get Item Number from Formatted Number
    Public Function GetItemNumberFromFormat(ByVal iFormat As Integer, ByVal iNo As Integer) As String
        ' A negative index yields no label at all.
        If iNo < 0 Then
            GetItemNumberFromFormat = ""
            Exit Function
        End If
        Dim szS As String = ""
        ' Codes 1, 3, 5 and 7 convert the text to full width. Code 4 uses half-width letters but a
        ' full-width period. For example, iNo 0 with code 5 gives "（１）", and iNo 26 with code 8
        ' gives "(AA)". The "0" format prints the plain integer with no grouping.
        Select Case iFormat
            Case 1 : szS = StrConv(Format(iNo + 1, "0"), VbStrConv.Wide) & "．"
            Case 2 : szS = Format(iNo + 1, "0") & "."
            Case 3 : szS = StrConv(GetAlphaStr(iNo + 1), VbStrConv.Wide) & "．"
            Case 4 : szS = GetAlphaStr(iNo + 1) & "．"
            Case 5 : szS = "（" & StrConv(Format(iNo + 1, "0"), VbStrConv.Wide) & "）"
            Case 6 : szS = "(" & Format(iNo + 1, "0") & ")"
            Case 7 : szS = "（" & StrConv(GetAlphaStr(iNo + 1), VbStrConv.Wide) & "）"
            Case 8 : szS = "(" & GetAlphaStr(iNo + 1) & ")"
            Case 0 : szS = ""
            ' An unknown code beeps, shows a message box and yields "".
            Case Else : Beep()
                MsgBox("GetItemNumberFromFormat() parameter error", MsgBoxStyle.Exclamation)
                szS = ""
        End Select
        GetItemNumberFromFormat = szS

    End Function

End Module
