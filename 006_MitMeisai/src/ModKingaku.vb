''' <summary>
''' Converts amounts read from the database to Decimal, mapping DBNull to 0, and rounds amounts to
''' whole units by a rule chosen by an integer code.
''' </summary>
Module ModKingaku
    Public Function GetKingaku(ByVal oKingaku As Object) As Decimal
        ' A non-null value is converted to Decimal through the function's return type.
        GetKingaku = IIf(TypeOf oKingaku Is DBNull, 0, oKingaku)
    End Function

    '// 端数処理後の金額を取得する
    '// 入力された金額cKingakuは引き継ぐ金額[M(i)].Kingakuであり、
    '// そのまま(未処理）の状態で渡される(現在価格ではない)。
    '// 値の戻し方：off[i].Kingaku = 端数処理後金額取得(on[i].Kingaku, iHasuDecimal)
    '//
    '// 処理方法
    '// 確定時（１行の処理完了時）に端数を処理するのではなく、
    '// 代入時に端数処理を行う。
    '//   単価       数量          金額               
    '//   -----------------------------
    '//   156.7      100           15670
    Public Function 端数処理後金額取得( _
        ByVal cKingaku As Decimal, ByVal iHasuDecimal As Integer) As Decimal

        ' Code 1 truncates toward zero. Code 2 rounds halves away from zero. Code 3 rounds any
        ' fraction away from zero. Any other code returns the amount unchanged. With 15670.5, code
        ' 1 gives 15670 and codes 2 and 3 give 15671. With -2.5, code 2 gives -3. With -2.1, code
        ' 3 gives -3.
        Select Case iHasuDecimal
            Case 1
                cKingaku = Fix(cKingaku)
            Case 2
                If cKingaku > 0 Then
                    cKingaku = Fix(cKingaku + 0.5)
                Else
                    ' For negatives and zero, the magnitude is rounded and the sign restored.
                    ' Math.Sign(0) is 0, so zero stays zero.
                    cKingaku = Math.Sign(cKingaku) * Fix(Math.Abs(cKingaku) + 0.5)
                End If
            Case 3
                If cKingaku > 0 Then
                    If cKingaku > Fix(cKingaku) Then
                        cKingaku = Fix(cKingaku) + 1
                    Else
                        cKingaku = Fix(cKingaku)
                    End If
                Else
                    If cKingaku < Fix(cKingaku) Then
                        cKingaku = Fix(cKingaku) - 1
                    Else
                        cKingaku = Fix(cKingaku)
                    End If
                End If
        End Select
        Return cKingaku
    End Function

End Module
