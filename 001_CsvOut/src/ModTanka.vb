' Exports price-detail rows of one category from t_Meisai to a CSV file. csvOutTanka calls
' ReadTankaCsvOutIniFile, which reads CsvOut.ini into the same shared globals as the order export,
' plus two module-private category IDs. ReadCsvOutTanka then builds a filtered query from those
' IDs and appends one quoted line per row to szgCsvFname. The steps must run in that order,
' because the query filter and the output path come only from the ini read.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Data.SqlClient

Module ModTanka
    ''' <summary>
    ''' First category ID; it is always part of the WHERE clause and stays 0 when the ini file was
    ''' never found or bunrui1id is empty.
    ''' </summary>
    Private igBunrui1Id As Integer = 0
    ''' <summary>
    ''' Second category ID; only a value above 0 adds the BunruiSubID filter, so 0 or a negative
    ''' value exports the whole first category.
    ''' </summary>
    Private igBunrui2Id As Integer = 0

    Sub csvOutTanka()

        '単価CSVOutファイルをセット
        ReadTankaCsvOutIniFile()

        Call ReadCsvOutTanka(szgCsvFname)

    End Sub
    ''' <summary>
    ''' Writes 19 quoted fields per row: a counter starting at 1, followed by Code through Tekiyo in
    ''' the order they are read below.
    ''' </summary>
    Private Sub ReadCsvOutTanka(ByVal szCsvFname As String)

        Dim szcsvstr As String = ""
        Dim sznData101 As String = ""
        Dim sznData102 As String = ""
        Dim sznData103 As String = ""
        Dim sznData104 As String = ""
        Dim sznData105 As String = ""
        Dim sznData106 As String = ""
        Dim sznData107 As String = ""
        Dim sznData108 As String = ""
        Dim sznData109 As String = ""
        Dim sznData110 As String = ""
        Dim sznData111 As String = ""
        Dim sznData112 As String = ""
        Dim sznData113 As String = ""
        Dim sznData114 As String = ""
        Dim sznData115 As String = ""
        Dim sznData116 As String = ""
        Dim sznData117 As String = ""
        Dim sznData118 As String = ""
        Dim sznData119 As String = ""
        Dim sznData120 As String = ""
        Dim szSqlstr05 As String

        ' Example: bunrui1id=3 with bunrui2id=0 gives SELECT * FROM t_Meisai WHERE ID1 = 3 ORDER
        ' BY Code; with bunrui2id=5, AND BunruiSubID = 5 is inserted before the ORDER BY.
        szSqlstr05 = "SELECT * FROM t_Meisai WHERE ID1 = " & igBunrui1Id
        If igBunrui2Id > 0 Then
            szSqlstr05 = szSqlstr05 & " AND BunruiSubID = " & igBunrui2Id
        End If
        szSqlstr05 = szSqlstr05 & " ORDER BY Code"

        Dim sw As StreamWriter = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            ' Append mode, as in the order export: each run adds its rows after any existing
            ' content, and the numbering restarts at 1.
            sw = New StreamWriter(szCsvFname, True, System.Text.Encoding.UTF8)
            cn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cm As New SqlClient.SqlCommand(szSqlstr05, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            Dim nodeNo As Integer = 1 '見出NO
            While dr.Read
                ' IIf evaluates both branches, and the Object result converts implicitly to String
                ' under Option Strict Off, so the price columns arrive as text.
                sznData101 = IIf(IsDBNull(dr("Code")), "", dr("Code"))             '1:コード
                sznData102 = IIf(IsDBNull(dr("Name")), "", dr("Name"))             '2:名称
                sznData103 = IIf(IsDBNull(dr("Kikaku")), "", dr("Kikaku"))         '3:規格
                sznData104 = IIf(IsDBNull(dr("Unit")), "", dr("Unit"))             '4:単位
                sznData105 = IIf(IsDBNull(dr("Genka")), "", dr("Genka"))           '5:原価
                sznData106 = IIf(IsDBNull(dr("Teika")), "", dr("Teika"))           '6:定価
                sznData107 = IIf(IsDBNull(dr("Tanka1")), "", dr("Tanka1"))         '7:単価
                sznData108 = IIf(IsDBNull(dr("Tanka2")), "", dr("Tanka2"))         '8:単価
                sznData109 = IIf(IsDBNull(dr("Tanka3")), "", dr("Tanka3"))         '9:単価
                sznData110 = IIf(IsDBNull(dr("Bukake1")), "", dr("Bukake1"))       '10:部掛
                sznData111 = IIf(IsDBNull(dr("Bukake2")), "", dr("Bukake2"))       '11:部掛
                sznData112 = IIf(IsDBNull(dr("Bukake3")), "", dr("Bukake3"))       '12:部掛
                sznData113 = IIf(IsDBNull(dr("romugenka")), "", dr("romugenka"))   '13:ロム原価
                sznData114 = IIf(IsDBNull(dr("romutanka1")), "", dr("romutanka1")) '14:ロム単価
                sznData115 = IIf(IsDBNull(dr("romutanka2")), "", dr("romutanka2")) '15:ロム単価
                sznData116 = IIf(IsDBNull(dr("romutanka3")), "", dr("romutanka3")) '16:ロム単価
                sznData117 = IIf(IsDBNull(dr("szBarCode")), "", dr("szBarCode"))   '17:バーコード
                sznData118 = IIf(IsDBNull(dr("Tekiyo")), "", dr("Tekiyo"))         '18:摘要欄

                'データ中の改行を取り除く
                sznData102 = sznData102.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                ' Only Name, Kikaku and Tekiyo are cleaned, with line breaks removed and quotes
                ' doubled, so the name 2" CAP is written as "2"" CAP". The other fifteen columns
                ' are written exactly as converted.
                sznData103 = sznData103.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                sznData118 = sznData118.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")

                'csvデータを作成 すべてダブルコーテーションで括る
                szcsvstr = """" & nodeNo.ToString & """,""" _
                    & sznData101 & """,""" _
                    & sznData102 & """,""" _
                    & sznData103 & """,""" _
                    & sznData104 & """,""" _
                    & sznData105 & """,""" _
                    & sznData106 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData107 & """,""" _
                    & sznData108 & """,""" _
                    & sznData109 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData110 & """,""" _
                    & sznData111 & """,""" _
                    & sznData112 & ""","
                szcsvstr = szcsvstr & """" _
                    & sznData113 & """,""" _
                    & sznData114 & """,""" _
                    & sznData115 & """,""" _
                    & sznData116 & """,""" _
                    & sznData117 & """,""" _
                    & sznData118 & """"
                'CSVデータをファイルへ書込む
                sw.WriteLine(szcsvstr)
                'データ№＋１
                nodeNo += 1
            End While
            dr.Close()
            cn.Close()
        Catch ex As Exception
            ' Exit Sub does not skip the Finally block, so the reader, connection and writer are
            ' still closed on failure, and any rows already written stay in the file.
            MsgBox("ReadCsvOutTanka() Error", MsgBoxStyle.Information)
            Exit Sub
        Finally
            ' Runs after both the success and failure paths, so the writer is always closed and
            ' its buffered lines flushed.
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Performs the same Env reads as the order export, plus bunrui1id and bunrui2id. A missing
    ''' CsvOut.ini returns early after resetting igMitID, leaving the category IDs at their previous
    ''' values.
    ''' </summary>
    Private Sub ReadTankaCsvOutIniFile()

        Dim sziniFPath As String = GetTmpFolder()
        Dim szinistr As String = ""
        Dim szinistr1 As New StringBuilder
        Dim szCategory As String = ""

        szinistr1.Capacity = 256
        'iniファイル配置フォルダ名の取得とファイル存在チェック
        AppendBackslash(sziniFPath)
        sziniFPath = sziniFPath & "CsvOut.ini"
        If System.IO.File.Exists(sziniFPath) = False Then
            igMitID = 0
            Exit Sub
        End If

        GetPrivateProfileString("Env", "Category", "TANKA", szinistr1, szinistr1.Capacity, sziniFPath)
        szCategory = szinistr1.ToString
        If szCategory.Length = 0 Then
            szCategory = "TANKA"
        End If

        '認証欄
        bgServer = GetPrivateProfileBool("Env", "Server", True, sziniFPath) 'サーバー保管フラグ取得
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

        '第一分類id
        GetPrivateProfileString("Env", "bunrui1id", "", szinistr1, szinistr1.Capacity, sziniFPath)
        ' An empty value gives 0; a non-numeric value makes CInt throw, and neither this method
        ' nor csvOutTanka catches it.
        igBunrui1Id = If(szinistr1.Length = 0, 0, CInt(szinistr1.ToString))   '第一分類id
        GetPrivateProfileString("Env", "bunrui2id", "", szinistr1, szinistr1.Capacity, sziniFPath)
        igBunrui2Id = If(szinistr1.Length = 0, 0, CInt(szinistr1.ToString))   '第二分類id

    End Sub

End Module
