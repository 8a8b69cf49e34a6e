' Keeps per-estimate font settings in step between the SQL database and two ini files for each ID.
' Syncing is done by FntCnv.exe: CreateFntCnvIniFile first writes connection and ID entries to
' FntCnv.ini in the temp folder, then the process is started with "Get" or "Set" and waited on.
' The query and update methods each map a font ID constant to a tblMeisaiTmp column name in their
' own Select Case. PackFontInf and UnpackFontInf convert between separate font fields and one
' comma-separated string.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Module ModFont
	
	''' <summary>
	''' UnpackFontInf clamps a parsed size into FONTSIZEMIN..FONTSIZEMAX, so a size of 3 becomes 5
	''' and a size of 55 becomes 40.
	''' </summary>
	Public Const FONTSIZEMIN As Integer = 5
	Public Const FONTSIZEMAX As Integer = 40
	Public Const FONTSIZEDEF As Integer = 10
    ''' <summary>
    ''' UnpackFontInf substitutes this name when the packed name field is empty.
    ''' </summary>
    Public Const cgDefFontName As String = "ＭＳ Ｐ明朝"

	''' <summary>
	''' IDs 0 to 6 choose the column in three separate Select Case blocks, so a new ID must be added
	''' to all three.
	''' </summary>
	Public Const FNTMEIID_MEISHO As Integer = 0
	Public Const FNTMEIID_KIKAKU As Integer = 1
	Public Const FNTMEIID_UNIT As Integer = 2
	Public Const FNTMEIID_NUM As Integer = 3
	Public Const FNTMEIID_TANKA As Integer = 4
	Public Const FNTMEIID_KINGAKU As Integer = 5
	Public Const FNTMEIID_BIKO As Integer = 6

    ''' <summary>
    ''' Copies both the fntHyo and fntMei files from one ID to another. File.Copy without an
    ''' overwrite flag throws if the destination already exists or the source is missing. If the
    ''' first copy throws, the second is never attempted.
    ''' </summary>
    Public Sub CopyFontIniFile(ByVal iMitIDSrc As Integer, ByVal iMitIDDst As Integer)

        Dim szFntIniSrc As String = GetFntHyoIniFname(iMitIDSrc)
        Dim szFntIniDst As String = GetFntHyoIniFname(iMitIDDst)

        System.IO.File.Copy(szFntIniSrc, szFntIniDst)

        szFntIniSrc = GetFntMeiIniFname(iMitIDSrc)
        szFntIniDst = GetFntMeiIniFname(iMitIDDst)

        System.IO.File.Copy(szFntIniSrc, szFntIniDst)
    End Sub

	''SQLサーバから取得して，フォントini作成
    Public Sub CreateFntIniFileFromSqlData(ByVal iMitIDSrc As Integer)

        ' The same ID is passed as both source and destination, so FntCnv.ini names one estimate
        ' for both keys.
        CreateFntCnvIniFile(iMitIDSrc, iMitIDSrc)

        Using p As New System.Diagnostics.Process
        p.StartInfo.FileName = "FntCnv.exe"

        ' bgSuper picks the argument prefix, "MIT" or "SUP". "Get" directs FntCnv.exe to read from
        ' SQL into the ini files.
        If bgSuper = False Then
            p.StartInfo.Arguments = "MIT,Get"
        Else
            p.StartInfo.Arguments = "SUP,Get"
        End If

        ' WaitForExit follows Start, so FntCnv.exe has finished its work
        ' when this Sub returns.
        p.Start()
        p.WaitForExit()
        End Using

    End Sub

    ''' <summary>
    ''' The reverse of CreateFntIniFileFromSqlData: it writes FntCnv.ini, then runs FntCnv.exe with
    ''' "Set" and blocks until the process exits.
    ''' </summary>
    Public Sub UpdateFontSqlDataFromIniFile(ByVal iMitIDDst As Integer)

        CreateFntCnvIniFile(iMitIDDst, iMitIDDst)

        Using p As New System.Diagnostics.Process
        p.StartInfo.FileName = "FntCnv.exe"

        If bgSuper = False Then
            p.StartInfo.Arguments = "MIT,Set"
        Else
            p.StartInfo.Arguments = "SUP,Set"
        End If

        p.Start()
        p.WaitForExit()
        End Using

    End Sub

    ''' <summary>
    ''' FntCnv.ini is rewritten on every call, so it always reflects the current globals and IDs.
    ''' ReadMitMeisaiIniFile must already have loaded szgLocalInstance, szgRemoteServer,
    ''' szgRemoteInstance and szgPassword.
    ''' </summary>
    Private Sub CreateFntCnvIniFile(ByVal iMitIDSrc As Integer, ByVal iMitIDDst As Integer)
        Dim szFntCnvIniFName As String = ""
        szFntCnvIniFName = GetTmpFolder()
        AppendBackslash(szFntCnvIniFName)
        szFntCnvIniFName = szFntCnvIniFName + "FntCnv.ini"

        WritePrivateProfileString("Env", "ServerName", ModDataBase.GetHostName(), szFntCnvIniFName)
        WritePrivateProfileString("Env", "SQL Instance", ModDataBase.szgLocalInstance, szFntCnvIniFName)
        ' Boolean.ToString writes "True" or "False".
        WritePrivateProfileString("Env", "Server", bgServer.ToString, szFntCnvIniFName)
        WritePrivateProfileString("Env", "RemoteServer", szgRemoteServer, szFntCnvIniFName)
        WritePrivateProfileString("Env", "RemoteInstance", szgRemoteInstance, szFntCnvIniFName)
        WritePrivateProfileString("Env", "UserName", "sa", szFntCnvIniFName)
        WritePrivateProfileString("Env", "Password", szgPassword, szFntCnvIniFName)
        WritePrivateProfileString("Env", "MitIDSrc", iMitIDSrc.ToString, szFntCnvIniFName)
        WritePrivateProfileString("Env", "MitIDDst", iMitIDDst.ToString, szFntCnvIniFName)
    End Sub

    ''' <summary>
    ''' Returns True only when the row's FontSetInd equals -1. A missing row shows a message and
    ''' returns False. Any exception, including a connection failure, returns False without a
    ''' message.
    ''' </summary>
    Public Function GetFontSetInd(ByVal iMitID As Integer) As Boolean
        Try
            Dim szSQL As String = "SELECT FontSetInd FROM t_Mitumori WHERE ID = " & iMitID
            Using cnSql As New SqlConnection(ModDataBase.GetCnStringMitumori(bgServer))
            Dim cmSql As New SqlCommand(szSQL, cnSql)

            cnSql.Open()
            Using mySqlDataReader As SqlDataReader = cmSql.ExecuteReader()

            If mySqlDataReader.Read = False Then
                MsgBox("GetFontSetInd() error", MsgBoxStyle.Information)
                GetFontSetInd = False
            Else
                ' With Option Strict Off, the column's Object value is compared late-bound with
                ' -1.
                If mySqlDataReader.Item("FontSetInd") = -1 Then
                    GetFontSetInd = True
                Else
                    GetFontSetInd = False
                End If
            End If
            mySqlDataReader.Close()
            End Using
            cnSql.Close()
            End Using
        Catch ex As Exception
            GetFontSetInd = False
        End Try
    End Function

    ''' <summary>
    ''' Reads one font column of the tblMeisaiTmp row with the given ID. The connection string
    ''' always uses GetCnStringMitumori(True), whatever bgServer is. For an unknown font ID, the
    ''' message is shown and szFontInfo stays empty, so the query fails and the Catch returns "".
    ''' </summary>
    Public Function GetFontInfoMeisaiFromSqlData(ByVal iMeisaiID As Integer, ByVal iFontID As Integer) As String
        Dim szFontInfo As String = ""

        Select Case iFontID
            Case FNTMEIID_MEISHO : szFontInfo = "MeishoFont"
            Case FNTMEIID_KIKAKU : szFontInfo = "KikakuFont"
            Case FNTMEIID_UNIT : szFontInfo = "UnitFont"
            Case FNTMEIID_NUM : szFontInfo = "MitNumFont"
            Case FNTMEIID_TANKA : szFontInfo = "MitTankaFont"
            Case FNTMEIID_KINGAKU : szFontInfo = "MitKingakuFont"
            Case FNTMEIID_BIKO : szFontInfo = "TekiyoFont"
            Case Else : MsgBox("GetFontInfoMeisaiFromSqlData() error", MsgBoxStyle.Information)
        End Select

        Try
            Dim szSQL As String = "SELECT " & szFontInfo & " AS FontInfo FROM tblMeisaiTmp WHERE ID = " & iMeisaiID
            Using cnSql As New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            Dim cmSql As New SqlCommand(szSQL, cnSql)

            cnSql.Open()
            Using mySqlDataReader As SqlDataReader = cmSql.ExecuteReader()

            If mySqlDataReader.Read = False Then
                MsgBox("GetFontInfoMeisaiFromSqlData() error", MsgBoxStyle.Information)
                GetFontInfoMeisaiFromSqlData = ""
            Else
                ' A DBNull column value cannot be converted to String, so it lands in the Catch
                ' and the function returns "".
                GetFontInfoMeisaiFromSqlData = mySqlDataReader.Item("FontInfo")
            End If
            mySqlDataReader.Close()
            End Using
            cnSql.Close()
            End Using
        Catch ex As Exception
            GetFontInfoMeisaiFromSqlData = ""
        End Try
    End Function

    ''' <summary>
    ''' Joins the five fields with commas. For example, ("X","太字","12","中央",True) gives
    ''' "X,太字,12,中央,True". Nothing is escaped, so a comma inside any field shifts the fields when
    ''' the string is unpacked.
    ''' </summary>
    Public Sub PackFontInf(ByVal szFontName As String, ByVal szStyle As String, ByVal szSize As String, ByVal szAlign As String, ByVal bSameFontSetting As Boolean, ByRef szFontData As String)
        Dim szSameFontSetting As String
        If bSameFontSetting Then
            szSameFontSetting = "True"
        Else
            szSameFontSetting = "False"
        End If
        szFontData = szFontName & "," & szStyle & "," & szSize & "," & szAlign & "," & szSameFontSetting
    End Sub

    ''' <summary>
    ''' Scans for four commas in turn and fills each ByRef output as it goes. It returns False as
    ''' soon as a comma is missing, leaving the earlier outputs set and the later ones untouched. An
    ''' empty or invalid field falls back to a default instead of failing.
    ''' </summary>
    Public Function UnpackFontInf(ByVal sFontData As String, ByRef szFontName As String, ByRef szStyle As String, ByRef szSize As String, ByRef szAlign As String, ByRef bSameFontSetting As Boolean) As Boolean
        Dim iLen As Integer
        Dim iStartPos As Integer
        Dim iNextStartPos As Integer
        Dim iSize As Integer
        Dim szTmp As String

        iLen = Len(sFontData)
        ' When no comma is found, the For loop leaves iStartPos at iLen + 1, which is what the
        ' test below detects.
        For iStartPos = 1 To iLen
            If StrComp(",", Mid(sFontData, iStartPos, 1)) = 0 Then Exit For
        Next
        If iStartPos > iLen Then
            UnpackFontInf = False
            Exit Function
        End If
        If iStartPos > 1 Then
            szFontName = Left(sFontData, iStartPos - 1)
        Else
            szFontName = cgDefFontName
        End If
        iNextStartPos = iStartPos + 1

        iLen = Len(sFontData)
        For iStartPos = iNextStartPos To iLen
            If StrComp(",", Mid(sFontData, iStartPos, 1)) = 0 Then Exit For
        Next
        If iStartPos > iLen Then
            UnpackFontInf = False
            Exit Function
        End If
        If iStartPos > iNextStartPos Then
            szTmp = Mid(sFontData, iNextStartPos, iStartPos - iNextStartPos)
        Else
            szTmp = "標準"
        End If
        ' Only "標準" and "太字" are kept as styles; any other text becomes "標準".
        Select Case szTmp
            Case "標準", "太字" : szStyle = szTmp
            Case Else : szStyle = "標準"
        End Select
        iNextStartPos = iStartPos + 1

        iLen = Len(sFontData)
        For iStartPos = iNextStartPos To iLen
            If StrComp(",", Mid(sFontData, iStartPos, 1)) = 0 Then Exit For
        Next
        If iStartPos > iLen Then
            UnpackFontInf = False
            Exit Function
        End If
        ' When the size field is empty, szTmp still holds the style text. That text is not
        ' numeric, so the size becomes 11.
        If iStartPos > iNextStartPos Then
            szTmp = Mid(sFontData, iNextStartPos, iStartPos - iNextStartPos)
        End If
        If IsNumeric(szTmp) = True Then
            ' The conversion to Long rounds fractional text, so "12.6" becomes 13 before the range
            ' clamp.
            iSize = CType(szTmp, Long)
        Else
            iSize = 11
        End If
        ' For example, a parsed size of 2 becomes FONTSIZEMIN (5), and 11 passes through
        ' unchanged.
        If iSize < FONTSIZEMIN Then
            iSize = FONTSIZEMIN
        ElseIf iSize > FONTSIZEMAX Then
            iSize = FONTSIZEMAX
        End If
        szSize = CStr(iSize)
        iNextStartPos = iStartPos + 1

        iLen = Len(sFontData)
        For iStartPos = iNextStartPos To iLen
            If StrComp(",", Mid(sFontData, iStartPos, 1)) = 0 Then Exit For
        Next
        If iStartPos > iLen Then
            UnpackFontInf = False
            Exit Function
        End If
        ' When the alignment field is empty, szTmp keeps the previous field's text, which is not
        ' an alignment value, so the result is "左寄せ".
        If iStartPos > iNextStartPos Then
            szTmp = Mid(sFontData, iNextStartPos, iStartPos - iNextStartPos)
        End If
        Select Case szTmp
            Case "左寄せ", "中央", "右寄せ" : szAlign = szTmp
            Case Else : szAlign = "左寄せ"
        End Select
        iNextStartPos = iStartPos + 1

        ' The last field is taken only when at least two characters follow the fourth comma.
        ' Everything after that comma is taken, including any further commas.
        If Len(sFontData) > iNextStartPos Then
            szTmp = Right(sFontData, Len(sFontData) - iNextStartPos + 1)
        End If
        ' Only an exact "True" sets the flag; anything else, including "true", gives False.
        Select Case szTmp
            Case "True" : bSameFontSetting = True
            Case "False" : bSameFontSetting = False
            Case Else : bSameFontSetting = False
        End Select
        UnpackFontInf = True
    End Function

    ''' <summary>
    ''' Sets one font column on every tblMeisaiTmp row whose MitID matches. The font data goes in as
    ''' a parameter, and Nothing is stored as "". Any failure shows one message and leaves the rows
    ''' unchanged only if the UPDATE itself did not run.
    ''' </summary>
    Public Sub UpdatFontSettingMeisaiAll(ByVal iMitID As Integer, ByVal iFontID As Integer, ByVal szFontData As String, ByVal bKaiso As Boolean)
        Dim szFontInfo As String = ""
        Select Case iFontID
            Case FNTMEIID_MEISHO : szFontInfo = "MeishoFont"
            Case FNTMEIID_KIKAKU : szFontInfo = "KikakuFont"
            Case FNTMEIID_UNIT : szFontInfo = "UnitFont"
            Case FNTMEIID_NUM : szFontInfo = "MitNumFont"
            Case FNTMEIID_TANKA : szFontInfo = "MitTankaFont"
            Case FNTMEIID_KINGAKU : szFontInfo = "MitKingakuFont"
            Case FNTMEIID_BIKO : szFontInfo = "TekiyoFont"
            Case Else : MsgBox("GetFontInfoMeisaiFromSqlDataAll() error", MsgBoxStyle.Information)
        End Select

        Dim szSql As String = "UPDATE tblMeisaiTmp SET " & szFontInfo & " = @FontData WHERE MitID = " & iMitID
        Try
            Using cnSql As New SqlConnection(GetCnStringMitumori(True))
            Dim cmSql As New SqlCommand(szSql, cnSql)
            cmSql.Parameters.AddWithValue("@FontData", If(szFontData, ""))
            cnSql.Open()
            cmSql.ExecuteNonQuery()
            cnSql.Close()
            End Using
        Catch ex As Exception
            MsgBox("ﾌｫﾝﾄ更新に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same as UpdatFontSettingMeisaiAll, but it updates the single row whose ID matches iMeisaiID.
    ''' </summary>
    Public Sub UpdatFontSettingMeisai(ByVal iMeisaiID As Integer, ByVal iFontID As Integer, ByVal szFontData As String)
        Dim szFontInfo As String = ""
        Select Case iFontID
            Case FNTMEIID_MEISHO : szFontInfo = "MeishoFont"
            Case FNTMEIID_KIKAKU : szFontInfo = "KikakuFont"
            Case FNTMEIID_UNIT : szFontInfo = "UnitFont"
            Case FNTMEIID_NUM : szFontInfo = "MitNumFont"
            Case FNTMEIID_TANKA : szFontInfo = "MitTankaFont"
            Case FNTMEIID_KINGAKU : szFontInfo = "MitKingakuFont"
            Case FNTMEIID_BIKO : szFontInfo = "TekiyoFont"
            Case Else : MsgBox("UpdatFontSettingMeisai() error", MsgBoxStyle.Information)
        End Select

        Dim szSql As String = "UPDATE tblMeisaiTmp SET " & szFontInfo & " = @FontData WHERE ID = " & iMeisaiID
        Try
            Using cnSql As New SqlConnection(GetCnStringMitumori(True))
            Dim cmSql As New SqlCommand(szSql, cnSql)
            cmSql.Parameters.AddWithValue("@FontData", If(szFontData, ""))
            cnSql.Open()
            cmSql.ExecuteNonQuery()
            cnSql.Close()
            End Using
        Catch ex As Exception
            MsgBox("ﾌｫﾝﾄ更新に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds the path from GetTmpMitMeisaiFolder, a backslash, "fntHyo", the ID and ".ini". For
    ''' example, ID 25 gives "...\fntHyo25.ini". CopyFontIniFile relies on this name.
    ''' </summary>
    Public Function GetFntHyoIniFname(ByVal iMitID As Integer) As String
        Dim szIniFileFName As String = GetTmpMitMeisaiFolder()
        AppendBackslash(szIniFileFName)
        Dim szTmp As String = Trim(iMitID.ToString)
        szIniFileFName = szIniFileFName & "fntHyo" & szTmp & ".ini"
        GetFntHyoIniFname = szIniFileFName
    End Function

    ''' <summary>
    ''' Same pattern as GetFntHyoIniFname, with the prefix "fntMei". For example, ID 25 gives
    ''' "...\fntMei25.ini".
    ''' </summary>
    Public Function GetFntMeiIniFname(ByVal iMitID As Integer) As String
        Dim szIniFileFName As String = GetTmpMitMeisaiFolder()
        AppendBackslash(szIniFileFName)
        Dim szTmp As String = Trim(iMitID.ToString)
        szIniFileFName = szIniFileFName & "fntMei" & szTmp & ".ini"
        GetFntMeiIniFname = szIniFileFName
    End Function

End Module
