' Declares the Win32 ini-file functions and wraps them for this program. getCategoryFromIniFile
' reads the Category key that main uses to pick an export. GetPrivateProfileBool turns a text key
' into a Boolean for the ini reader in ModEmp. Both build the path from GetTmpFolder, so they read
' the same CsvOut.ini. ConvertSjisToHex converts a string to its Shift_JIS bytes shown as hex.
Imports System.Text

Module ModIniFile

    'iniファイルから文字列を取得
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" _
            (ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) _
        As Integer

    'iniファイルに文字列を書き込む
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" _
            (ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) _
        As Integer

    'iniファイルから値を取得
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" _
            (ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal nDefault As Integer, _
            ByVal lpFileName As String) _
        As Integer

    '-------------------------------------------------------------------------------
    '　機能：メニュー情報
    '　機能説明：
    '　　カテゴリーの取得
    '　引数：なし
    '  戻り：
    '    String型※iniファイルが存在しない場合、空文字列を返す
    '-------------------------------------------------------------------------------
    Public Function getCategoryFromIniFile() As String

        ''--------------------------------------
        ''パラメーター情報取得
        ''--------------------------------------
        'iniファイルのフルパス
        Dim szIniFname As String
        ' This is the same folder and file name that ReadEmpCsvOutIniFile uses, so the category
        ' and the export settings come from one file.
        szIniFname = GetTmpFolder() '''テンポフォルダ名
        'デフォルト
        Dim szDefault As String = ""
        'パラメータ
        Dim szParam As New System.Text.StringBuilder
        szParam.Capacity = 256
        'パラメータ変換
        Dim szParamValue As String = ""

        'パス名にバックスラッシュを加える
        AppendBackslash(szIniFname)

        'ファイル名連結
        szIniFname = szIniFname & "CsvOut.ini"

        '--------------------------------------
        'iniファイルが存在するかどうか
        '--------------------------------------
        If System.IO.File.Exists(szIniFname) <> True Then
            ' An empty category matches no Case in main, so a missing ini file means no export
            ' runs.
            Return ""
        End If
        ''------------------------------------------------
        ''Category情報取得
        ''------------------------------------------------
        GetPrivateProfileString("Env", "Category", "MIT", szParam, szParam.Capacity, szIniFname)
        'バッファをコンバート
        szParamValue = szParam.ToString()
        ' "MIT" is the default both for a missing key (the API default) and for a blank value, so
        ' the result is "MIT" unless Category holds some other non-empty text.
        If (szParamValue.Length() = 0) Then
            szParamValue = "MIT"
        End If

        Return szParamValue

    End Function

    '-------------------------------------------------------------------------------
    '　機能：Bool型のiniファイル情報を取得する[iniファイルに保存されている文字列がTrueもしくは、Falseの場合有効]
    '　引数：
    '   szSection     : iniファイルのセクション名
    '   szKey         : iniファイルのキー名
    '   bDef          : iniファイルにキーが存在しない場合の初期値
    '   szIniFname    : iniファイル名
    '　戻り値：
    '   iniファイルから取得したBool値
    '-------------------------------------------------------------------------------
    Public Function GetPrivateProfileBool(ByVal szSection As String, ByVal szKey As String, ByVal bDef As Boolean, ByVal szIniFname As String) As Boolean
        ''--------------------------------------
        '初期設定
        ''--------------------------------------
        Dim ret As String = ""
        'パラメータ var
        Dim szParam As New System.Text.StringBuilder
        szParam.Capacity = 256

        'パラメータ情報取得
        Call GetPrivateProfileString(szSection, szKey, "", szParam, szParam.Capacity, szIniFname)

        ret = szParam.ToString()			'バッファをコンバート

        '-------------
        'ret値判定
        '-------------
        Select Case ret
            ' Only the exact texts "True" and "False" are recognised. Values such as "1", "yes" or
            ' a blank entry return bDef.
            Case "True"  'Trueの場合
                Return True
            Case "False"  'Falseの場合
                Return False
            Case Else
                Return bDef
        End Select

    End Function

    '-------------------------------------------------------------------------------
    '　機能：文字列をShift_JISのバイト列に変換し、16進文字列で返す
    '　機能説明：
    '-------------------------------------------------------------------------------
    Public Function ConvertSjisToHex(ByVal szSjis As String) As String
        ' The output is hyphen-separated hex of the Shift_JIS bytes, so "AB" gives "41-42".
        Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")

        ' 文字列をShift_JISのバイト配列に落とし込み
        Dim bytesSjisData As Byte() = sjisEnc.GetBytes(szSjis)
        ' バイト配列を16進文字列に変換
        Return BitConverter.ToString(bytesSjisData)
    End Function

  End Module
