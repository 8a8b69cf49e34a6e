' Layout numbers are integers that pick a print layout, and this code turns them into paper size,
' orientation and form settings. Standard numbers pack every setting into bit fields, which
' ModStdLayout packs and unpacks. Registered numbers index the preset table in ModPrintTeikei. Any
' other number is an ID row in the t_Layout table, read over a connection built from the global
' bgServer. ModPrint resolves size and orientation for all three kinds. Bad input never throws: it
' shows a message box and falls back to a default, so callers always get a value back.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Module ModPrint


    ''' <summary>
    ''' Returns the paper size code for any layout number. Standard numbers and the presets use 1
    ''' for A4 and 2 for B5, and a database row supplies its own Size column.
    ''' </summary>
    Function GetPrnSize(ByVal iLayoutNo As Integer) As Integer

        Dim iSize As Integer

        Dim szName As String = ""
        Dim iHMFlag As Integer
        Dim iSyube As Integer = 0
        Dim bKoji As Boolean
        Dim bBiko As Boolean
        Dim iNumRow As Integer = 0
        Dim iPageNoFlag As Integer
        Dim iPaper As Integer
        Dim iOrien As Integer
        Dim iLM As Integer, iTM As Integer, iRM As Integer, iBM As Integer

        ' Standard numbers are decoded from their bits, registered ones come from the preset
        ' table by the number below the registered bit, and any other number is looked up by ID
        ' in t_Layout.
        If (IsStdFormat(iLayoutNo)) Then
            ' Only the iPaper output is used for the result here; the other decoded fields are
            ' filled because GetStdParameter sets them all in one call.
            GetStdParameter(iLayoutNo, bKoji, iNumRow, iPageNoFlag, bBiko, iHMFlag, iPaper, iOrien)
            iTM = 10
            iBM = 10
            iRM = 2
            iLM = 2
            iSize = iPaper
        ElseIf (IsRegistFormat(iLayoutNo)) Then
            ' Clearing bit 30 leaves the preset index. For example, &H400003EA becomes &H3EA =
            ' 1002, and the 1002 preset gives iPaper = 1.
            GetTeikeiParameter(iLayoutNo And Not &H40000000, szName, iSyube, iHMFlag, iPaper, iOrien, iNumRow, iTM, iBM, iRM, iLM)
            iSize = iPaper
        Else
            Dim strSQL As String, cnSQL As SqlConnection, cmSQL As SqlCommand, dr As SqlDataReader
            strSQL = "SELECT ID, Size FROM t_Layout WHERE ID = " & iLayoutNo.ToString
            cnSQL = New SqlConnection(GetCnStringMitumori(bgServer))
            cmSQL = New SqlCommand(strSQL, cnSQL)
            cnSQL.Open()
            dr = Nothing
            Try
            ' Reads at most one row, because ID is matched exactly.
            dr = cmSQL.ExecuteReader()
            If dr.Read() Then
                iSize = CType(dr("Size"), Integer)
            Else
                ' An unknown ID yields 1 rather than an error, the same code the presets use for
                ' A4.
                iSize = 1
            End If
            Finally
                ' The Finally closes the reader before the connection, even when ExecuteReader or
                ' the Size cast throws.
                If dr IsNot Nothing Then dr.Close()
                cnSQL.Close()
            End Try
        End If

        GetPrnSize = iSize
    End Function


    ''' <summary>
    ''' Mirrors GetPrnSize with the same three-way dispatch but returns the orientation code.
    ''' Standard numbers and the presets use 1 for 縦 and 2 for 横.
    ''' </summary>
    Function GetPrnOrientation(ByVal iLayoutNo As Integer) As Integer

        Dim iOrien As Integer

        Dim szName As String = ""
        Dim iHMFlag As Integer
        Dim iSyube As Integer
        Dim bKoji As Boolean
        Dim bBiko As Boolean
        Dim iNumRow As Integer
        Dim iPageNoFlag As Integer
        Dim iSize As Integer
        Dim iHoko As Integer
        Dim iLM As Integer, iTM As Integer, iRM As Integer, iBM As Integer

        If (IsStdFormat(iLayoutNo)) Then
            GetStdParameter(iLayoutNo, bKoji, iNumRow, iPageNoFlag, bBiko, iHMFlag, iSize, iHoko)
            iTM = 10
            iBM = 10
            iRM = 2
            iLM = 2
            iOrien = iHoko
        ElseIf (IsRegistFormat(iLayoutNo)) Then
            ' Same bit-30 strip as GetPrnSize, so a number is read from the same preset for both
            ' size and orientation.
            GetTeikeiParameter(iLayoutNo And Not &H40000000, szName, iSyube, iHMFlag, iSize, iHoko, iNumRow, iTM, iBM, iRM, iLM)
            iOrien = iHoko
        Else
            Dim strSQL As String, cnSQL As SqlConnection, cmSQL As SqlCommand, dr As SqlDataReader
            strSQL = "SELECT ID, Orientation FROM t_Layout WHERE ID = " & iLayoutNo.ToString
            cnSQL = New SqlConnection(GetCnStringMitumori(bgServer))
            cmSQL = New SqlCommand(strSQL, cnSQL)
            cnSQL.Open()
            dr = Nothing
            Try
            dr = cmSQL.ExecuteReader()
            If dr.Read() Then
                iOrien = CType(dr("Orientation"), Integer)
            Else
                ' A missing t_Layout row falls back to orientation 1.
                iOrien = 1
            End If
            Finally
                If dr IsNot Nothing Then dr.Close()
                cnSQL.Close()
            End Try
        End If

        GetPrnOrientation = iOrien
    End Function

End Module


Module ModPrintTeikei
    ''' <summary>
    ''' Fills every output from a fixed preset keyed by index 999 to 1028. The index arrives with
    ''' the registered bit already cleared, which makes GetPrnSize and GetPrnOrientation its only
    ''' shown callers. Each preset name's A4/B5 and 縦/横 match its iSize (1/2) and iOrien (1/2).
    ''' </summary>
    Sub GetTeikeiParameter(ByVal iIndex As Integer, ByRef szName As String, ByRef iCategory As Integer, ByRef iHMFlag As Integer, ByRef iSize As Integer, ByRef iOrien As Integer, ByRef iNumMeisai As Integer, ByRef iLM As Integer, ByRef iTM As Integer, ByRef iRM As Integer, ByRef iBM As Integer)
        ' Margins are set before the Select so every preset gets them. Only case 1023 overrides
        ' one of them afterwards.
        iLM = 10 : iTM = 10 : iRM = 2 : iBM = 2
        Select Case iIndex
            ' Cases 999 and 1000 carry categories 2 and 3. Cases 1001 to 1024 are category 1.
            ' Cases 1025 to 1028 share 1024's name and layout and differ only in category, 2 to 5.
            Case 999
                szName = "住所有 納品 A4 縦" : iCategory = 2 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 10
            Case 1000
                szName = "住所有 請求 A4 縦" : iCategory = 3 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 10
            Case 1001
                szName = "標準　A4　縦　ｸﾞﾚｲ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 16
            Case 1002
                szName = "標準　A4　横　ｸﾞﾚｲ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 2
                iNumMeisai = 11
            Case 1004
                szName = "標準　B5　横　ｸﾞﾚｲ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                iNumMeisai = 9
            Case 1003
                szName = "標準　B5　縦　ｸﾞﾚｲ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 12
            Case 1005
                szName = "標準　A4　縦　緑" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 16
            Case 1006
                szName = "標準　A4　横　緑" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 2
                iNumMeisai = 11
            Case 1008
                szName = "標準　B5　横　緑" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                iNumMeisai = 9
            Case 1007
                szName = "標準　B5　縦　緑" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 12
            Case 1009
                szName = "標準　A4　縦　ｸﾘｰﾑ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 16
            Case 1010
                szName = "標準　A4　横　ｸﾘｰﾑ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 2
                iNumMeisai = 11
            Case 1012
                szName = "標準　B5　横　ｸﾘｰﾑ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                iNumMeisai = 9
            Case 1011
                szName = "標準　B5　縦　ｸﾘｰﾑ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 12
            Case 1013
                szName = "標準　A4　縦　青" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 16
            Case 1014
                szName = "標準　A4　横　青" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 2
                iNumMeisai = 11
            Case 1016
                szName = "標準　B5　横　青" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                iNumMeisai = 9
            Case 1015
                szName = "標準　B5　縦　青" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 12
            Case 1017
                szName = "標準　A4　縦　ﾋﾟﾝｸ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 16
            Case 1018
                szName = "標準　A4　横　ﾋﾟﾝｸ" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 2
                iNumMeisai = 11
            Case 1020
                szName = "標準　B5　横　ﾋﾟﾝｸ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                iNumMeisai = 9
            Case 1019
                szName = "標準　B5　縦　ﾋﾟﾝｸ" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 12
            Case 1021
                szName = "ﾋｻｺﾞ　GB834" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 1
                iNumMeisai = 16
            Case 1022
                szName = "ﾋｻｺﾞ　GB884" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case 1023
                szName = "ﾋｻｺﾞ　GB1176" : iCategory = 1 : iHMFlag = 2 : iSize = 2 : iOrien = 2
                ' This is the only preset with a zero left margin.
                iNumMeisai = 13 : iLM = 0
            Case 1024
                szName = "ﾋｻｺﾞ　GB2108" : iCategory = 1 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case 1025
                szName = "ﾋｻｺﾞ　GB2108" : iCategory = 2 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case 1026
                szName = "ﾋｻｺﾞ　GB2108" : iCategory = 3 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case 1027
                szName = "ﾋｻｺﾞ　GB2108" : iCategory = 4 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case 1028
                szName = "ﾋｻｺﾞ　GB2108" : iCategory = 5 : iHMFlag = 2 : iSize = 1 : iOrien = 1
                iNumMeisai = 19
            Case Else
                ' For an unknown index only the four margins have been written. Every other ByRef
                ' output keeps whatever value the caller passed in.
                MsgBox("GetTeikeiParameter() parameter error", MsgBoxStyle.Exclamation) : Exit Sub
        End Select
    End Sub

End Module


Module ModStdLayout
    ''' <summary>
    ''' The returned index does not follow bit order: bits &amp;H200 map to 0 ("P/n"), no bits to 1
    ''' ("1/n"), and &amp;H400 to 2 ("1/1"). A non-standard number gets 1.
    ''' </summary>
    Public Function GetStdPageNoIndex(ByVal iLayoutNo As Integer) As Integer
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdPageNoIndex = 1
        Else
            ' Both bits set (&H600) is not a valid page style, so it is reported and treated as
            ' "1/n".
            Select Case iLayoutNo And &H600
                Case &H0  'standard page (1/n)
                    GetStdPageNoIndex = 1
                Case &H200  'first page (P/n)
                    GetStdPageNoIndex = 0
                Case &H400  'only 1 page (1/1)
                    GetStdPageNoIndex = 2
                Case Else
                    Beep()
                    MsgBox("GetStdPageNoIndex() parameter error", MsgBoxStyle.Exclamation)
                    GetStdPageNoIndex = 1
            End Select
        End If
    End Function

    ''' <summary>
    ''' A non-standard number returns 1, the vertical company-name index, not 0.
    ''' </summary>
    Public Function GetStdHMIndex(ByVal iLayoutNo As Integer) As Integer
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdHMIndex = 1
        Else
            ' Bits 6–7 hold the company-name style. The value &HC0 is undefined and falls back to
            ' 1.
            Select Case iLayoutNo And &HC0
                Case &H0  '社名なし
                    GetStdHMIndex = 0
                Case &H40  '社名縦
                    GetStdHMIndex = 1
                Case &H80  '社名横
                    GetStdHMIndex = 2
                Case Else
                    Beep()
                    MsgBox("GetStdHMIndex() parameter error", MsgBoxStyle.Exclamation)
                    GetStdHMIndex = 1
            End Select
        End If
    End Function

    ''' <summary>
    ''' Bits 4–5 hold the size. Only &amp;H0 (A4 → 0) and &amp;H10 (B5 → 1) are defined, so &amp;H20
    ''' and &amp;H30 are reported and become 0.
    ''' </summary>
    Public Function GetStdSizeIndex(ByVal iLayoutNo As Integer) As Integer
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdSizeIndex = 0
        Else
            Select Case iLayoutNo And &H30
                Case &H0  'A4
                    GetStdSizeIndex = 0
                Case &H10  'B5
                    GetStdSizeIndex = 1
                Case Else
                    Beep()
                    MsgBox("GetStdSizeIndex() parameter error", MsgBoxStyle.Exclamation)
                    GetStdSizeIndex = 0
            End Select
        End If
    End Function

    ''' <summary>
    ''' Bit 3 holds orientation: clear gives index 0 (縦) and set gives index 1 (横).
    ''' </summary>
    Public Function GetStdHokoIndex(ByVal iLayoutNo As Integer) As Integer
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdHokoIndex = 0
        Else
            Select Case iLayoutNo And &H8
                Case &H0  '縦
                    GetStdHokoIndex = 0
                Case &H8  '横
                    GetStdHokoIndex = 1
                Case Else
                    Beep()
                    MsgBox("GetStdHokoIndex() parameter error", MsgBoxStyle.Exclamation)
                    GetStdHokoIndex = 0
            End Select
        End If
    End Function

    Public Function GetStdColorIndex(ByVal iLayoutNo As Integer) As Integer
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdColorIndex = 0
        Else
            ' The three-bit field can hold 0–7, but only 0–5 name a colour. A 6 or 7 is reported
            ' and becomes 0 (gray).
            Select Case iLayoutNo And &H7S
                Case 0  'グレー
                    GetStdColorIndex = 0
                Case 1  '黒  
                    GetStdColorIndex = 1
                Case 2  '緑  
                    GetStdColorIndex = 2
                Case 3  '青  
                    GetStdColorIndex = 3
                Case 4  'クリーム
                    GetStdColorIndex = 4
                Case 5  'ピンク
                    GetStdColorIndex = 5
                Case Else
                    Beep()
                    MsgBox("GetStdColorIndex() parameter error", MsgBoxStyle.Exclamation)
                    GetStdColorIndex = 0
            End Select
        End If
    End Function

    ''' <summary>
    ''' Converts a size index into the size code used by GetPrnSize: 0 → 1 and 1 → 2. Any other
    ''' index shows a message and returns 0, because the result is never assigned on that path.
    ''' </summary>
    Function GetStdSizeFromIndex(ByVal iSizeIndex As Integer) As Integer
        Select Case iSizeIndex
            Case 0
                GetStdSizeFromIndex = 1
            Case 1
                GetStdSizeFromIndex = 2
            Case Else
                Beep()
                MsgBox("GetStdSizeFromIndex() parameter error", MsgBoxStyle.Exclamation)
        End Select
    End Function

    ''' <summary>
    ''' Converts an orientation index in the same way as GetStdSizeFromIndex. An invalid index also
    ''' returns 0.
    ''' </summary>
    Function GetStdOrienFromIndex(ByVal iOrienIndex As Integer) As Integer
        Select Case iOrienIndex
            Case 0
                GetStdOrienFromIndex = 1
            Case 1
                GetStdOrienFromIndex = 2
            Case Else
                Beep()
                MsgBox("GetStdOrienFromIndex() parameter error", MsgBoxStyle.Exclamation)
        End Select
    End Function


    ''' <summary>
    ''' True when bit 29, bit 30 or both are set, which covers standard, koji and registered numbers
    ''' alike.
    ''' </summary>
    Public Function IsTeikeiFormat(ByVal iLayoutNo As Integer) As Boolean
        Select Case iLayoutNo And &H60000000
            Case &H20000000
                IsTeikeiFormat = True
            Case &H60000000
                IsTeikeiFormat = True
            Case &H40000000
                IsTeikeiFormat = True
            Case Else
                IsTeikeiFormat = False
        End Select
    End Function

    ''' <summary>
    ''' Bit 29 marks a standard number whether or not bit 30 is also set. So &amp;H20000000 is plain
    ''' standard and &amp;H60000000 is the koji variant.
    ''' </summary>
    Public Function IsStdFormat(ByVal iLayoutNo As Integer) As Boolean
        Select Case iLayoutNo And &H60000000
            Case &H20000000
                IsStdFormat = True
            Case &H60000000
                IsStdFormat = True
            Case Else
                IsStdFormat = False
        End Select
    End Function

    ''' <summary>
    ''' Koji needs both marker bits. A number with only bit 30 is registered, and IsStdFormat has
    ''' already rejected it.
    ''' </summary>
    Public Function GetStdKoji(ByVal iLayoutNo As Integer) As Boolean
        If (Not IsStdFormat(iLayoutNo)) Then
            GetStdKoji = False
        Else
            Select Case iLayoutNo And &H60000000
                Case &H60000000   'KOJI
                    GetStdKoji = True
                Case Else   'non KOJI
                    GetStdKoji = False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Decodes every field of a standard number in one call. Most indexes are shifted to the
    ''' 1-based codes used elsewhere. For a non-standard number the getters' fallbacks give koji
    ''' False, 0 rows, page flag 1, iHMFlag 2, size 1 and orientation 1.
    ''' </summary>
    Public Sub GetStdParameter(ByVal iLayoutNo As Integer, ByRef bKoji As Boolean, ByRef iNumRow As Integer, ByRef iPageNoFlag As Integer, ByRef bBiko As Boolean, ByRef iHMFlag As Integer, ByRef iSize As Integer, ByRef iOrien As Integer)
        Dim iSizeIndex As Integer
        Dim iHokoIndex As Integer
        Dim iHMIndex As Integer

        If GetStdKoji(iLayoutNo) Then : bKoji = True : Else : bKoji = False : End If
        iNumRow = GetStdNumRow(iLayoutNo)
        If GetStdBiko(iLayoutNo) Then : bBiko = True : Else : bBiko = False : End If

        ' The page flag is passed through unchanged as the 0/1/2 index, unlike the other fields,
        ' which become 1-based.
        iPageNoFlag = GetStdPageNoIndex(iLayoutNo)
        Select Case iPageNoFlag
            Case 0
                iPageNoFlag = 0 '"P/n"
            Case 1
                iPageNoFlag = 1 '"1/n"
            Case 2
                iPageNoFlag = 2 '"1/1"
            Case Else
                Beep() : MsgBox("GetStdPatrameter() parameter error")
        End Select

        ' Company-name index 0/1/2 becomes flag 1/2/3 (none, vertical, horizontal).
        iHMIndex = GetStdHMIndex(iLayoutNo)
        Select Case iHMIndex
            Case 0
                iHMFlag = 1 '"社名無し"
            Case 1
                iHMFlag = 2 '"社名縦組"
            Case 2
                iHMFlag = 3 '"社名横組"
            Case Else
                Beep() : MsgBox("GetStdPatrameter() parameter error")
        End Select

        ' Size index 0/1 becomes code 1 (A4) or 2 (B5), matching the preset table.
        iSizeIndex = GetStdSizeIndex(iLayoutNo)
        Select Case iSizeIndex
            Case 0
                iSize = 1 'A4
            Case 1
                iSize = 2 'B5
            Case Else
                Beep() : MsgBox("GetStdPatrameter() parameter error")
        End Select

        ' Orientation index 0/1 becomes code 1 (縦) or 2 (横).
        iHokoIndex = GetStdHokoIndex(iLayoutNo)
        Select Case iHokoIndex
            Case 0
                iOrien = 1 '"縦置"
            Case 1
                iOrien = 2 '"横置"
            Case Else
                Beep() : MsgBox("GetStdPatrameter() parameter error")
        End Select
    End Sub

    ''' <summary>
    ''' Reads the row count from bits 16–23. When that field is 0 it falls back to the fixed table
    ''' in GetStdNumRowOldData. A non-standard number returns 0.
    ''' </summary>
    Public Function GetStdNumRow(ByVal iLayoutNo As Integer) As Integer
        Dim iNumRow As Integer = 0
        If Not IsStdFormat(iLayoutNo) Then
            GetStdNumRow = 0 : Exit Function
        Else
            ' The mask leaves the low 16 bits zero, so dividing by &H10000 is exact. For example,
            ' &H20100042 masks to &H100000, which gives 16 rows.
            iNumRow = iLayoutNo And &H80FF0000
            iNumRow = iNumRow / &H10000
            If iNumRow = 0 Then
                ' The fallback uses the same number's company-name, size and orientation fields. A
                ' standard A4 portrait number with a vertical company name and a zero row field
                ' gets 16.
                iNumRow = GetStdNumRowOldData(GetStdHMIndex(iLayoutNo), GetStdSizeIndex(iLayoutNo), GetStdHokoIndex(iLayoutNo))
            End If
            GetStdNumRow = iNumRow
        End If
    End Function


    ''' <summary>
    ''' Only bit 30 without bit 29 counts as registered. With both bits set the number is a standard
    ''' koji number instead.
    ''' </summary>
    Public Function IsRegistFormat(ByVal iLayoutNo As Integer) As Boolean
        Select Case iLayoutNo And &H60000000
            Case &H40000000
                IsRegistFormat = True
            Case Else
                IsRegistFormat = False
        End Select
    End Function

    ''' <summary>
    ''' Bit 8 set means the layout has a remarks (備考) area. A non-standard number always reports
    ''' False.
    ''' </summary>
    Public Function GetStdBiko(ByVal iLayoutNo As Integer) As Boolean
        If Not IsStdFormat(iLayoutNo) Then
            GetStdBiko = False : Exit Function
        Else
            Select Case iLayoutNo And &H100
                Case &H0  'NO備考
                    GetStdBiko = False
                Case &H100  '備考有
                    GetStdBiko = True
                Case Else
                    Beep()
                    MsgBox("GetStdBiko() parameter error", MsgBoxStyle.Exclamation)
                    GetStdBiko = False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Gives the row count for a combination of company-name style, size and orientation, and is
    ''' used when the number has no row field. The wide horizontal-name style allows more rows than
    ''' the narrow one: A4 portrait has 24 against 16, and B5 landscape has 14 against 9.
    ''' </summary>
    Public Function GetStdNumRowOldData(ByVal iHMIndex As Integer, ByVal iSizeIndex As Integer, ByVal iHokoIndex As Integer) As Integer
        Dim iNumRow As Integer

        Select Case iHMIndex
            Case 0      'No 会社名
                ' With no company name the count stays 0. A number encoded from this returns 0
                ' again when decoded.
                iNumRow = 0
            Case 1      '狭い会社名
                Select Case iSizeIndex
                    Case 0  'A4
                        Select Case iHokoIndex
                            Case 0  '縦置
                                iNumRow = 16
                            Case 1  '横置
                                iNumRow = 11
                            Case Else
                                Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                        End Select
                    Case 1  'B5
                        Select Case iHokoIndex
                            Case 0  '縦置
                                iNumRow = 12
                            Case 1  '横置
                                iNumRow = 9
                            Case Else
                                Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                        End Select
                    Case Else
                        Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                End Select
            Case 2      '広い会社名
                Select Case iSizeIndex
                    Case 0  'A4
                        Select Case iHokoIndex
                            Case 0  '縦置
                                iNumRow = 24
                            Case 1  '横置
                                iNumRow = 17
                            Case Else
                                Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                        End Select
                    Case 1  'B5
                        Select Case iHokoIndex
                            Case 0  '縦置
                                iNumRow = 20
                            Case 1  '横置
                                iNumRow = 14
                            Case Else
                                Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                        End Select
                    Case Else
                        Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
                End Select
            Case Else
                Beep() : MsgBox("GetStdNumRowOldData() parameter error", MsgBoxStyle.Exclamation)
        End Select
        ' Any invalid index leaves iNumRow at its default of 0 after the message.
        GetStdNumRowOldData = iNumRow
    End Function

    ''' <summary>
    ''' Builds a standard layout number from the indexes returned by the GetStd*Index functions, and
    ''' is the inverse of those decoders. The page flag uses the same 0/1/2 index that
    ''' GetStdPageNoIndex returns.
    ''' </summary>
    Public Function GetStdLayoutNo(ByVal bKoji As Boolean, ByVal iNumRow As Integer, ByVal iPageNoFlag As Integer, ByVal bBiko As Boolean, ByVal iHMIndex As Integer, ByVal iSizeIndex As Integer, ByVal iHokoIndex As Integer, ByVal iColorIndex As Integer) As Integer
        Dim iKojiIndex As Integer
        Dim iBikoIndex As Integer
        Dim iColor As Integer
        Dim iHM As Integer
        Dim iHoko As Integer
        Dim iSize As Integer
        Dim iPageNo As Integer
        Dim iNumRowPart As Integer
        Dim iLayoutNo As Integer

        ' Bit 29 alone marks standard, and bits 29 and 30 together mark koji. Either way
        ' IsStdFormat accepts the result.
        If bKoji Then
            iKojiIndex = &H60000000
        Else
            iKojiIndex = &H20000000
        End If

        ' A zero row count is replaced by the table value, so the encoded number carries an
        ' explicit count rather than relying on the decoder's fallback.
        If iNumRow = 0 Then
            iNumRow = GetStdNumRowOldData(iHMIndex, iSizeIndex, iHokoIndex)
        End If
        ' The row field spans bits 16–23, so counts 0–255 fit.
        iNumRowPart = iNumRow * &H10000

        Select Case iPageNoFlag
            Case 0
                iPageNo = &H200 '"P/n"
            Case 1
                iPageNo = &H0 '"1/n"
            Case 2
                iPageNo = &H400 '"1/1"
            Case Else
                ' When an index is invalid its part stays 0 after the message, and the number is
                ' still built. The other Select blocks below behave the same way.
                Beep() : MsgBox("GetStdLayoutNo() parameter error", MsgBoxStyle.Exclamation)
        End Select

        If bBiko Then : iBikoIndex = &H100 : Else : iBikoIndex = 0 : End If

        Select Case iHMIndex
            Case 0
                iHM = &H0 '"社名無し"
            Case 1
                iHM = &H40 '"社名縦組"
            Case 2
                iHM = &H80 '"社名横組"
            Case Else
                Beep() : MsgBox("GetStdLayoutNo() parameter error", MsgBoxStyle.Exclamation)
        End Select

        Select Case iSizeIndex
            Case 0
                iSize = &H0 'A4
            Case 1
                iSize = &H10 'B5
            Case Else
                Beep() : MsgBox("GetStdLayoutNo() parameter error", MsgBoxStyle.Exclamation)
        End Select

        Select Case iHokoIndex
            Case 0
                iHoko = &H0 '"縦置"
            Case 1
                iHoko = &H8 '"横置"
            Case Else
                Beep() : MsgBox("GetStdLayoutNo() parameter error", MsgBoxStyle.Exclamation)
        End Select

        Select Case iColorIndex
            Case 0
                iColor = 0 'Gray
            Case 1
                iColor = &H1S 'Black
            Case 2
                iColor = &H2S 'Green
            Case 3
                iColor = &H3S 'Blue
            Case 4
                iColor = &H4S 'Cream
            Case 5
                iColor = &H5S 'Pink
            Case Else
                Beep() : MsgBox("GetStdLayoutNo() parameter error", MsgBoxStyle.Exclamation)
        End Select

        ' The parts occupy separate bit ranges, so adding them gives the same result as combining
        ' their bits. For example, non-koji, 16 rows, "1/n", no remarks, vertical name, A4,
        ' portrait and green give &H20000000 + &H100000 + &H40 + 2 = &H20100042.
        iLayoutNo = iKojiIndex + iNumRowPart + iPageNo + iBikoIndex + iHM + iSize + iHoko + iColor
        GetStdLayoutNo = iLayoutNo
    End Function

End Module
