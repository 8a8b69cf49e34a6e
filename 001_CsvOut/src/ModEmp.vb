' Exports the employee master table to a CSV file. csvOutEmp must read CsvOut.ini first, because
' that step fills the shared globals the export depends on: the local/remote flag, instance names,
' remote server, password and the output file name. ReadCsvOutEmp then builds its connection
' string through ModDataBase, reads t_MasEmploy ordered by No, and appends one fully quoted line
' per row. Errors are reported in a message box and end the export.
Imports System.IO
Imports System.Data.SqlClient

Module ModEmp

    '-------------------------------------------------------------------------------
    '　機能：メインメニュー
    '　機能説明：
    '  iniファイルから情報を読み込み
    '  iniファイルのカテゴリーがEMPの場合のみ処理を行う
    '-------------------------------------------------------------------------------
    Public Sub csvOutEmp()
        '--------------------------------------
        'パラメーター情報取得
        '--------------------------------------
        'csv出力情報取得
        ReadEmpCsvOutIniFile()

        'csv出力
        ' szgCsvFname is set by the ini read just above. If the ini file is missing, it keeps
        ' whatever value it had before.
        ReadCsvOutEmp(szgCsvFname)
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：csvファイル読込
    '　機能説明：
    '  DBの取引先マスタを読込
    '  csvファイルに書き込む
    '-------------------------------------------------------------------------------
    Private Sub ReadCsvOutEmp(ByVal szCsvFname As String)
        Dim szSql As String             'ＳＱＬ
        Dim rec As String = ""          'csvの１レコード情報
        Dim szName As String = ""   'エンドユーザー名
        Dim szTel As String = ""    'TEL
        Dim szFax As String = ""    'FAX
        Dim szEmail As String = ""    'Email
        Dim szBiko As String = ""       'メモリスト

        ''SQL設定
        szSql = "SELECT * FROM t_MasEmploy ORDER BY No"

        ' These are declared outside the Try so that the Catch and Finally blocks can close
        ' whichever of them was actually opened.
        Dim sw As StreamWriter = Nothing
        Dim cn As SqlConnection = Nothing
        Dim sdr As SqlDataReader = Nothing

        ' The writer opens in append mode, so each run adds rows after any existing content
        ' instead of replacing the file. An empty or invalid file name makes the constructor
        ' throw, and control goes to the Catch block.
        Try
            ' 文字コードをUTF-8にしてCSVファイルを書き込み用にオープン
            sw = New StreamWriter(szCsvFname, True, System.Text.Encoding.UTF8)
            Dim cm As SqlCommand
            Dim No As Integer

            ' The connection string depends on bgServer and the other globals set by the ini read,
            ' so it can target the local or the remote server.
            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(szSql, cn)
            cn.Open()
            sdr = cm.ExecuteReader
            ' The first output column is this running counter, not the table's No column. If the
            ' rows have No values 5 and 9, they are written as 1 and 2.
            No = 1

            Do While (sdr.Read = True)
                ' IIf evaluates both branches. That causes no error here, because reading a NULL
                ' column returns DBNull.Value. The Object result is then converted to String on
                ' assignment, so non-text columns are written in their string form.
                szName = IIf(IsDBNull(sdr("Name")) = True, "", sdr("Name"))
                szTel = IIf(IsDBNull(sdr("Tel")) = True, "", sdr("Tel"))
                szFax = IIf(IsDBNull(sdr("Fax")) = True, "", sdr("Fax"))
                szEmail = IIf(IsDBNull(sdr("Email")) = True, "", sdr("Email"))
                szBiko = IIf(IsDBNull(sdr("Biko")) = True, "", sdr("Biko"))

                ' CR and LF are removed from every text field, so each record stays on one line.
                ' Double quotes inside a field are doubled.
                szName = szName.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                szTel = szTel.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                szFax = szFax.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                szEmail = szEmail.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")
                szBiko = szBiko.Replace(vbCr, "").Replace(vbLf, "").Replace("""", """""")


                '１行づつ書き込む処理
                rec = """" & No.ToString & """,""" & szName & """,""" & szTel & """,""" & szFax & """,""" & szEmail & """,""" & szBiko & """"
                ' A row whose Name is A"B and whose other fields are NULL is written as
                ' "1","A""B","","","","".
                sw.WriteLine(rec)

                No = No + 1
            Loop

            ' The Finally block closes the reader and connection again. Calling Close on an
            ' already closed reader or connection is allowed.
            sdr.Close()
            cn.Close()

        Catch ex As Exception
            ' Any failure in opening the file, connecting, querying or writing ends up here. Rows
            ' already written stay in the file once the writer is closed. Finally still runs
            ' before Exit Sub takes effect.
            MsgBox("ReadCsvOutEmp() Error", MsgBoxStyle.Information)
            If sw IsNot Nothing Then sw.Close()
            Exit Sub
        Finally
            If sdr IsNot Nothing Then sdr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

        'ファイル閉じる
        sw.Close()
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：iniファイル情報取得
    '　機能説明：iniファイル情報を取得
    '-------------------------------------------------------------------------------
    Private Sub ReadEmpCsvOutIniFile()
        ' The path is GetTmpFolder plus CsvOut.ini, the same file that getCategoryFromIniFile
        ' reads to choose this export.
        Dim szIniFname As String    'フルパス

        ''フルパス生成
        szIniFname = GetTmpFolder()

        Dim szDefault As String = "" 'String型のデフォルト
        Dim szParam As New System.Text.StringBuilder '情報
        ' The capacity is also passed as the API's size limit, so a value longer than 255
        ' characters is cut off. The same buffer is reused for every key, and each call replaces
        ' its contents.
        szParam.Capacity = 256
        Dim szParamValue As String = "" 'String型にコンバート

        '    //パス名にバックスラッシュを加える
        AppendBackslash(szIniFname)
        '    //ファイル名連結
        szIniFname = szIniFname & "CsvOut.ini"

        '--------------------------------------
        'iniファイルが存在するかどうか
        '--------------------------------------
        If System.IO.File.Exists(szIniFname) <> True Then
            ' When the file is missing, none of the connection globals are changed, so the initial
            ' values in ModDataBase stay in effect.
            igMitID = 0
            Exit Sub
        End If
        '------------------------------------------------
        'Category情報取得
        '------------------------------------------------
        Call GetPrivateProfileString("Env", "Category", "EMP", szParam, szParam.Capacity, szIniFname)
        'バッファをコンバート
        szParamValue = szParam.ToString()
        If (szParamValue.Length() = 0) Then
            szParamValue = "EMP"
        End If

        ''--------------------------------------
        ''server 取り込み
        ''--------------------------------------
        bgServer = GetPrivateProfileBool("Env", "Server", True, szIniFname)

        ''------------------------------------------------
        ''LocalInstance 情報取得
        ''------------------------------------------------
        GetPrivateProfileString("Env", "LocalInstance", "k_core2008", szParam, szParam.Capacity, szIniFname)
        ''バッファをコンバート
        szgLocalInstance = szParam.ToString
        ' A key that is present but blank also falls back to "k_core2008", which differs from
        ' ModDataBase's initial "k_core".
        If (szgLocalInstance.Length() = 0) Then szgLocalInstance = "k_core2008"
        ''------------------------------------------------
        ''RemoteServer 情報取得
        ''------------------------------------------------
        GetPrivateProfileString("Env", "RemoteServer", "", szParam, szParam.Capacity, szIniFname)
        ''バッファをコンバート
        szgRemoteServer = szParam.ToString
        ''------------------------------------------------
        ''RemoteInstance 情報取得
        ''------------------------------------------------
        GetPrivateProfileString("Env", "RemoteInstance", "k_core2008", szParam, szParam.Capacity, szIniFname)
        ''バッファをコンバート
        szgRemoteInstance = szParam.ToString
        If (szgRemoteInstance.Length() = 0) Then szgRemoteInstance = "k_core2008"

        '    //------------------------------------------------
        '    // SApassword 情報取得
        '    //------------------------------------------------
        GetPrivateProfileString("Env", "Password", "", szParam, szParam.Capacity, szIniFname)
        '    //バッファをコンバート
        szgPassword = szParam.ToString

        'csvファイル名取得
        GetPrivateProfileString("Env", "CsvFname", "", szParam, szParam.Capacity, szIniFname)
        ' A missing CsvFname key gives an empty name, and the StreamWriter in ReadCsvOutEmp then
        ' fails.
        szgCsvFname = szParam.ToString

    End Sub

End Module
