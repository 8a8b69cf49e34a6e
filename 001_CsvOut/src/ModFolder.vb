' Builds file-system paths. AppendBackslash guarantees a trailing separator so that file names can
' be appended directly. GetTmpFolder builds the per-user AppData folder where CsvOut.ini lives,
' and picks the MitumoriSuper branch when bgSuper was set from the command line at startup.
' GetAppPath returns the executable's folder without a trailing separator.
Imports System.Reflection

Module ModFolder

    '--------------------------------------------------------------------
    '　関数名　：AppendBackslash(szName As String) 
    '　機能　　：パスのバックスラッシュの有無をチェックして必要な場合追加
    '　引数　　：
    '          :   in/out  String      szName  ディレクトリ名称
    '　戻り値　：なし
    '--------------------------------------------------------------------
    Public Sub AppendBackslash(ByRef szName As String)
        ' An empty string is compared as "" against "\", so it becomes "\". "C:\a" becomes
        ' "C:\a\", and "C:\a\" is left unchanged.
        If StrComp(Right$(szName, 1), "\") <> 0 Then
            szName = szName & "\"
        End If
    End Sub

    '--------------------------------------------------------------------
    '　関数名　：GetAppPath()
    '　機能　　：実行フォルダ名取得
    '　戻り値　：実行フォルダ名
    '---------------------------------------------------------------------
    Public Function GetAppPath() As String
        Dim szRetAppPath As String              '実行形式ファイル（フルパス）
        Dim nRev As Integer                     '\位置

        '--------------------------------------
        '初期設定
        '--------------------------------------
        '実行形式ファイル（フルパス）
        szRetAppPath = Assembly.GetExecutingAssembly().Location
        '\位置
        nRev = InStrRev(szRetAppPath, "\")

        '--------------------------------------
        ' フォルダ名取得
        '--------------------------------------
        If nRev > 0 Then        '\が含まれている場合
            ' For "C:\app\CsvOut.exe" the last backslash is at position 7, so Left keeps 6
            ' characters and returns "C:\app". A path without a backslash is returned whole.
            szRetAppPath = Left(szRetAppPath, nRev - 1) 'フォルダ位置返却
        End If

        '--------------------------------------
        '値返却
        '--------------------------------------
        Return szRetAppPath


    End Function

    '--------------------------------------------------------------------
    '　関数名　：GetTmpFolder()
    '　機能　　：テンポフォルダ名取得
    '　戻り値　：テンポフォルダ名
    '--------------------------------------------------------------------
    Public Function GetTmpFolder() As String
        Dim szRetTmpFolder As String    'テンポフォルダ名

        '--------------------------------------
        '初期設定
        '--------------------------------------
        szRetTmpFolder = ""

        ' ユーザーアプリケーションデータのフォルダのパスを取得
        szRetTmpFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szRetTmpFolder)
        szRetTmpFolder = szRetTmpFolder & "AlmeVel"
        AppendBackslash(szRetTmpFolder)

        ' bgSuper is set in the Startup event, which runs before the main form loads and calls
        ' main, so the folder is already decided whenever the ini files are located.
        If (bgSuper = True) Then
            szRetTmpFolder = szRetTmpFolder & "MitumoriSuper"
        Else
            szRetTmpFolder = szRetTmpFolder & "Mitumori"
        End If
        AppendBackslash(szRetTmpFolder)
        szRetTmpFolder = szRetTmpFolder & "temp"
        ' The result always ends in a backslash, for example "<AppData>\AlmeVel\Mitumori\temp\".
        AppendBackslash(szRetTmpFolder)

        '--------------------------------------
        '値返却
        '--------------------------------------
        Return szRetTmpFolder
    End Function

End Module
