' Money arithmetic and display helpers clamp results to a fixed range of ±922,337,203,685,477.
' Sums, differences, ratios and products are first computed in Double only to test the range, then
' recomputed exactly in Decimal when inside it. Products and overhead amounts pass through the
' shared private rounding routine, whose mode is either passed in or taken from igHasuDecimal.
' String helpers turn database values into display text or SQL literals, mapping DBNull, empty and
' non-numeric input to an empty string or to NULL.
Option Explicit On

Module ModArithmetic
    Public Const MAXKINGAKU As Decimal = 922337203685477D        '＝922兆3372億0368万5477
    Public Const MINKINGAKU As Decimal = -922337203685477D

    ''' <summary>
    ''' Returns the input text unchanged when it is in range, so its original formatting survives.
    ''' Out-of-range values are replaced by the limit's text, and DBNull, empty or non-numeric input
    ''' gives an empty string.
    ''' </summary>
    Public Function GetDecimalString(ByVal oString As Object) As String
        Dim cKingaku As Double
        Dim szKingaku As String

        If TypeOf oString Is System.DBNull Then
            GetDecimalString = ""
            Exit Function
        End If

        szKingaku = oString.ToString
        If szKingaku.Length = 0 Then
            GetDecimalString = ""
            Exit Function
        End If

        If Not IsNumeric(szKingaku) Then
            GetDecimalString = ""
            Exit Function
        End If

        cKingaku = CDbl(szKingaku)

        If cKingaku > MAXKINGAKU Then
            GetDecimalString = MAXKINGAKU.ToString
        ElseIf cKingaku < MINKINGAKU Then
            GetDecimalString = MINKINGAKU.ToString
        Else
            GetDecimalString = szKingaku
        End If

    End Function

    ''' <summary>
    ''' The Double sum only decides whether to clamp; an in-range result comes from Decimal
    ''' addition, so no binary rounding enters it. Example: MAXKINGAKU + 1 returns MAXKINGAKU.
    ''' </summary>
    Public Function GetAddDecimal(ByVal cKingaku1 As Decimal, ByVal cKingaku2 As Decimal) As Decimal
        Dim cDoubleKingaku As Double

        cDoubleKingaku = CDbl(cKingaku1) + CDbl(cKingaku2)

        If cDoubleKingaku > MAXKINGAKU Then
            GetAddDecimal = MAXKINGAKU
        ElseIf cDoubleKingaku < MINKINGAKU Then
            GetAddDecimal = MINKINGAKU
        Else
            GetAddDecimal = cKingaku1 + cKingaku2
        End If

    End Function

    ''' <summary>
    ''' Follows the same pattern as GetAddDecimal; for example, MINKINGAKU minus 10 clamps to
    ''' MINKINGAKU.
    ''' </summary>
    Public Function GetSubDecimal(ByVal cKingaku1 As Decimal, ByVal cKingaku2 As Decimal) As Decimal
        Dim cDoubleKingaku As Double

        cDoubleKingaku = CDbl(cKingaku1) - CDbl(cKingaku2)

        If cDoubleKingaku > MAXKINGAKU Then
            GetSubDecimal = MAXKINGAKU
        ElseIf cDoubleKingaku < MINKINGAKU Then
            GetSubDecimal = MINKINGAKU
        Else
            GetSubDecimal = cKingaku1 - cKingaku2
        End If

    End Function

    ''' <summary>
    ''' Returns the percentage that dArari makes of dMitKingaku, e.g. 300 and 1200 give 25. A zero
    ''' denominator returns 0 instead of raising a division error.
    ''' </summary>
    Public Function GetArarirituDecimal(ByVal dArari As Decimal, ByVal dMitKingaku As Decimal) As Decimal
        Dim cDoubleKingaku As Double

        If dMitKingaku = Decimal.Zero Then
            GetArarirituDecimal = Decimal.Zero
        Else
            cDoubleKingaku = CDbl(dArari) / CDbl(dMitKingaku) * 100.0#
            If cDoubleKingaku > MAXKINGAKU Then
                GetArarirituDecimal = MAXKINGAKU
            ElseIf cDoubleKingaku < MINKINGAKU Then
                GetArarirituDecimal = MINKINGAKU
            Else
                GetArarirituDecimal = (dArari / dMitKingaku) * 100
            End If
        End If

    End Function

    ''' <summary>
    ''' Unlike the add and subtract helpers, an out-of-range product returns 0 rather than the
    ''' limit. An in-range product is rounded using the mode in igHasuDecimal, e.g. 3 × 1500.4 =
    ''' 4501.2 becomes 4501 under mode 1 or 2 and 4502 under mode 3.
    ''' </summary>
    Public Function GetKingakuFromKazuTanka(ByVal cKazu As Decimal, ByVal cTanka As Decimal) As Decimal
        Dim cKingaku As Decimal
        Dim cDoubleKingaku As Double

        cDoubleKingaku = CDbl(cKazu) * CDbl(cTanka)
        If cDoubleKingaku > MAXKINGAKU Then
            GetKingakuFromKazuTanka = Decimal.Zero
        ElseIf cDoubleKingaku < MINKINGAKU Then
            GetKingakuFromKazuTanka = Decimal.Zero
        Else
            cKingaku = cKazu * cTanka
            GetKingakuFromKazuTanka = 端数処理後金額取得(cKingaku, igHasuDecimal)
        End If
    End Function

    ''' <summary>
    ''' iZappiRate is a whole percent: a subtotal of 12345 at rate 8 gives 987.6, which mode 1 turns
    ''' into 987 and mode 2 into 988.
    ''' </summary>
    Public Function GetZappiKingaku(ByVal dShoukei As Decimal, ByVal iZappiRate As Integer, ByVal iHasuDecimal As Integer) As Decimal
        Dim dZappita As Decimal

        dZappita = Decimal.Zero
        '税端数処理
        dZappita = CDec(CDbl(dShoukei * iZappiRate) / 100.0#)
        dZappita = 端数処理後金額取得(dZappita, iHasuDecimal)

        GetZappiKingaku = dZappita
    End Function

    ''' <summary>
    ''' Rounds to a whole number by mode: 1 truncates toward zero, 2 rounds halves away from zero,
    ''' and 3 rounds any fraction away from zero. Any other mode returns the amount unchanged.
    ''' </summary>
    Private Function 端数処理後金額取得(ByVal cKingaku As Decimal, ByVal iHasuDecimal As Integer) As Decimal

        Select Case iHasuDecimal
            Case 1      '切捨て
                cKingaku = Fix(cKingaku)
            Case 2      '四捨五入
                If cKingaku > 0 Then
                    ' Example: 2.5 becomes Fix(3.0) = 3. Zero falls to the Else branch, where
                    ' Math.Sign gives 0 and the result stays 0.
                    cKingaku = CDec(Fix(CDbl(cKingaku) + 0.5))
                Else
                    ' Rounds the magnitude and then restores the sign, so -2.5 becomes -3 and -2.4
                    ' becomes -2.
                    cKingaku = CDec(Math.Sign(cKingaku) * Fix(CDbl(Math.Abs(cKingaku)) + 0.5))
                End If
            Case 3      '切上げ
                If cKingaku > 0 Then
                    If cKingaku > Fix(cKingaku) Then
                        cKingaku = Fix(cKingaku) + 1
                    Else
                        cKingaku = Fix(cKingaku)
                    End If
                Else
                    ' For negatives Fix moves toward zero, so -2.1 gives Fix = -2; the test holds
                    ' and the result is -3.
                    If cKingaku < Fix(cKingaku) Then
                        cKingaku = Fix(cKingaku) - 1
                    Else
                        cKingaku = Fix(cKingaku)
                    End If
                End If
        End Select

        Return cKingaku

    End Function

    ''' <summary>
    ''' Drops the fraction toward zero and adds thousands separators, e.g. -1234.7 shows as -1,234.
    ''' </summary>
    Public Function DispNum(ByVal kingaku As Object) As String

        If TypeOf kingaku Is System.DBNull Then
            DispNum = ""
            Exit Function
        End If

        If Not IsNumeric(kingaku) Then
            DispNum = ""
            Exit Function
        End If

        ' Zero is handled separately because a pattern made only of # digits prints nothing for 0.
        ' Values between -1 and 1, such as -0.4, also show as 0.
        If Int(Math.Abs(kingaku)) = 0 Then
            DispNum = "0"
        Else
            If kingaku < 0 Then
                DispNum = Format((-Int(Math.Abs(kingaku))), "###,###,###,###,###")
            Else
                DispNum = Format(Int(kingaku), "###,###,###,###,###")
            End If
        End If

    End Function

    ''' <summary>
    ''' The pattern comes from GetFormatStringFromKeta for the digit count iKeta; only DBNull is
    ''' screened here.
    ''' </summary>
    Public Function DispNumKeta(ByVal cKingaku As Object, ByVal iKeta As Integer) As String
        If TypeOf cKingaku Is System.DBNull Then
            DispNumKeta = ""
        Else
            DispNumKeta = Format(cKingaku, GetFormatStringFromKeta(iKeta))
        End If
    End Function

    ''' <summary>
    ''' Builds text for a SQL statement: empty or non-numeric input becomes the bare word NULL. A
    ''' number is normalised through Decimal, so "00120" becomes 120.
    ''' </summary>
    Public Function GetNullKingaku(ByVal szKingaku As String) As String
        If Len(szKingaku) = 0 Then
            GetNullKingaku = "NULL"
            Exit Function
        ElseIf IsNumeric(szKingaku) = False Then
            GetNullKingaku = "NULL"
            Exit Function
        End If

        GetNullKingaku = CStr(CDec(szKingaku))

    End Function

End Module
