' Reads and writes simple Shift_JIS ini files, and loads the program settings from
' FenvovexExOut2007.ini in the temporary folder into module-level variables.
' ReadFenvovexExOut2007IniFile drives the load. It calls GetPrivateProfileString once per key, and
' the Bool wrapper for flags, so every read reopens the file and scans it from the top. A read
' assigns its target only on a match, so whatever a variable held before the call stays as its
' default. WritePrivateProfileString starts a file with one section and key, and
' WritePrivateProfileStringAppend adds further key lines under it, so they must be called in that
' order.
Option Strict Off
Option Explicit On

Module ModIniFile
    '----------------------------------------------------------------------------------------------------
    '機能：ini ファイルを読込み（FenvovexExOut2007.ini）
    '引数：なし
    '戻値：True - 読込成功
    '　　　False -読込失敗（ini ファイルがない）
    '----------------------------------------------------------------------------------------------------
    Public Function ReadFenvovexExOut2007IniFile() As Boolean
        Dim szFnameSjis As String
        Dim szWork As String = ""

        '■inifile
        szFnameSjis = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szFnameSjis)
        szFnameSjis = szFnameSjis & "FenvovexExOut2007.ini"
        ' When the ini file is absent it returns False before touching any setting, so every
        ' setting keeps its earlier value and the caller decides whether to go on.
        If System.IO.File.Exists(szFnameSjis) = False Then
            ReadFenvovexExOut2007IniFile = False
            Exit Function
        End If

        ' Flags accept only the exact strings True or False. All User falls back to True and Kani
        ' to False when the key is missing or holds anything else, such as "true" or "1".
        bgAllUser = GetPrivateProfileBool("Env", "All User", True, szFnameSjis)
        bgKani = GetPrivateProfileBool("Env", "Kani", False, szFnameSjis)
        '■エクセルファイルフォルダ
        GetPrivateProfileString("Env", "ExcelFolder", szgExcelFolder, szFnameSjis)

        '■決算、期末日、期末GEM、申請日、大臣知事コード・許可番号
        GetPrivateProfileString("Env", "kessan", szgKessan, szFnameSjis)
        GetPrivateProfileString("Env", "kimatubi", szgKimatubi, szFnameSjis)
        GetPrivateProfileString("Env", "kimatuGEM", szgKimatuGEM, szFnameSjis)
        GetPrivateProfileString("Env", "sinseibi", szgSinseibi, szFnameSjis)
        GetPrivateProfileString("Env", "daijinTijiCodeKyokaNo", szgDaijinTijiCodeKyokaNo, szFnameSjis)

        '■会社名、住所、代表者名
        GetPrivateProfileString("Env", "Corp", szgCorp, szFnameSjis)
        GetPrivateProfileString("Env", "Adr", szgAdr, szFnameSjis)
        GetPrivateProfileString("Env", "DaiName", szgDaiName, szFnameSjis)

        '■整備局コード
        GetPrivateProfileString("Env", "iSeibikyoku", szWork, szFnameSjis)
        ' A missing key leaves szWork as "", which IsNumeric rejects, so both a missing and a
        ' non-numeric value fall back to SEIBIKYOKU_TODO.
        If IsNumeric(szWork) Then
            igSeibikyoku = CInt(szWork)
        Else
            igSeibikyoku = SEIBIKYOKU_TODO
        End If

        '■法人No
        GetPrivateProfileString("Env", "HojinNo", szgHojinNo, szFnameSjis)

        '■東北ISOファイルへの出力に必要な　項目
        GetPrivateProfileString("Env", "Todo", szgTodo, szFnameSjis)

        '■エクセルシート名
        GetPrivateProfileString("Env", "Sheet", szgSheet, szFnameSjis)
        GetPrivateProfileString("Env", "SheetXml", szgSheetXml, szFnameSjis)

        '■xml ファイルフォルダ
        GetPrivateProfileString("Env", "XmlFolder", szgXmlFolder, szFnameSjis)
        ' It goes through AppendBackslash in the same way as the temporary folder at the top,
        ' where a file name is then appended directly.
        ModFolder.AppendBackslash(szgXmlFolder)
        '■xml ファイル名
        GetPrivateProfileString("Env", "XmlFname", szgXmlFname, szFnameSjis)
        GetPrivateProfileString("Env", "XmlFnameSrc", szgXmlFnameSrc, szFnameSjis)
        GetPrivateProfileString("Env", "XmlFnameDst", szgXmlFnameDst, szFnameSjis)

        '■元にする、経審エクセルファイル
        GetPrivateProfileString("Env", "szExcelSrcFname", szgSrcFullPath, szFnameSjis)

        '■開始年度
        szWork = ""
        GetPrivateProfileString("Env", "KaiseiNendo", szWork, szFnameSjis)
        If IsNumeric(szWork) Then
            igKaiseiNendo = CInt(szWork)
        Else
            igKaiseiNendo = KAISEINENDO_H27
        End If

        ' The extension follows the source workbook, so a source path ending in Book.xlsm yields
        ' ".xlsm". With no source path configured, ".xlsx" is assumed.
        If szgSrcFullPath.Length > 0 Then
            szgExt = System.IO.Path.GetExtension(szgSrcFullPath)
        Else
            szgExt = ".xlsx"
        End If

        '■書き込み先、経審エクセルファイル名（２桁の出力先の年度まで決まることがわかった時点で、メインフォームでセットする）
        GetPrivateProfileString("Env", "ExcelDstFname", szgExcelDstFname, szFnameSjis)

        ReadFenvovexExOut2007IniFile = True

    End Function

    '----------------------------------------------------------------------------------------------------
    '機能：指定された項目の値を取得する
    '引数：szSection - 項目
    '　　　szKey - 項目の中のキー
    '　　　bDef - ない場合のデフォルト値
    '　　　szIniFname - ini ファイル名
    '戻値：項目の値（Bool型）
    '----------------------------------------------------------------------------------------------------
    Private Function GetPrivateProfileBool(ByVal szSection As String,
                                           ByVal szKey As String,
                                           ByVal bDef As Boolean,
                                           ByVal szIniFname As String) As Boolean
        ' 戻り値
        Dim szRet As String = ""
        ' szRet starts empty, so a missing key falls through to bDef. "Kani=False" returns False
        ' even when bDef is True, while "Kani=FALSE" returns bDef because both compares are exact.
        GetPrivateProfileString(szSection, szKey, szRet, szIniFname)

        If szRet = "True" Then
            GetPrivateProfileBool = True
        ElseIf szRet = "False" Then
            GetPrivateProfileBool = False
        Else
            GetPrivateProfileBool = bDef
        End If

    End Function

    '----------------------------------------------------------------------------------------------------
    '機能：指定された項目の値を取得する
    '引数：szSection - 項目
    '　　　szKey - 項目の中のキー
    '　　　iDef - ない場合のデフォルト値
    '　　　szIniFname - ini ファイル名
    '戻値：項目の値（Integer型）
    '----------------------------------------------------------------------------------------------------
    Private Function GetPrivateProfileInt(ByVal szSection As String,
                                          ByVal szKey As String,
                                          ByVal iDef As Integer,
                                          ByVal szIniFname As String) As Integer
        Dim szRet As String = ""
        GetPrivateProfileString(szSection, szKey, szRet, szIniFname)

        ' IsNumeric accepts decimals and CInt then rounds, so "3.6" returns 4, while "abc" or a
        ' missing key returns iDef.
        If IsNumeric(szRet) Then
            GetPrivateProfileInt = CInt(szRet)
        Else
            GetPrivateProfileInt = iDef
        End If

    End Function


    ''' <summary>
    ''' Reads the file as Shift_JIS and looks for the first line that equals "[section]" exactly.
    ''' The key lines after it are searched until a line starting with "[" or the end of the file.
    ''' szRet is assigned only on a match, so the caller's initial value acts as the default.
    ''' </summary>
    Public Sub GetPrivateProfileString(ByVal szSection As String,
                                              ByVal szKey As String,
                                              ByRef szRet As String,
                                              ByVal szIniFname As String)
        ' 戻り値
        Dim strSections2() As String
        Dim sr As System.IO.StreamReader
        Dim objEncoding As System.Text.Encoding

        ' The same shift_jis encoding is used by both write routines below, so Japanese values
        ' written there are read back unchanged.
        objEncoding = System.Text.Encoding.GetEncoding("shift_jis")
        sr = New System.IO.StreamReader(szIniFname, objEncoding)

        Dim strReadLine As String
        strReadLine = sr.ReadLine()

        Do Until strReadLine Is Nothing

            ' InStr is only a quick filter. The StrComp below requires the whole line to equal
            ' "[section]", so "[EnvX]", or "[Env]" with trailing spaces, is not treated as the
            ' section.
            If InStr(strReadLine, szSection) > 0 Then

                Dim tmpRead As String = "[" & szSection & "]"
                If StrComp(strReadLine, tmpRead) = 0 Then

                    strReadLine = sr.ReadLine()

                    ' A header on the last line means the section has no keys, and the caller's
                    ' value is kept.
                    If strReadLine Is Nothing Then
                        Exit Do
                    End If

                    Do
                        ' Neither side of the split is trimmed, so a line "Kani = True" has the
                        ' key "Kani " and does not match "Kani".
                        strSections2 = strReadLine.Split("=")

                        If StrComp(strSections2(0), szKey) = 0 Then
                            szRet = strSections2(1)
                            sr.Close()
                            Exit Sub
                        End If

                        strReadLine = sr.ReadLine()

                        If strReadLine Is Nothing Then
                            Exit Do
                        End If

                        If strReadLine.StartsWith("[") Then
                            Exit Do
                        End If
                    Loop

                    ' The search stops after the first matching header's block even when the key
                    ' was not found, so a later repeat of the same section is never searched.
                    Exit Do
                End If
            End If

            strReadLine = sr.ReadLine()

        Loop

        sr.Close()

    End Sub

    Public Sub WritePrivateProfileString(ByVal szSection As String,
                                             ByVal szKey As String,
                                             ByVal szVal As String,
                                             ByVal szIniFname As String)
        ' With append set to False, the whole file is replaced by this single section header and
        ' key, and any earlier contents are lost.
        Dim sw As New System.IO.StreamWriter(szIniFname, False, System.Text.Encoding.GetEncoding("shift_jis"))

        Try
            sw.WriteLine("[" & szSection & "]")
            sw.WriteLine(szKey & "=" & szVal)
        Finally
            sw.Close()
        End Try

    End Sub

    Public Sub WritePrivateProfileStringAppend(ByVal szSection As String,
                                         ByVal szKey As String,
                                         ByVal szVal As String,
                                         ByVal szIniFname As String)
        ' Append mode adds only a key line with no header, so the key lands in whichever section
        ' the file ends with, normally the one just written by WritePrivateProfileString.
        Dim sw As New System.IO.StreamWriter(szIniFname, True, System.Text.Encoding.GetEncoding("shift_jis"))

        Try
            sw.WriteLine(szKey & "=" & szVal)
        Finally
            sw.Close()
        End Try

    End Sub

End Module
