''' <summary>
''' String helpers for company names, numbers and paths. The two company-name functions pass each
''' legal-form term to the private 文字列置換取得, which cuts text at the match rather than replacing in
''' place. The numeric helpers turn non-numeric input into 0 or return it unchanged.
''' </summary>
Module ModString

    ''' <summary>
    ''' Removes each legal-form reading in its full-width katakana form and then in its half-width
    ''' form. Text after a matched term is also dropped, because of how 文字列置換取得 works.
    ''' </summary>
    Public Function 商号フリガナを法人種別を取って取得(ByVal szText As String) As String
        szText = 文字列置換取得(szText, "カブシキガイシャ", "")
        szText = 文字列置換取得(szText, "ユウゲンガイシャ", "")
        szText = 文字列置換取得(szText, "ゴウメイガイシャ", "")
        szText = 文字列置換取得(szText, "ゴウシガイシャ", "")
        szText = 文字列置換取得(szText, "カブシキカイシャ", "")
        szText = 文字列置換取得(szText, "ユウゲンカイシャ", "")
        szText = 文字列置換取得(szText, "ゴウメイカイシャ", "")
        szText = 文字列置換取得(szText, "ゴウシカイシャ", "")
        szText = 文字列置換取得(szText, "ゴウドウカイシャ", "")
        szText = 文字列置換取得(szText, "キョウドウクミアイ", "")
        szText = 文字列置換取得(szText, "キョウギョウクミアイ", "")
        szText = 文字列置換取得(szText, "キギョウクミアイ", "")

        szText = 文字列置換取得(szText, StrConv("カブシキガイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ユウゲンガイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ゴウメイガイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ゴウシガイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("カブシキカイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ユウゲンカイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ゴウメイカイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ゴウシカイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("ゴウドウカイシャ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("キョウドウクミアイ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("キョウギョウクミアイ", VbStrConv.Narrow), "")
        szText = 文字列置換取得(szText, StrConv("キギョウクミアイ", VbStrConv.Narrow), "")

        Return szText
    End Function


    ''' <summary>
    ''' For example, "株式会社ABC" becomes "（株）ABC", but "ABC株式会社東京" becomes "ABC（株）".
    ''' </summary>
    Public Function 商号を略称で取得(ByVal szText As String) As String

        szText = 文字列置換取得(szText, "株式会社", "（株）")
        szText = 文字列置換取得(szText, "有限会社", "（有）")
        szText = 文字列置換取得(szText, "合名会社", "（名）")
        szText = 文字列置換取得(szText, "合資会社", "（資）")
        szText = 文字列置換取得(szText, "合同会社", "（合）")
        szText = 文字列置換取得(szText, "共同組合", "（同）")
        szText = 文字列置換取得(szText, "協業組合", "（業）")
        szText = 文字列置換取得(szText, "企業組合", "（企）")
        Return szText
    End Function

    ''' <summary>
    ''' Acts on the first occurrence only, and always trims the input, even when nothing matches. A
    ''' match at the start swaps the term for a prefix; a match elsewhere keeps only the text before
    ''' it and appends the replacement.
    ''' </summary>
    Private Function 文字列置換取得(szText As String, szFind As String, szRepalace As String) As String

        szText = Trim(szText)
        Dim index As Long

        index = InStr(szText, szFind)

        If index > 0 Then

            If index = 1 Then
                ' Len difference keeps everything after the leading szFind.
                szText = Right(szText, Len(szText) - Len(szFind))
                szText = Trim(szText)
                szText = szRepalace & szText
            Else
                szText = Left(szText, index - 1)
                szText = Trim(szText)
                szText = szText & szRepalace
            End If
        End If

        Return szText

    End Function


    Public Function nz( _
                    ByVal szTmp As String _
                    ) As Decimal

        ' Empty or non-numeric text gives 0.
        If IsNumeric(szTmp) Then
            Return CDec(szTmp)
        Else
            Return 0
        End If
    End Function

    Public Function getStrLeft( _
                    ByVal szTmp As String, _
                    ByVal iLen As Integer _
                    ) As String
        ' Strings shorter than iLen come back unchanged; szTmp must not be Nothing.
        If szTmp.Length < iLen Then
            Return szTmp
        Else
            Return szTmp.Substring(0, iLen)
        End If
    End Function

    Public Function dispNum( _
                    ByVal szTmp As String _
                    ) As String
        Dim iTmp As New Integer

        If IsNumeric(szTmp) Then
            ' Assigning to Integer rounds, so "1234.6" gives 1,235. Values outside the Integer
            ' range raise an exception.
            iTmp = szTmp
            Return iTmp.ToString("#,0")
        Else
            Return szTmp
        End If
    End Function

    Public Function dispNumKeta( _
                    ByVal szTmp As String, _
                    ByVal iKeta As Integer _
                    ) As String
        Dim dTmp As New Double

        If IsNumeric(szTmp) Then
            dTmp = CDbl(szTmp)
            ' The "n" format uses the current culture's separators with iKeta decimals, so
            ' "1234.5" with 2 gives "1,234.50".
            Return dTmp.ToString("n" & iKeta)
        Else
            Return szTmp
        End If
    End Function

    ''' <summary>
    ''' 右から1文字が「\」の場合はそれを除く
    ''' </summary>
    Public Function getExtLastBackSlash( _
                    szPath As String _
                    ) As String

        Dim wLast As String

        ' Only one trailing backslash is removed, and szPath must be non-empty.
        wLast = szPath.Substring(szPath.Length - 1, 1)

        If wLast = "\" Then
            Return szPath.Substring(0, szPath.Length - 1)
        Else
            Return szPath
        End If
    End Function
End Module
