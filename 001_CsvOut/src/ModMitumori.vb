' Exports one estimate to a CSV file. Settings come from CsvOut.ini in the temp folder, including
' the record id, server choice and output path. The t_Mitumori header row is loaded into the
' module-level fields below. CsvOutHyosi then writes those fields as "label","value" lines,
' creating or truncating the file, and ReadCsvOutMeisai appends one line per t_MitMeisai detail
' row. The calls must run in that order, because the header step fills the fields that the writer
' reads. The bHyosiError flag lets a failed header read stop the export before anything is
' written.
Option Strict Off
Option Explicit On
Module ModMitumori
	
	''' <summary>
	''' These fields carry header values from ReadSqlDataHyosi to CsvOutHyosi. If no row is found
	''' they keep their empty initial values or whatever an earlier call in the same process left.
	''' </summary>
	Private szMitDate As String = ""
	Private szSeiDate As String = ""
	Private szFileInfo As String = ""
	Private szMitNo As String = ""
	Private szAtena As String = ""
	Private szKeisho As String = ""
	Private szKenmei As String = ""
	Private szBasho As String = ""
	Private szNoki As String = ""
	Private szYuko As String = ""
	Private szJyoken As String = ""
	Private szBiko As String = ""
	Private szCorp As String = ""
	Private szEigyo As String = ""
	Private szYubin As String = ""
	Private szAdr As String = ""
	Private szTel As String = ""
	Private szFax As String = ""
	Private szUrl As String = ""
	Private szEmail As String = ""
	Private szTanto As String = ""
	Private szTantoTel As String = ""
	Private szTantoFax As String = ""
	Private szTantoEmail As String = ""
	Private szKoza1 As String = ""
	Private szKoza2 As String = ""
	Private szKoza3 As String = ""
	Private szKoza4 As String = ""
	Private szKoza5 As String = ""
	Private szKoza6 As String = ""
	Private szSeiyaku As String = ""
	Private szSeikyu As String = ""
	Private szKoji As String = ""
	Private szTaxKubun As String = ""
	Private szTaxRate As String = ""
	Private szTaxDecimal As String = ""
	Private szHasuDecimal As String = ""
	Private szMeishokikaku As String = ""
	Private cgMenseki As String = ""
	''' <summary>
	''' Written by string concatenation, so it appears in the CSV as "True" or "False", not "1"/"0".
	''' </summary>
	Private bgRowNoAuto As Boolean = False
	''' <summary>
	''' igRowNoFmt0 to igRowNoFmt5 are loaded from columns RowNo1 to RowNo6, so each index is one
	''' lower than its column number.
	''' </summary>
	Private igRowNoFmt0 As Integer = 0
	Private igRowNoFmt1 As Integer = 0
	Private igRowNoFmt2 As Integer = 0
	Private igRowNoFmt3 As Integer = 0
	Private igRowNoFmt4 As Integer = 0
	Private igRowNoFmt5 As Integer = 0
	''' <summary>
	''' Cleared at the start of ReadSqlDataHyosi and set only in its Catch block; csvOutMitumori
	''' reads it to decide whether to write anything.
	''' </summary>
	Private bHyosiError As Boolean = False
	
    ''' <summary>
    ''' The ini file must be read first, since it sets bgServer, igMitID and szgCsvFname, which
    ''' every later step uses.
    ''' </summary>
    Public Sub csvOutMitumori()
        ReadMitCsvOutIniFile()

        Dim szCsvFname As String
        szCsvFname = szgCsvFname
        ' A missing ini file exits before szgCsvFname is set, so the check runs on whatever that
        ' global already held; an empty name shows a message and writes nothing.
        If String.IsNullOrEmpty(szCsvFname) Then
            MsgBox("csvOutMitumori() Error", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Finding no matching row is not an error here, so the header is still written, using the
        ' old or empty field values.
        ReadSqlDataHyosi(igMitID)
        If bHyosiError Then Exit Sub
        ' The header must come before the detail lines: CsvOutHyosi opens the file with append
        ' off, so running it later would erase the detail lines.
        CsvOutHyosi(szCsvFname)
        ReadCsvOutMeisai(igMitID, szCsvFname)

    End Sub

	''' <summary>
	''' Appends one fully quoted line per detail row of the estimate. The first column is a running
	''' counter formatted as four digits (the third row becomes "0003"), not the stored No value.
	''' </summary>
	Private Sub ReadCsvOutMeisai(ByVal iMitID As Integer, ByVal szCsvFname As String)
		
		Dim szText As String = ""
        Dim Meisho = ""
        Dim Kikaku = ""
        Dim Unit = ""
        Dim MitNum = ""
        Dim MitTanka = ""
        Dim GenNum = ""
        Dim GenTanka = ""
        Dim Tekiyo = ""
        Dim Align = ""
        Dim Format = ""
        Dim Category = ""
        Dim RomuMitTanka = ""
        Dim RomuGenTanka = ""
        Dim RomuMitBugake = ""
        Dim RomuGenBugake = ""
        Dim RomuAddMitTanka = ""
        Dim RomuAddGenTanka = ""
        Dim RomuAddMitBugake = ""
        Dim RomuAddGenBugake = ""
		Dim No As Integer
		Dim szSQL As String
		Dim Cn As SqlClient.SqlConnection
		Dim Cm As SqlClient.SqlCommand
		Dim Dr As SqlClient.SqlDataReader
		Dim sw As IO.StreamWriter		'書き込みファイル
		
		' ORDER BY No sets the output order; gaps or odd values in No do not affect the counter,
		' which always runs 0001, 0002, and so on.
		szSQL = "SELECT * FROM t_MitMeisai WHERE MitID=" & iMitID & " ORDER BY No"
		
        ' Opened in append mode so the header lines already written by CsvOutHyosi stay at the top
        ' of the file.
        sw = New IO.StreamWriter(szCsvFname, True, System.Text.Encoding.UTF8)

		Try
            Cn = New SqlClient.SqlConnection(ModDataBase.GetCnStringMitumori(bgServer))
			Cm = New SqlClient.SqlCommand(szSQL, Cn)
			Cn.Open()
			Dr = Cm.ExecuteReader
			No = 1
			Do While Dr.Read
				
				' NULL text columns become empty strings and a NULL Category becomes "1"; Align
				' and Format are converted without a NULL check, so a NULL there jumps to the
				' Catch block.
				Meisho = CStr(IIf(IsDBNull(Dr.Item("Meisho")), "", Dr.Item("Meisho")))
				Kikaku = CStr(IIf(IsDBNull(Dr.Item("Kikaku")), "", Dr.Item("Kikaku")))
				Unit = CStr(IIf(IsDBNull(Dr.Item("Unit")), "", Dr.Item("Unit")))
				MitNum = CStr(IIf(IsDBNull(Dr.Item("MitNum")), "", Dr.Item("MitNum")))
				MitTanka = CStr(IIf(IsDBNull(Dr.Item("MitTanka")), "", Dr.Item("MitTanka")))
				GenNum = CStr(IIf(IsDBNull(Dr.Item("GenNum")), "", Dr.Item("GenNum")))
				GenTanka = CStr(IIf(IsDBNull(Dr.Item("GenTanka")), "", Dr.Item("GenTanka")))
				Tekiyo = CStr(IIf(IsDBNull(Dr.Item("Tekiyo")), "", Dr.Item("Tekiyo")))
				Align = CStr(Dr.Item("Align"))
				Format = CStr(Dr.Item("Format"))
                Category = CStr(IIf(IsDBNull(Dr.Item("Category")), "1", Dr.Item("Category")))

				' For these four text fields, CR is dropped and LF becomes "<br>", so a row stays
				' on one line; double quotes are doubled for CSV. For example, A"B + CRLF + C
				' becomes A""B<br>C.
				Meisho = Meisho.Replace(vbCr, "").Replace(vbLf, "<br>").Replace("""", """""")
				Kikaku = Kikaku.Replace(vbCr, "").Replace(vbLf, "<br>").Replace("""", """""")
				Unit = Unit.Replace(vbCr, "").Replace(vbLf, "<br>").Replace("""", """""")
				Tekiyo = Tekiyo.Replace(vbCr, "").Replace(vbLf, "<br>").Replace("""", """""")
				
				' The labour columns fall back to "0" instead of an empty string when NULL.
				RomuMitTanka = CStr(IIf(IsDBNull(Dr.Item("RomuMitTanka")), "0", Dr.Item("RomuMitTanka")))
				RomuGenTanka = CStr(IIf(IsDBNull(Dr.Item("RomuGenTanka")), "0", Dr.Item("RomuGenTanka")))
				RomuMitBugake = CStr(IIf(IsDBNull(Dr.Item("RomuMitBugake")), "0", Dr.Item("RomuMitBugake")))
				RomuGenBugake = CStr(IIf(IsDBNull(Dr.Item("RomuGenBugake")), "0", Dr.Item("RomuGenBugake")))
				
				RomuAddMitTanka = CStr(IIf(IsDBNull(Dr.Item("RomuAddMitTanka")), "0", Dr.Item("RomuAddMitTanka")))
				RomuAddGenTanka = CStr(IIf(IsDBNull(Dr.Item("RomuAddGenTanka")), "0", Dr.Item("RomuAddGenTanka")))
				RomuAddMitBugake = CStr(IIf(IsDBNull(Dr.Item("RomuAddMitBugake")), "0", Dr.Item("RomuAddMitBugake")))
				RomuAddGenBugake = CStr(IIf(IsDBNull(Dr.Item("RomuAddGenBugake")), "0", Dr.Item("RomuAddGenBugake")))
				
                ' Column order: counter, Meisho, Kikaku, Unit, MitNum, MitTanka, GenNum, GenTanka,
                ' Tekiyo, Align, Format, Category, then the labour values.
                szText = """" & Strings.Format(No, "0000") & """,""" & Meisho & """,""" & Kikaku & """,""" & Unit & ""","
				szText = szText & """" & MitNum & """,""" & MitTanka & ""","
				szText = szText & """" & GenNum & """,""" & GenTanka & ""","
				szText = szText & """" & Tekiyo & ""","
				szText = szText & """" & Align & ""","
				szText = szText & """" & Format & ""","
				szText = szText & """" & Category & ""","
				' The labour values go in pairs, Tanka before Bugake: Mit before Gen, and the base
				' Romu pairs before the RomuAdd pairs.
				szText = szText & """" & RomuMitTanka & """,""" & RomuMitBugake & ""","
				szText = szText & """" & RomuGenTanka & """,""" & RomuGenBugake & ""","
				szText = szText & """" & RomuAddMitTanka & """,""" & RomuAddMitBugake & ""","
				szText = szText & """" & RomuAddGenTanka & """,""" & RomuAddGenBugake & """"
				sw.WriteLine(szText)
				' The counter goes up only after a line has been written, so it matches the number
				' of lines output.
				No = No + 1
			Loop
			Dr.Close()
			Cn.Close()

        Catch ex As Exception
            ' On any failure the reader, connection and writer are closed and a message is shown.
            ' Lines already written stay in the file, because Close flushes the writer's buffer.
            If Dr IsNot Nothing Then Dr.Close()
            If Cn IsNot Nothing Then Cn.Close()
            sw.Close()
            MsgBox("ReadCsvOutMeisai() Error", MsgBoxStyle.Information)
            Exit Sub
		End Try
		' On the normal path the writer is closed only after the loop, which flushes all detail
		' lines to disk.
		sw.Close()
		
	End Sub

    ''' <summary>
    ''' Loads the single t_Mitumori row with the given ID into the module fields, reading only the
    ''' first row returned. The error flag is reset first so that an earlier failure does not block
    ''' this call.
    ''' </summary>
    Public Sub ReadSqlDataHyosi(ByVal iMitID As Integer)
        Dim szSQL As String
        Dim Cn As SqlClient.SqlConnection
        Dim Cm As SqlClient.SqlCommand
        Dim Dr As SqlClient.SqlDataReader


        szSQL = "SELECT * FROM t_Mitumori WHERE ID=" & iMitID
        bHyosiError = False
        Try
            Cn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Cm = New SqlClient.SqlCommand(szSQL, Cn)
            Cn.Open()
            Dr = Cm.ExecuteReader
            ' When no row matches, no field is touched and bHyosiError stays False.
            If Dr.Read Then

                ' CStr throws on a DBNull value, so a NULL in any column read this way sends
                ' control to the Catch block and flags the error.
                szFileInfo = CStr(Dr.Item("FileInfo"))
                ' The two date columns use ToString instead, so a NULL date becomes an empty
                ' string rather than an error, and non-NULL dates follow the current culture's
                ' format.
                szMitDate = Dr.Item("Date").ToString
                szSeiDate = Dr.Item("dSeikyu").ToString
                cgMenseki = CStr(Dr.Item("Menseki"))
                szMitNo = CStr(Dr.Item("No"))

                szAtena = CStr(Dr.Item("Atena"))
                ' Line breaks are removed entirely from this and the other multi-line header
                ' fields, because each header value must fit on a single CSV line.
                szAtena = szAtena.Replace(vbCr, "").Replace(vbLf, "")

                szKeisho = CStr(Dr.Item("Keisho"))
                szKenmei = CStr(Dr.Item("Kenmei"))
                szBasho = CStr(Dr.Item("Basho"))
                szNoki = CStr(Dr.Item("KojiKikan"))

                szJyoken = CStr(Dr.Item("Jyoken"))
                szJyoken = szJyoken.Replace(vbCr, "").Replace(vbLf, "")

                szYuko = CStr(Dr.Item("YukoKikanStr"))

                szBiko = CStr(Dr.Item("Biko"))
                szBiko = szBiko.Replace(vbCr, "").Replace(vbLf, "")

                szCorp = CStr(Dr.Item("Corp"))
                szCorp = szCorp.Replace(vbCr, "").Replace(vbLf, "")

                szEigyo = CStr(Dr.Item("Eigyosho"))
                szYubin = CStr(Dr.Item("Yubin"))

                szAdr = CStr(Dr.Item("Address"))
                szAdr = szAdr.Replace(vbCr, "").Replace(vbLf, "")

                szTel = CStr(Dr.Item("Tel"))
                szFax = CStr(Dr.Item("Fax"))
                szUrl = CStr(Dr.Item("URL"))
                szEmail = CStr(Dr.Item("Email"))

                szTanto = CStr(Dr.Item("Tanto"))
                szTantoTel = CStr(Dr.Item("TantoTel"))
                szTantoFax = CStr(Dr.Item("TantoFax"))
                szTantoEmail = CStr(Dr.Item("TantoEmail"))

                szKoza1 = CStr(Dr.Item("Koza1"))
                szKoza2 = CStr(Dr.Item("Koza2"))
                szKoza3 = CStr(Dr.Item("Koza3"))
                szKoza4 = CStr(Dr.Item("Koza4"))
                szKoza5 = CStr(Dr.Item("Koza5"))
                szKoza6 = CStr(Dr.Item("Koza6"))

                szSeiyaku = CStr(Dr.Item("Seiyaku"))
                ' The bit columns bSeikyu and Kojiyosiki are stored as the text "1" or "0".
                If CBool(Dr.Item("bSeikyu")) Then
                    szSeikyu = "1"
                Else
                    szSeikyu = "0"
                End If

                If CBool(Dr.Item("Kojiyosiki")) Then
                    szKoji = "1"
                Else
                    szKoji = "0"
                End If

                szTaxKubun = CStr(Dr.Item("TaxKubun"))
                szTaxRate = CStr(Dr.Item("TaxRate"))
                szTaxDecimal = CStr(Dr.Item("TaxDecimal"))
                szHasuDecimal = CStr(Dr.Item("HasuDecimal"))

                szMeishokikaku = CStr(Dr.Item("MeishoKikaku"))

                igRowNoFmt0 = CInt(Dr.Item("RowNo1"))
                igRowNoFmt1 = CInt(Dr.Item("RowNo2"))
                igRowNoFmt2 = CInt(Dr.Item("RowNo3"))
                igRowNoFmt3 = CInt(Dr.Item("RowNo4"))
                igRowNoFmt4 = CInt(Dr.Item("RowNo5"))
                igRowNoFmt5 = CInt(Dr.Item("RowNo6"))

                bgRowNoAuto = CBool(Dr.Item("RowNoAuto"))

            End If

            Dr.Close()
            Cn.Close()
        Catch ex As Exception
            ' Any failure sets bHyosiError, so csvOutMitumori skips writing both the header and
            ' the detail lines.
            If Dr IsNot Nothing Then Dr.Close()
            If Cn IsNot Nothing Then Cn.Close()
            bHyosiError = True
            MsgBox("csvOut() Error", MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Creates or overwrites the file and writes the fixed version line "2.0" first. Then comes one
    ''' "label","value" line per header field, in the fixed sequence coded below.
    ''' </summary>
    Private Sub CsvOutHyosi(ByVal szFname As String)
        Dim sw As IO.StreamWriter
        Dim szText As String
        szText = ""
        ' Append is False, so any earlier content at this path is discarded.
        sw = New IO.StreamWriter(szFname, False, System.Text.Encoding.UTF8)
        szText = """バージョン情報"",""2.0"""
        sw.WriteLine(szText)

        szText = """ファイル情報"",""" & szFileInfo & """"
        sw.WriteLine(szText)

        szText = """見積日"",""" & szMitDate & """"
        sw.WriteLine(szText)

        szText = """請求日"",""" & szSeiDate & """"
        sw.WriteLine(szText)

        szText = """見積番号"",""" & szMitNo & """"
        sw.WriteLine(szText)

        szText = """宛名"",""" & szAtena & """"
        sw.WriteLine(szText)

        szText = """敬称"",""" & szKeisho & """"
        sw.WriteLine(szText)

        szText = """件名"",""" & szKenmei & """"
        sw.WriteLine(szText)

        szText = """場所"",""" & szBasho & """"
        sw.WriteLine(szText)

        szText = """納期"",""" & szNoki & """"
        sw.WriteLine(szText)

        szText = """有効期間"",""" & szYuko & """"
        sw.WriteLine(szText)

        szText = """支払条件"",""" & szJyoken & """"
        sw.WriteLine(szText)

        szText = """備考"",""" & szBiko & """"
        sw.WriteLine(szText)

        szText = """会社名"",""" & szCorp & """"
        sw.WriteLine(szText)

        szText = """営業所"",""" & szEigyo & """"
        sw.WriteLine(szText)

        szText = """郵便"",""" & szYubin & """"
        sw.WriteLine(szText)

        szText = """住所"",""" & szAdr & """"
        sw.WriteLine(szText)

        szText = """TEL"",""" & szTel & """"
        sw.WriteLine(szText)

        szText = """FAX"",""" & szFax & """"
        sw.WriteLine(szText)

        szText = """Url"",""" & szUrl & """"
        sw.WriteLine(szText)

        szText = """Email"",""" & szEmail & """"
        sw.WriteLine(szText)

        szText = """担当"",""" & szTanto & """"
        sw.WriteLine(szText)

        szText = """担当TEL"",""" & szTantoTel & """"
        sw.WriteLine(szText)

        szText = """担当FAX"",""" & szTantoFax & """"
        sw.WriteLine(szText)

        szText = """担当Email"",""" & szTantoEmail & """"
        sw.WriteLine(szText)

        szText = """口座１"",""" & szKoza1 & """"
        sw.WriteLine(szText)

        szText = """口座２"",""" & szKoza2 & """"
        sw.WriteLine(szText)

        szText = """口座３"",""" & szKoza3 & """"
        sw.WriteLine(szText)

        szText = """口座４"",""" & szKoza4 & """"
        sw.WriteLine(szText)

        szText = """口座５"",""" & szKoza5 & """"
        sw.WriteLine(szText)

        szText = """口座６"",""" & szKoza6 & """"
        sw.WriteLine(szText)

        szText = """成約"",""" & szSeiyaku & """"
        sw.WriteLine(szText)

        szText = """請求済"",""" & szSeikyu & """"
        sw.WriteLine(szText)

        szText = """工事"",""" & szKoji & """"
        sw.WriteLine(szText)

        szText = """消費税区分"",""" & szTaxKubun & """"
        sw.WriteLine(szText)

        szText = """消費税率"",""" & szTaxRate & """"
        sw.WriteLine(szText)

        szText = """消費税端数処理"",""" & szTaxDecimal & """"
        sw.WriteLine(szText)

        szText = """その他端数処理"",""" & szHasuDecimal & """"
        sw.WriteLine(szText)

        ' 名称規格
        szText = """名称規格"",""" & szMeishokikaku & """"
        sw.WriteLine(szText)

        ' 面積
        szText = """面積"",""" & cgMenseki & """"
        sw.WriteLine(szText)

        ' The Boolean becomes "True"/"False" through concatenation, unlike the "1"/"0" used for
        ' the bit columns above.
        szText = """行番号自動設定"",""" & bgRowNoAuto & """"
        sw.WriteLine(szText)

        ' Integers are written as plain decimal text.
        szText = """行番号設定0"",""" & igRowNoFmt0 & """"
        sw.WriteLine(szText)

        szText = """行番号設定1"",""" & igRowNoFmt1 & """"
        sw.WriteLine(szText)

        szText = """行番号設定2"",""" & igRowNoFmt2 & """"
        sw.WriteLine(szText)

        szText = """行番号設定3"",""" & igRowNoFmt3 & """"
        sw.WriteLine(szText)

        szText = """行番号設定4"",""" & igRowNoFmt4 & """"
        sw.WriteLine(szText)

        szText = """行番号設定5"",""" & igRowNoFmt5 & """"
        sw.WriteLine(szText)

        ' Closing flushes the header lines and releases the file, so ReadCsvOutMeisai can reopen
        ' it for appending.
        sw.Close()
    End Sub

    ''' <summary>
    ''' Reads the [Env] section of CsvOut.ini in the temp folder into shared globals. One
    ''' 256-character StringBuilder is reused as the output buffer for every string key.
    ''' </summary>
    Private Sub ReadMitCsvOutIniFile()
        Dim szIniFileName = GetTmpFolder()
        Dim szCategory = ""
        Dim SB As New System.Text.StringBuilder
        SB.Capacity = 256
        Dim szStrBuf = ""
        AppendBackslash(szIniFileName)
        szIniFileName = szIniFileName & "CsvOut.ini"
        ' Without the ini file only igMitID is reset to 0; every other global keeps its previous
        ' value.
        If IO.File.Exists(szIniFileName) = False Then
            igMitID = 0
            Exit Sub
        End If
        GetPrivateProfileString("Env", "Category", "MIT", SB, SB.Capacity, szIniFileName)
        szStrBuf = SB.ToString
        If szStrBuf.Length = 0 Then
            szStrBuf = "MIT"
        End If

        ' Server defaults to True when the key is missing.
        bgServer = GetPrivateProfileBool("Env", "Server", True, szIniFileName)
        ' GetPrivateProfileString returns its default only for a missing key, and a key present
        ' with an empty value gives "". The length check therefore makes "k_core2008" the fallback
        ' in both cases.
        GetPrivateProfileString("Env", "LocalInstance", "k_core2008", SB, SB.Capacity, szIniFileName)
        szgLocalInstance = SB.ToString
        If szgLocalInstance.Length = 0 Then
            szgLocalInstance = "k_core2008"
        End If
        ' RemoteServer and Password have no fallback, so an empty value stays empty.
        GetPrivateProfileString("Env", "RemoteServer", "", SB, SB.Capacity, szIniFileName)
        szgRemoteServer = SB.ToString
        GetPrivateProfileString("Env", "RemoteInstance", "k_core2008", SB, SB.Capacity, szIniFileName)
        szgRemoteInstance = SB.ToString
        If szgRemoteInstance.Length = 0 Then
            szgRemoteInstance = "k_core2008"
        End If
        GetPrivateProfileString("Env", "Password", "", SB, SB.Capacity, szIniFileName)
        szgPassword = SB.ToString
        ' A missing MitID key gives 0.
        igMitID = GetPrivateProfileInt("Env", "MitID", 0, szIniFileName)
        ' An empty or missing CsvFname leaves szgCsvFname empty, which makes csvOutMitumori stop
        ' with a message.
        GetPrivateProfileString("Env", "CsvFname", "", SB, SB.Capacity, szIniFileName)
        szgCsvFname = SB.ToString
    End Sub
End Module
