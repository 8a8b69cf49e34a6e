''' <summary>
''' Holds the shared connection settings and builds SQL Server connection strings from them. The ini
''' reader in ModEmp overwrites the server flag, instance names, remote server name and password
''' before the export connects, so the initial values here apply only when the ini file is missing.
''' GetCnStringMitumori fixes the database to szgMitDbName and passes the work to GetCnString, which
''' picks the local or the remote form of the string.
''' </summary>
Module ModDataBase
    Public bgConnectSql As Boolean = False    'True:SQLサーバーに接続中  False:未接続
    Public bgServer As Boolean = True  'True:Local  False:Remote
    Public szgRemoteServer As String = "" ''サーバ名
    Public szgPassword As String = ""     'SAパスワード
    ''' <summary>
    ''' The ini reader replaces this with "k_core2008" when the key is missing or blank, so this
    ''' initial value is used only when no ini file exists.
    ''' </summary>
    Public szgLocalInstance As String = "k_core"       'sqlserverのインスタンス名
    Public szgRemoteInstance As String = "k_core"       'sqlserverのインスタンス名

    '******************************
    'データベース名
    '******************************
    Public szgMitDbName As String = "kc_Mitumori"        '見積書

    '--------------------------------------------------------------------
    '　関数名　：GetHostName()
    '　機能　　：ホスト名の取得
    '　戻り値　：
    '    ホスト名
    '--------------------------------------------------------------------
    Public Function GetHostName() As String

        ''--------------------------------------
        ''ホスト名の取得
        ''--------------------------------------
        Dim szRetHostName As String     'ホスト名

        '--------------------------------------
        '初期設定
        '--------------------------------------
        szRetHostName = System.Net.Dns.GetHostName.ToUpper     'ホスト名

        '--------------------------------------
        '値返却
        '--------------------------------------
        Return szRetHostName                      'ホスト名返却
    End Function

    '-------------------------------------------------------------------------------
    '　機能：見積書のコネクション文字列返却
    '　引数：なし
    '　戻値：接続文字列
    '-------------------------------------------------------------------------------
    Public Function GetCnStringMitumori(ByVal bServer) As String
        ' The parameter has no declared type, so it arrives as Object and is converted to Boolean
        ' when passed to GetCnString.
        Dim ret As String

        ret = GetCnString(bServer, szgMitDbName)

        Return ret
    End Function

    '-------------------------------------------------------------------------------
    '　機能：コネクション文字列返却
    '　引数：bServer       : サーバーかどうか(True接続先がサーバー / Falseリモート) 
    '　引数：szDbName      : データベース名      
    '　戻値：接続文字列
    '-------------------------------------------------------------------------------
    Private Function GetCnString(ByVal bServer As Boolean, ByVal szDbName As String) As String
        Dim ret As String

        ' With the defaults, the local form gives "server=localhost\k_core; database=kc_Mitumori;
        ' Integrated Security=SSPI;", which uses Windows authentication, while the remote form
        ' logs in as sa with szgPassword.
        If (bServer = True) Then
            ret = "server=" & "localhost\" & szgLocalInstance & "; database=" & szDbName & "; " & _
            "Integrated Security=SSPI;"
        Else
            ret = "server=" & szgRemoteServer & "\" & szgRemoteInstance & "; database=" & szDbName & "; " & _
            "user id=sa; password=" & szgPassword & ";"
        End If
        ' The values are joined exactly as stored, with no quoting.
        Return ret
    End Function
End Module
