' Holds tax and rounding settings and derives tax-included amounts, tax-excluded amounts and tax
' from them. 消費税設定取得 loads the settings of one t_Mitumori row into caller variables. The
' calculation functions take a rate in whole percent and a rounding mode, truncate the input
' amount toward zero, and round each raw tax figure to a whole number through GetDecimalProcess.
Imports System.Data.SqlClient


Module ModTax

    Public Const TAXKUBUN_OUT As Integer = 1
    Public Const TAXKUBUN_IN As Integer = 2
    ''' <summary>
    ''' DECIMAL_CUT, DECIMAL_ROUND and DECIMAL_UP are the modes GetDecimalProcess handles; any other
    ''' value leaves an amount unrounded.
    ''' </summary>
    Public Const DECIMAL_CUT As Integer = 1
    Public Const DECIMAL_ROUND As Integer = 2
    Public Const DECIMAL_UP As Integer = 3

    ''' <summary>
    ''' Module-wide defaults; igTaxRate is a whole percentage, as the rate parameters below expect.
    ''' </summary>
    Public igTaxKubun As Integer = TAXKUBUN_OUT
    Public igTaxRate As Integer = 5
    Public igTaxDecimal As Integer = DECIMAL_CUT
    Public igHasuDecimal As Integer = DECIMAL_CUT

    ''' <summary>
    ''' Copies TaxKubun, TaxRate, TaxDecimal and HasuDecimal of t_Mitumori row iMitID into the ByRef
    ''' arguments. When no row matches, they keep whatever values the caller passed in; an error
    ''' shows a message and also leaves them unchanged.
    ''' </summary>
    Public Sub 消費税設定取得(ByVal iMitID As Integer, ByRef iTaxKubun As Integer,
        ByRef iTaxRate As Integer, ByRef iTaxDecimal As Integer, ByRef iHasuDecimal As Integer)
        Dim iSei As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String

        Try
            strsql = "SELECT TaxKubun, TaxRate, TaxDecimal, HasuDecimal FROM t_Mitumori WHERE ID = " &
                iMitID.ToString

            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(strsql, cn)


            iSei = 0

            cn.Open()
            dr = cm.ExecuteReader
            If dr.Read Then
                iTaxKubun = dr("TaxKubun")
                iTaxRate = dr("TaxRate")
                iTaxDecimal = dr("TaxDecimal")
                iHasuDecimal = dr("HasuDecimal")
            End If
            dr.Close()
            cn.Close()

        Catch ex As Exception
            MsgBox("消費税設定取得()に失敗しました", MsgBoxStyle.Information)
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the truncated amount plus its tax from GetTaxOut, e.g. 1000 at 8% gives 1000 + 80 =
    ''' 1080. The sum is first formed in Double so an overflowing result is clamped to
    ''' ±922337203685477 instead of raising.
    ''' </summary>
    Public Function GetZeikomiKingaku(ByVal cKingaku As Decimal, ByVal iTaxRate As Integer,
                                      ByVal iTaxDecimal As Integer) As Decimal
        Dim cTmp As Double

        cTmp = CDbl(Fix(cKingaku)) + CDbl(GetTaxOut(Fix(cKingaku), iTaxRate, iTaxDecimal))
        If cTmp > 922337203685477.0 Then
            Return 922337203685477.0
        ElseIf cTmp < -922337203685477.0 Then
            Return -922337203685477.0
        End If

        Return Fix(cKingaku) + GetTaxOut(Fix(cKingaku), iTaxRate, iTaxDecimal)
    End Function

    Public Function GetZeinukiKingaku(ByVal cZeikomiKingaku As Decimal, ByVal iTaxRate As Integer,
                                      ByVal iTaxDecimal As Integer) As Decimal
        Dim cZeinuki As Decimal
        Dim cTaxOut As Decimal

        ' iTaxRate / 100 uses VB's / operator, which yields a Double (8 / 100 = 0.08), not integer
        ' division.
        cZeinuki = (Fix(cZeikomiKingaku) / (1 + iTaxRate / 100)) * 100
        cTaxOut = (Fix(cZeikomiKingaku) / (1 + iTaxRate / 100)) * iTaxRate / 100
        cZeinuki = GetDecimalProcess(cZeinuki, iTaxDecimal)
        cTaxOut = GetDecimalProcess(cTaxOut, iTaxDecimal)
        ' When the separately rounded parts do not add back to the truncated amount, the result
        ' becomes that amount minus the rounded tax, e.g. 1080 at 8% with tax 80 returns 1000.
        If (cZeinuki + cTaxOut) <> Fix(cZeikomiKingaku) Then
            cZeinuki = Fix(cZeikomiKingaku) - cTaxOut
        End If

        Return cZeinuki
    End Function

    ''' <summary>
    ''' Tax on a tax-excluded amount: 999 at 8% gives 79.92, which becomes 79 under DECIMAL_CUT and
    ''' 80 under DECIMAL_ROUND or DECIMAL_UP.
    ''' </summary>
    Public Function GetTaxOut(ByVal cKingaku As Decimal, ByVal iTaxRate As Integer,
                              ByVal iTaxDecimal As Integer) As Decimal
        Dim cTaxOut As Decimal

        cTaxOut = Fix(cKingaku) * (iTaxRate / 100)
        Return GetDecimalProcess(cTaxOut, iTaxDecimal)
    End Function

    ''' <summary>
    ''' Tax contained in a tax-included amount: 1080 at 8% gives 1080 / 1.08 × 0.08 = 80 before
    ''' rounding.
    ''' </summary>
    Public Function GetTaxIn(ByVal cKingaku As Decimal, ByVal iTaxRate As Integer,
                              ByVal iTaxDecimal As Integer) As Decimal
        Dim cTaxIn As Decimal

        cTaxIn = (Fix(cKingaku) / (1 + iTaxRate / 100)) * iTaxRate / 100
        Return GetDecimalProcess(cTaxIn, iTaxDecimal)

    End Function

    ''' <summary>
    ''' Rounds to a whole number. CUT truncates toward zero; ROUND rounds halves away from zero (2.5
    ''' → 3, −2.5 → −3); UP moves any fraction away from zero (2.1 → 3, −2.1 → −3); an unknown mode
    ''' returns the value unchanged.
    ''' </summary>
    Public Function GetDecimalProcess(ByVal cTmp As Decimal, ByVal iTaxDecimal As Integer) As Decimal

        Select Case iTaxDecimal
            Case DECIMAL_CUT
                cTmp = Fix(cTmp)
            Case DECIMAL_ROUND
                If cTmp > 0 Then
                    cTmp = Fix(cTmp + 0.5)
                Else
                    cTmp = Math.Sign(cTmp) * Fix(Math.Abs(cTmp) + 0.5)
                End If
            Case DECIMAL_UP
                If cTmp > 0 Then
                    If cTmp > Fix(cTmp) Then
                        cTmp = Fix(cTmp) + 1
                    End If
                Else
                    If cTmp < Fix(cTmp) Then
                        cTmp = Fix(cTmp) - 1
                    End If
                End If
        End Select

        Return cTmp
    End Function
End Module
