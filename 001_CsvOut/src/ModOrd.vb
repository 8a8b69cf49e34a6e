' Exports every row of t_MasOrder to a CSV file, one quoted line per row. csvOutOrd first runs
' ReadOrdCsvOutIniFile, which loads CsvOut.ini from the temp folder into shared globals such as
' the server flag, instance names, password and output path. It then passes szgCsvFname to
' ReadCsvOutOrd, which connects through GetCnStringMitumori(bgServer) and appends the rows. The
' writer depends on the globals the ini reader sets, so that order matters; with no ini file those
' globals keep whatever they held before.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Data.SqlClient

Module ModOrd

    ''' <summary>
    ''' The ini read must come first, because ReadCsvOutOrd takes its path from szgCsvFname and its
    ''' connection choice from bgServer, and both are set there.
    ''' </summary>
    Sub csvOutOrd()

        '発注CSVOutファイルをセット
        ReadOrdCsvOutIniFile()

        ' szgCsvFname can still be an empty string here if the ini file was absent or CsvFname was
        ' empty; an empty path makes the StreamWriter constructor throw, so only the error message
        ' box appears.
        Call ReadCsvOutOrd(szgCsvFname)

    End Sub
    ''' <summary>
    ''' Writes one line per row in order of No, with each field wrapped in double quotes; the first
    ''' field is a running counter starting at 1, not a database value.
    ''' </summary>
    Private Sub ReadCsvOutOrd(ByVal szCsvFname As String)

        Dim szcsvstr As String = ""
        ' The sznData numbers do not follow the output order: sznData8 (Kensaku) is written third,
        ' and sznData23 (EigyoshoFuri) comes before sznData7 (Eigyosho), so follow the
        ' concatenation below, not the variable numbers, when moving a column.
        Dim sznData1 As String = ""
        Dim sznData2 As String = ""
        Dim sznData3 As String = ""
        Dim sznData4 As String = ""
        Dim sznData5 As String = ""
        Dim sznData6 As String = ""
        Dim sznData7 As String = ""
        Dim sznData8 As String = ""
        Dim sznData9 As String = ""
        Dim sznData10 As String = ""
        Dim sznData11 As String = ""
        Dim sznData12 As String = ""
        Dim sznData13 As String = ""
        Dim sznData14 As String = ""
        Dim sznData15 As String = ""
        Dim sznData16 As String = ""
        Dim sznData17 As String = ""
        Dim sznData18 As String = ""
        Dim sznData19 As String = ""
        Dim sznData20 As String = ""
        Dim sznData21 As String = ""
        Dim sznData22 As String = ""
        Dim sznData23 As String = ""
        Dim szSqlstr01 As String

        szSqlstr01 = "SELECT * FROM t_MasOrder ORDER BY No"

        Dim sw As StreamWriter = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            ' The file is opened in append mode, so each run adds rows after any earlier output,
            ' and the counter restarts at 1, so a file exported twice holds two runs that are each
            ' numbered from 1.
            sw = New StreamWriter(szCsvFname, True, System.Text.Encoding.UTF8)
            cn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cm As New SqlClient.SqlCommand(szSqlstr01, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            Dim nodeNo As Integer = 1 '見出NO
            While dr.Read
                ' IIf evaluates both branches, so dr(...) is read even when the value is DBNull;
                ' with Option Strict Off the chosen Object is converted implicitly to String, so
                ' non-text columns arrive in their string form.
                sznData1 = IIf(IsDBNull(dr("szOrderNo")), "", dr("szOrderNo"))         '1:発注№
                sznData8 = IIf(IsDBNull(dr("Kensaku")), "", dr("Kensaku"))         '検索
                sznData2 = IIf(IsDBNull(dr("NameFuri")), "", dr("NameFuri"))           '2:名称フリガナ
                sznData3 = IIf(IsDBNull(dr("Name")), "", dr("Name"))               '3:名称
                sznData4 = IIf(IsDBNull(dr("Keisho")), "", dr("Keisho"))           '4:敬称
                sznData5 = IIf(IsDBNull(dr("Email")), "", dr("Email"))             '5:メール
                sznData6 = IIf(IsDBNull(dr("szPayJyoken")), "", dr("szPayJyoken")) '6:支払条件
                sznData7 = IIf(IsDBNull(dr("Eigyosho")), "", dr("Eigyosho"))           '営業所
                sznData23 = IIf(IsDBNull(dr("EigyoshoFuri")), "", dr("EigyoshoFuri"))           '営業所フリガナ
                sznData9 = IIf(IsDBNull(dr("Biko")), "", dr("Biko"))               '備考
                sznData10 = IIf(IsDBNull(dr("TantoFuri")), "", dr("TantoFuri"))     '10:担当者フリガナ
                sznData11 = IIf(IsDBNull(dr("TantoName")), "", dr("TantoName"))     '11:担当者名
                sznData12 = IIf(IsDBNull(dr("TantoTel")), "", dr("TantoTel"))       '12:担当者TEL
                sznData13 = IIf(IsDBNull(dr("TantoFax")), "", dr("TantoFax"))       '13:担当者FAX
                sznData14 = IIf(IsDBNull(dr("TantoEmail")), "", dr("TantoEmail"))   '14:担当者email
                sznData15 = IIf(IsDBNull(dr("Yubin1")), "", dr("Yubin1"))           '15:郵便番号１
                sznData16 = IIf(IsDBNull(dr("Adr1")), "", dr("Adr1"))               '16:住所１
                sznData17 = IIf(IsDBNull(dr("Tel1")), "", dr("Tel1"))               '17:電話１
                sznData18 = IIf(IsDBNull(dr("Fax1")), "", dr("Fax1"))               '18:FAX１
                sznData19 = IIf(IsDBNull(dr("Yubin2")), "", dr("Yubin2"))           '19:郵便番号２
                sznData20 = IIf(IsDBNull(dr("Adr2")), "", dr("Adr2"))               '20:住所２
                sznData21 = IIf(IsDBNull(dr("Tel2")), "", dr("Tel2"))               '21:電話２
                sznData22 = IIf(IsDBNull(dr("Fax2")), "", dr("Fax2"))               '22:FAX２

                'データ中の改行を取り除く
                sznData3 = sznData3.Replace(vbCr, "").Replace(vbLf, "")
                ' The name, remarks and both addresses lose CR and LF. The other columns keep
                ' CR and LF.
                sznData9 = sznData9.Replace(vbCr, "").Replace(vbLf, "")
                sznData16 = sznData16.Replace(vbCr, "").Replace(vbLf, "")
                sznData20 = sznData20.Replace(vbCr, "").Replace(vbLf, "")
                ' Doubling each double quote keeps a value inside its enclosing quotes; for
                ' example, the value 10" PIPE is written as "10"" PIPE". Every output column gets
                ' this treatment, sznData23 included.
                sznData1 = sznData1.Replace("""", """""")
                sznData2 = sznData2.Replace("""", """""")
                sznData3 = sznData3.Replace("""", """""")
                sznData4 = sznData4.Replace("""", """""")
                sznData5 = sznData5.Replace("""", """""")
                sznData6 = sznData6.Replace("""", """""")
                sznData7 = sznData7.Replace("""", """""")
                sznData8 = sznData8.Replace("""", """""")
                sznData9 = sznData9.Replace("""", """""")
                sznData10 = sznData10.Replace("""", """""")
                sznData11 = sznData11.Replace("""", """""")
                sznData12 = sznData12.Replace("""", """""")
                sznData13 = sznData13.Replace("""", """""")
                sznData14 = sznData14.Replace("""", """""")
                sznData15 = sznData15.Replace("""", """""")
                sznData16 = sznData16.Replace("""", """""")
                sznData17 = sznData17.Replace("""", """""")
                sznData18 = sznData18.Replace("""", """""")
                sznData19 = sznData19.Replace("""", """""")
                sznData20 = sznData20.Replace("""", """""")
                sznData21 = sznData21.Replace("""", """""")
                sznData22 = sznData22.Replace("""", """""")
                sznData23 = sznData23.Replace("""", """""")

                'csvデータを作成 すべてダブルコーテーションで括る
                szcsvstr = """" & nodeNo.ToString & """,""" _
                    & sznData1 & """,""" _
                    & sznData8 & """,""" _
                    & sznData2 & """,""" _
                    & sznData3 & """,""" _
                    & sznData4 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData5 & """,""" _
                    & sznData6 & """,""" _
                    & sznData23 & """,""" _
                    & sznData7 & """,""" _
                    & sznData9 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData10 & """,""" _
                    & sznData11 & """,""" _
                    & sznData12 & """,""" _
                    & sznData13 & """,""" _
                    & sznData14 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData15 & """,""" _
                    & sznData16 & """,""" _
                    & sznData17 & """,""" _
                    & sznData18 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData19 & """,""" _
                    & sznData20 & """,""" _
                    & sznData21 & """,""" _
                    & sznData22 & """"
                'CSVデータをファイルへ書込む
                sw.WriteLine(szcsvstr)
                'データ№＋１
                nodeNo += 1
            End While
            dr.Close()
            cn.Close()
        Catch ex As Exception
            ' On any failure, the reader, connection and writer are each closed if they were
            ' created, and the sub returns. Rows written before the failure stay in the file,
            ' because closing the writer flushes them.
            MsgBox("ReadCsvOutOrd() Error", MsgBoxStyle.Information)
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
            If sw IsNot Nothing Then sw.Close()
            Exit Sub
        End Try
        ' Reached only on success; closing the writer flushes the buffered lines to the file.
        sw.Close()

    End Sub
    ''' <summary>
    ''' Loads the Env section of CsvOut.ini from the temp folder into shared globals. A missing file
    ''' does not raise an error: the method resets igMitID and returns, leaving every other global
    ''' as it was.
    ''' </summary>
    Private Sub ReadOrdCsvOutIniFile()

        Dim sziniFPath As String = GetTmpFolder()
        Dim szinistr As String = ""
        Dim szinistr1 As New StringBuilder
        Dim szCategory As String = ""

        ' The same 256-character buffer is passed to every read, and each value is copied out with
        ' ToString before the next read reuses the buffer.
        szinistr1.Capacity = 256
        'iniファイル配置フォルダ名の取得とファイル存在チェック
        AppendBackslash(sziniFPath)
        sziniFPath = sziniFPath & "CsvOut.ini"
        If System.IO.File.Exists(sziniFPath) = False Then
            igMitID = 0
            Exit Sub
        End If

        GetPrivateProfileString("Env", "Category", "ORD", szinistr1, szinistr1.Capacity, sziniFPath)
        szCategory = szinistr1.ToString
        If szCategory.Length = 0 Then
            szCategory = "ORD"
        End If

        '認証欄
        bgServer = GetPrivateProfileBool("Env", "Server", True, sziniFPath) 'サーバー保管フラグ取得
        ' For LocalInstance and RemoteInstance, an empty value falls back to the same default as a
        ' missing key; RemoteServer, Password and CsvFname have no fallback and may stay empty.
        GetPrivateProfileString("Env", "LocalInstance", "evbenex2008", szinistr1, szinistr1.Capacity, sziniFPath)
        szgLocalInstance = szinistr1.ToString '管理サーバー・インスタンス名
        If szgLocalInstance.Length = 0 Then
            szgLocalInstance = "evbenex2008"
        End If
        GetPrivateProfileString("Env", "RemoteServer", "", szinistr1, szinistr1.Capacity, sziniFPath)
        szgRemoteServer = szinistr1.ToString
        GetPrivateProfileString("Env", "RemoteInstance", "evbenex2008", szinistr1, szinistr1.Capacity, sziniFPath)
        szgRemoteInstance = szinistr1.ToString        '管理サーバー・インスタンス名
        If szgRemoteInstance.Length = 0 Then
            szgRemoteInstance = "evbenex2008"
        End If
        GetPrivateProfileString("Env", "Password", "", szinistr1, szinistr1.Capacity, sziniFPath)
        szgPassword = szinistr1.ToString                    'パスワード

        'CSVファイル名
        GetPrivateProfileString("Env", "CsvFname", "", szinistr1, szinistr1.Capacity, sziniFPath)
        szgCsvFname = szinistr1.ToString    'CsvOut出力先パス名

    End Sub

End Module
