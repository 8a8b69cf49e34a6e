''' <summary>
''' Converts between entered text, numbers and SQL literal fragments, and formats amounts,
''' indentation and Japanese-era dates. The numeric helpers turn empty or non-numeric text into zero
''' or an empty string rather than raising an error. The SQL helpers turn empty or DBNull values
''' into the keyword NULL. GetStrLenSql truncates through GetStrLen before doubling quotes, and
''' GetKingakuStringKeta takes its pattern from GetFormatStringFromKeta. No member keeps state;
''' GetSpaceStringFromLayNo only reads igShiftCount.
''' </summary>
Module ModString

    ''' <summary>
    ''' Empty or non-numeric text gives 0 instead of an exception, so callers can total unchecked
    ''' input.
    ''' </summary>
    Public Function GetKingaku0(ByVal szTmp As String) As Decimal
        Dim dRet As Decimal
        If Len(szTmp) = 0 Then
            dRet = 0
        Else
            If IsNumeric(szTmp) Then
                dRet = CDec(szTmp)
            Else
                dRet = 0
            End If
        End If
        GetKingaku0 = dRet
    End Function

    ''' <summary>
    ''' Returns the decimal value as text in its plain form, without separators. Empty or
    ''' non-numeric input gives an empty string rather than zero.
    ''' </summary>
    Public Function GetKingakuString(ByVal szKingaku As String) As String
        If szKingaku.Length = 0 Then
            Return ""
        Else
            If Not IsNumeric(szKingaku) Then
                Return ""
            End If
        End If

        Return CDec(szKingaku)
    End Function
    Public Function GetKingakuStringKeta(ByVal szKingaku As String, ByVal iKeta As Integer) As String
        If szKingaku.Length = 0 Then
            Return ""
        Else
            If Not IsNumeric(szKingaku) Then
                Return ""
            End If
        End If

        ' Format rounds to the pattern's digits, so "1234.567" with iKeta 2 gives "1,234.57".
        Return Format(CDec(szKingaku), GetFormatStringFromKeta(iKeta))
    End Function

    ''' <summary>
    ''' Any digit count outside 0 to 3, including negatives, falls back to the whole-number pattern.
    ''' </summary>
    Public Function GetFormatStringFromKeta(ByVal iKeta As Integer) As String
        Select Case iKeta
            Case 0
                Return "#,##0"
            Case 1
                Return "#,##0.0"
            Case 2
                Return "#,##0.00"
            Case 3
                Return "#,##0.000"
            Case Else
                Return "#,##0"
        End Select
    End Function
    ''' <summary>
    ''' Truncation happens before the quote doubling, so the returned text can be longer than
    ''' iMaxLen. For example, "ab'cd" with a limit of 5 comes back as "ab''cd".
    ''' </summary>
    Public Function GetStrLenSql(ByVal szStr As String, ByVal iMaxLen As Integer) As String
        If Len(szStr) = 0 Then
            Return ""
        End If

        Dim i As Integer
        Dim szTmp1, szTmp2 As String

        szTmp1 = GetStrLen(szStr, iMaxLen)

        'chr(39) = ' -> NOT SQL-SERVER
        'SHOULD ADD ' IF STRING INCLUDES '
        'DUE TO INSERT OR UPDATE RECONIZE 1 OR 2 AS 1
        'WHY?: SQL1 = UPDATE TBL SET MEMO = ab'cd -> ERROR
        '      SQL2 = UPDATE TBL SET MEMO = ab''cd -> TRUE

        If InStr(szTmp1, "'") < 1 Then
            Return szTmp1
        Else

            szTmp2 = szTmp1

            szTmp1 = ""

            Do
                i = InStr(szTmp2, "'")
                If i < 1 Then
                    Return szTmp1 & szTmp2
                Else
                    ' Left keeps the quote at position i and a second quote is appended. With
                    ' "ab'cd", i is 3, so "ab''" is emitted and "cd" is left to scan.
                    szTmp1 = szTmp1 & Left(szTmp2, i) & "'"
                    szTmp2 = Right(szTmp2, Len(szTmp2) - i)
                End If
            Loop
        End If

    End Function

    ''' <summary>
    ''' Same quote doubling as GetStrLenSql, but without the length limit.
    ''' </summary>
    Public Function GetStrSql(ByVal szStr As String) As String
        If Len(szStr) = 0 Then
            Return ""
        End If

        Dim i As Integer
        Dim szTmp1, szTmp2 As String

        szTmp1 = szStr

        'chr(39) = ' -> NOT SQL-SERVER
        'SHOULD ADD ' IF STRING INCLUDES '

        'DUE TO INSERT OR UPDATE RECONIZE 1 OR 2 AS 1
        'WHY?: SQL1 = UPDATE TBL SET MEMO = ab'cd -> ERROR
        '      SQL2 = UPDATE TBL SET MEMO = ab''cd -> TRUE
        If InStr(szTmp1, "'") < 1 Then
            Return szTmp1
        Else
            szTmp2 = szTmp1

            szTmp1 = ""

            Do
                i = InStr(szTmp2, "'")
                If i < 1 Then
                    Return szTmp1 & szTmp2
                Else
                    szTmp1 = szTmp1 & Left(szTmp2, i) & "'"
                    szTmp2 = Right(szTmp2, Len(szTmp2) - i)
                End If
            Loop
        End If
    End Function

    ''' <summary>
    ''' Shorter strings are returned unchanged; longer ones keep their first iMaxLen characters.
    ''' </summary>
    Public Function GetStrLen(ByVal szStr As String, ByVal iMaxLen As Integer) As String
        If Len(szStr) > iMaxLen Then
            szStr = Left(szStr, iMaxLen)
        End If

        Return szStr
    End Function
    Public Function Get1or0FromTrueOrFalse(ByVal bFlag As Boolean) As Integer
        If bFlag Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Only 0 maps to True; every other value, including 1, maps to False.
    ''' </summary>
    Public Function GetTrueOrFalseFrom0or1(ByVal iTmp As Integer) As Boolean
        If iTmp = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The result is an unquoted numeric literal or the keyword NULL. Non-numeric text becomes NULL
    ''' as well, so it never reaches the SQL.
    ''' </summary>
    Public Function GetNullStringSingleQuate(ByVal vTmp As Object) As String
        If TypeOf (vTmp) Is System.DBNull Then
            Return "NULL"
        ElseIf Len(vTmp) = 0 Then
            Return "NULL"
        End If

        If IsNumeric(vTmp) Then
            Return CDec(vTmp)
        Else
            Return "NULL"
        End If
    End Function
    Public Function GetNullStringIfZero(ByVal iNo As Integer) As String
        If iNo = 0 Then
            Return "NULL"
        Else
            Return iNo
        End If
    End Function
    ''' <summary>
    ''' Returns just the leading spaces by comparing lengths before and after LTrim. For example, "
    ''' ab" trims to "ab", and the difference of 2 gives "  ".
    ''' </summary>
    Public Function GetLeftSpaceString(ByVal szStr) As String
        If szStr.length = 0 Then
            Return ""
        End If

        Dim szStrL As String

        szStrL = LTrim(szStr)

        If szStrL.Length < szStr.length Then
            Return Left(szStr, szStr.length - szStrL.Length)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Builds one block of igShiftCount spaces per level. A level of zero or less skips the loop
    ''' and returns "".
    ''' </summary>
    Public Function GetSpaceStringFromLayNo(ByVal iLayNo As Integer) As String
        Dim iCount As Integer
        Dim szStatic As String = ""
        For iCount = 1 To iLayNo
            szStatic = szStatic & Space(igShiftCount)
        Next

        Return szStatic
    End Function
    ''' <summary>
    ''' Non-empty values are wrapped in single quotes as they are, with no quote doubling.
    ''' </summary>
    Public Function GetNullStringSQ(ByVal vTmp As Object) As String
        If TypeOf (vTmp) Is System.DBNull Then
            Return "NULL"
        ElseIf Len(vTmp) = 0 Then
            Return "NULL"
        Else
            Return "'" & vTmp & "'"
        End If
    End Function
    Public Function GetNumString(ByVal szStr As String) As String
        If Len(szStr) = 0 Then
            Return ""
        Else
            If Not IsNumeric(szStr) Then
                Return ""
            Else
                Return CDec(szStr)
            End If
        End If
    End Function
    ''' <summary>
    ''' Valid text reaches the Decimal return type through implicit conversion.
    ''' </summary>
    Public Function Nzd(ByVal szTmp As String) As Decimal
        If Len(szTmp) = 0 Then
            Return 0
        ElseIf Not IsNumeric(szTmp) Then
            Return 0
        End If

        Return szTmp
    End Function
    Public Function Nz(ByVal szTmp As String) As Integer
        If Len(szTmp) = 0 Then
            Return 0
        ElseIf Not IsNumeric(szTmp) Then
            Return 0
        End If

        ' CLng rounds halves to even, so "2.5" becomes 2 before narrowing to Integer.
        Return CLng(szTmp)
    End Function
    ''' <summary>
    ''' Looks for "WHERE" anywhere in the text, so the first condition gets WHERE and later ones are
    ''' chained with AND.
    ''' </summary>
    Public Sub AppendSqlStringCondition(ByRef szSql As String, ByVal szCond As String)
        If InStr(szSql, "WHERE") > 0 Then
            szSql = szSql & " AND " & szCond
        Else
            szSql = szSql & " WHERE " & szCond
        End If
    End Sub
    ''' <summary>
    ''' GetEra numbers the eras in the array's order, so era y selects gengo(y - 1). Eras 1 to 4
    ''' give the era name followed by the era year padded to two digits.
    ''' </summary>
    Public Function FrmtJPCalender(ByVal frtday As Date) As String

        Dim jp As New System.Globalization.JapaneseCalendar

        '和暦を返す関数です

        '西暦を和暦に変換
        Dim y As Integer = jp.GetEra(frtday)

        '変換後の文字列を生成
        Dim gengo(3) As String
        gengo(0) = "明治"
        gengo(1) = "大正"
        gengo(2) = "昭和"
        gengo(3) = "平成"

        Select Case y
            Case 1, 2, 3, 4
                '表示書式設定
                Return String.Format("{0}{1:00}年MM月dd日", gengo(y - 1), jp.GetYear(frtday))

            ' Any other era returns this fixed text instead of a formatted date.
            Case Else
                Return "yyyy/MM/dd"

        End Select

    End Function

End Module
