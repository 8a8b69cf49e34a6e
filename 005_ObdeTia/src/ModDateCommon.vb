''' <summary>
''' Converts between Gregorian dates and Japanese era notation. getSeirekiEx is the hub: it
''' normalizes input to a yyyy/MM/dd string, either through IsDate or by parsing a 令和N年M月D日 string,
''' and the other functions call it directly or through isDateEx. Dates before the boundary constant
''' are rendered by a ja-JP culture whose calendar is JapaneseCalendar. Dates on or after it are
''' built by hand from the 令和 constant and Year minus 2018. formatEx and formatExSub splice the
''' era-year text from getNengoNen into an otherwise ordinary Format pattern.
''' </summary>
Module ModDateCommon

    Public Const NENGONEW As String = "令和"
    Public Const NENGOALPHA As String = "R"
    ''' <summary>
    ''' First day of the new era. Functions compare with &lt; so every earlier date goes through
    ''' JapaneseCalendar, and dates from this day on get the hand-built 令和 text.
    ''' </summary>
    Public Const NENGOBEWDATE As String = "2019/05/01"
    ''' <summary>
    ''' Day before the boundary, used with &gt; in getWarekiNen and getNengoNen to accept only dates
    ''' from the boundary onward.
    ''' </summary>
    Public Const NENGOBEWDATEPRE As String = "2019/04/30"

    ''' <summary>
    ''' Returns the number of days in a month, given an era-and-year prefix such as 令和2 and a month
    ''' number. Any input that does not parse yields 31.
    ''' </summary>
    Public Function getLastDay(ByVal szNengo As String, ByVal szMonth As Long) As Long
        Dim szTmp As String = szNengo & "年" & szMonth & "月" & "1日"
        If isDateEx(szTmp) = False Then getLastDay = 31 : Exit Function
        szTmp = getSeirekiEx(szTmp)
        If Len(szTmp) = 0 Then getLastDay = 31 : Exit Function
        Dim SzDate As Date = szTmp
        ' Day 0 of the next month rolls back to the last day of this one: 令和2 and 2 give
        ' 2020/02/01, and DateSerial(2020, 3, 0) is 2020/02/29, so the result is 29. Month 13 for
        ' December rolls into January of the next year and still lands on the 31st.
        SzDate = DateSerial(SzDate.Year, SzDate.Month + 1, 0)
        getLastDay = SzDate.Day
    End Function

    ''' <summary>
    ''' Returns only the era name. Blank or unparsable input gives empty; dates before the boundary
    ''' give the JapaneseCalendar era (ggg); later dates give the 令和 constant.
    ''' </summary>
    Public Function getNengo(ByVal vDate) As String
        If Len(vDate) = 0 Then getNengo = "" : Exit Function
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
        If isDateEx(vDate) Then
            vDate = getSeirekiEx(vDate)
            If CDate(vDate) < CDate(NENGOBEWDATE) Then
                getNengo = CDate(vDate).ToString("ggg", ci)
            Else
                getNengo = NENGONEW
            End If
        Else
            getNengo = ""
        End If

    End Function

    ''' <summary>
    ''' Returns only the era year number as text, so 2021/03/05 gives 3. Earlier dates take the
    ''' culture's year-month text and strip the era name and everything from 年 on; later dates
    ''' compute Year minus 2018.
    ''' </summary>
    Public Function getWarekiNen(ByVal szDate As String) As String
        If Len(szDate) = 0 Then getWarekiNen = "" : Exit Function
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
        If isDateEx(szDate) Then
            szDate = getSeirekiEx(szDate)
            If CDate(szDate) < CDate(NENGOBEWDATE) Then
                getWarekiNen = extractNengoAndAfterNen(CDate(szDate).ToString("y", ci))
            Else
                szDate = getSeirekiEx(szDate) '明治から入った場合の判定ミスを改善
                If CDate(szDate) > CDate(NENGOBEWDATEPRE) Then
                    ' Reiwa 1 is 2019, hence the 2018 offset; the #0 format prints no leading
                    ' zero.
                    getWarekiNen = Trim$(Format$(Year(CDate(szDate)) - 2018, "#0"))
                Else
                    getWarekiNen = ""
                End If
            End If
        Else
            getWarekiNen = ""
        End If

    End Function

    ''' <summary>
    ''' Removes any of the five era names, then keeps the text before the first 年: 平成30年4月 becomes
    ''' 30年4月 and then 30. Without a 年 the stripped string is returned whole.
    ''' </summary>
    Private Function extractNengoAndAfterNen(ByVal szTmp As String) As String
        szTmp = Replace(szTmp, NENGONEW, "")
        szTmp = Replace(szTmp, "平成", "")
        szTmp = Replace(szTmp, "昭和", "")
        szTmp = Replace(szTmp, "大正", "")
        szTmp = Replace(szTmp, "明治", "")
        Dim iTmp As Integer = InStr(szTmp, "年")
        ' InStr is 1-based and Substring is 0-based, so iTmp - 1 is exactly the count of
        ' characters before 年.
        If iTmp > 0 Then szTmp = szTmp.Substring(0, iTmp - 1)
        extractNengoAndAfterNen = szTmp
    End Function

    ''' <summary>
    ''' Returns the era name, a space and the year. iketa 1 leaves the year unpadded (令和 3); any
    ''' other value pads it to two digits (令和 03). Older eras get the same layout from the ggg y and
    ''' ggg yy patterns.
    ''' </summary>
    Public Function getNengoNen(ByVal szDate As String, Optional iketa As Integer = 1) As String
        If Len(szDate) = 0 Then getNengoNen = "" : Exit Function
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", True)
        ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
        Dim dtDate As DateTime
        If isDateEx(szDate) Then
            szDate = getSeirekiEx(szDate)
            If CDate(szDate) < CDate(NENGOBEWDATE) Then
                dtDate = CDate(szDate)
                If iketa = 1 Then
                    getNengoNen = dtDate.ToString("ggg y", ci)
                Else
                    getNengoNen = dtDate.ToString("ggg yy", ci)
                End If
            Else
                szDate = getSeirekiEx(szDate) '明治から入った場合の判定ミスを改善
                If CDate(szDate) > CDate(NENGOBEWDATEPRE) Then
                    dtDate = CDate(szDate)
                    Dim lReiwaNen As Long = dtDate.Year - 2018
                    If iketa = 1 Then
                        getNengoNen = NENGONEW & " " & Trim$(Format$(lReiwaNen, "#0"))
                    Else
                        getNengoNen = NENGONEW & " " & Trim$(Format$(lReiwaNen, "00"))
                    End If
                Else
                    getNengoNen = ""
                End If
            End If
        Else
            getNengoNen = ""
        End If
    End Function

    ''' <summary>
    ''' A value counts as a date whenever getSeirekiEx can normalize it, so both IsDate strings and
    ''' the 令和 form pass.
    ''' </summary>
    Public Function isDateEx(ByVal vDate) As Boolean
        If Len(vDate) = 0 Then isDateEx = False : Exit Function
        If Len(getSeirekiEx(vDate)) > 0 Then
            isDateEx = True
        Else
            isDateEx = False
        End If
    End Function

    ''' <summary>
    ''' Extends Format with era-year tokens. Longer tokens are tested first because ggge, ggee and
    ''' gge all occur inside gggee; testing gge first would leave stray g or e characters behind.
    ''' Matching is case-sensitive. A blank format or non-date input gives an empty string.
    ''' </summary>
    Public Function formatEx(ByVal vDate As Object, ByVal szFormat As String) As String
        If Len(szFormat) = 0 Then formatEx = "" : Exit Function
        If isDateEx(vDate) = False Then formatEx = "" : Exit Function

        If InStr(szFormat, "gggee", vbBinaryCompare) Then
            formatEx = formatExSub(vDate, szFormat, "gggee")
        ElseIf InStr(szFormat, "ggge", vbBinaryCompare) Then
            formatEx = formatExSub(vDate, szFormat, "ggge")
        ElseIf InStr(szFormat, "ggee", vbBinaryCompare) Then
            formatEx = formatExSub(vDate, szFormat, "ggee")
        ElseIf InStr(szFormat, "gge", vbBinaryCompare) Then
            formatEx = formatExSub(vDate, szFormat, "gge")
        Else
            formatEx = Format(vDate, szFormat)
        End If
    End Function

    ''' <summary>
    ''' Splits the format at the token's first occurrence. Text before the token is copied
    ''' literally, the token is replaced by getNengoNen with its default iketa, and text after it
    ''' goes to Format. Every token therefore yields the same era-year text; they differ only in how
    ''' many characters they consume. For (gge)yyyy the token is at position 2, so szLeft is ( and
    ''' the remainder is )yyyy.
    ''' </summary>
    Private Function formatExSub(ByVal vDate As Object, ByVal szFormat As String, ByVal szExtract As String) As String
        Dim pos As Long = InStr(szFormat, szExtract, vbBinaryCompare)
        If pos < 1 Then
            formatExSub = Format(vDate, szFormat)
        ElseIf pos = 1 Then
            If Len(szFormat) > Len(szExtract) Then
                Dim vformat As String
                vformat = Mid(szFormat, Len(szExtract) + 1, Len(szFormat) - Len(szExtract))
                formatExSub = getNengoNen(vDate) & Format(vDate, vformat)
            Else
                formatExSub = getNengoNen(vDate)
            End If
        ElseIf pos > 1 Then
            Dim szLeft As String, vformat As String
            szLeft = Left(szFormat, pos - 1)
            ' Len - pos + 1 counts the characters from the token to the end; more than the token's
            ' length means a suffix exists.
            If Len(szFormat) - pos + 1 > Len(szExtract) Then
                vformat = Mid(szFormat, CInt(Len(szExtract) + pos), CInt(Len(szFormat) - Len(szExtract) - pos + 1))
                formatExSub = szLeft & getNengoNen(vDate) & Format(vDate, vformat)
            Else
                formatExSub = szLeft & getNengoNen(vDate)
            End If
        Else
            formatExSub = Format(vDate, szFormat)
        End If
    End Function

    ''' <summary>
    ''' Builds spaced text such as 令和 3 年 4 月 5 日. Any iKeta other than 1 pads the year, month and
    ''' day to two digits: 令和 03 年 04 月 05 日.
    ''' </summary>
    Public Function getWareki(ByVal vDate As Object, Optional ByVal iKeta As Integer = 1) As String
        If isDateEx(vDate) = False Then getWareki = "" : Exit Function
        Dim dtDate As Date = getSeirekiEx(vDate)
        Dim ret As String = getNengoNen(dtDate, iKeta) & " 年 "
        If iKeta = 1 Then
            ret = ret & Format(dtDate.Month, "#") & " 月 " & Format(dtDate.Day, "#") & " 日"
        Else
            ret = ret & Format(dtDate.Month, "0#") & " 月 " & Format(dtDate.Day, "0#") & " 日"
        End If
        getWareki = ret

    End Function

    ''' <summary>
    ''' Always pads to two digits and drops the spaces around 年, 月 and 日. getNengoNen still puts a
    ''' space between era and year, giving 令和 03年04月05日.
    ''' </summary>
    Public Function getWarekiNoSpace(ByVal vDate) As String
        If isDateEx(vDate) = False Then getWarekiNoSpace = "" : Exit Function
        Dim dtDate As Date = getSeirekiEx(vDate)
        Dim ret As String = getNengoNen(dtDate, 2) & "年"
        ret = ret & Format(dtDate.Month, "0#") & "月" & Format(dtDate.Day, "0#") & "日"
        getWarekiNoSpace = ret

    End Function


    ''' <summary>
    ''' Normalizes input to yyyy/MM/dd, or returns empty. Anything IsDate accepts is reformatted
    ''' directly. Otherwise only the 令和N年M月D日 form is parsed, and the text between each pair of
    ''' markers must be numeric.
    ''' </summary>
    Public Function getSeirekiEx(ByVal vDate) As String
        If Len(vDate) = 0 Then getSeirekiEx = "" : Exit Function


        If IsDate(vDate) Then
            Return CDate(vDate).ToString("yyyy/MM/dd")
        Else

            Dim szwk As String = vDate

            Dim p1 As Long = InStr(szwk, NENGONEW, vbBinaryCompare)
            Dim p2 As Long = InStr(szwk, "年", vbBinaryCompare)

            Dim szYear As String
            If p1 > 0 And p2 > 0 Then
                ' 令和 is two characters, so the year digits start at p1 + 2. For 令和3年2月1日, p1 is 1,
                ' p2 is 4 and the year text is 3; nothing between the era and 年 is rejected.
                If p1 + 2 >= p2 Then getSeirekiEx = "" : Exit Function
                szYear = Mid(szwk, p1 + 2, p2 - (p1 + 2))
                If IsNumeric(szYear) = False Then getSeirekiEx = "" : Exit Function
            Else
                getSeirekiEx = "" : Exit Function
            End If

            ' Each field lies between the first 年, 月 and 日 found in the string.
            p1 = InStr(szwk, "年", vbBinaryCompare)
            p2 = InStr(szwk, "月", vbBinaryCompare)
            Dim szMonth As String
            If p1 > 0 And p2 > 0 Then
                If p1 + 1 >= p2 Then getSeirekiEx = "" : Exit Function
                szMonth = Mid(szwk, p1 + 1, p2 - (p1 + 1))
                If IsNumeric(szMonth) = False Then getSeirekiEx = "" : Exit Function
            Else
                getSeirekiEx = "" : Exit Function
            End If

            p1 = InStr(szwk, "月", vbBinaryCompare)
            p2 = InStr(szwk, "日", vbBinaryCompare)
            Dim szDay As String
            If p1 > 0 And p2 > 0 Then
                If p1 + 1 >= p2 Then getSeirekiEx = "" : Exit Function
                szDay = Mid(szwk, p1 + 1, p2 - (p1 + 1))
                If IsNumeric(szDay) = False Then getSeirekiEx = "" : Exit Function
            Else
                getSeirekiEx = "" : Exit Function
            End If

            ' Reiwa N is Gregorian N + 2018, so 3 becomes 2021.
            szYear = CLng(szYear) + 2018

            szwk = DateSerial(CLng(szYear), CLng(szMonth), CLng(szDay))
            ' DateSerial rolls overflowing values forward, so month and day are compared back to
            ' the input. 令和1年2月30日 becomes 2019/03/02, and month 3 differs from 2, so the result
            ' is empty.
            If IsDate(szwk) AndAlso CDate(szwk).Month = CLng(szMonth) AndAlso CDate(szwk).Day = CLng(szDay) Then
                getSeirekiEx = Format(szwk, "yyyy/MM/dd")
            Else
                getSeirekiEx = ""
            End If

        End If

    End Function

End Module
