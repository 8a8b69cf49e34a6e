' Builds the application's folder paths: the executable's folder, and per-user folders under the
' ApplicationData folder's AlmeVel directory. A product type string is mapped to a subfolder name.
' GetTmpFolder joins these parts and reads the product type from the global szgProductType, so
' that global must be set before the temp folder is asked for. AppendBackslash is the shared
' helper that puts exactly one backslash at each join.
Option Strict Off
Option Explicit On
Module ModFolder
    ' 機能：フォルダー名を取得する
    ' 引数：製品タイプ
    ' 戻り値:　フォルダー名
    Function GetFolderNameFromProductType(szProductType As String) As String
        Dim szFolderName As String

        szFolderName = ""
        ' An unmatched product type yields an empty name; GetTmpFolder then resolves to
        ' AlmeVel\temp\ with no product folder.
        Select Case szProductType
            ' Several product types map to longer folder names, and both "Mitumori" and
            ' "MitumoriFree" share the folder "Mitumori".
            Case "Fenvovex"
                szFolderName = "Fenvovex"
            Case "FenvovexFree"
                szFolderName = "FenvovexFree"
            Case "FenvovexS"
                szFolderName = "FenvovexSuper"
            Case "FenvovexSP"
                szFolderName = "FenvovexSuperPluse"
            Case "FenvovexPM"
                szFolderName = "FenvovexPremium"
            Case "Nyusatu"
                szFolderName = "Nyusatu"
            Case "Kousin"
                szFolderName = "Kousin"
            Case "Mitumori", "MitumoriFree"
                szFolderName = "Mitumori"
            Case "MitumoriS"
                szFolderName = "MitumoriSuper"
        End Select
        Return szFolderName
    End Function

    ' 機能：右端にバックスラッシュがなければ追加する
    ' 引数：フォルダー名
    ' 戻り値：なし
    Sub AppendBackslash(ByRef szName As String)
        ' Only the last character is checked, so "C:\a" becomes "C:\a\" while "C:\a\" is left as
        ' is; an empty string becomes "\".
        If StrComp(Right(szName, 1), "\", CompareMethod.Binary) <> 0 Then
            szName = szName & "\"
        End If
    End Sub

    ' 機能：実行ファイルのあるフォルダーのパスを返す
    ' 引数：なし
    ' 戻り値：実行ファイルのあるフォルダーのパス
    Function GetDocAppCorpPath() As String
        Dim szStartup As String, lngWk As Integer

        szStartup = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' InStrRev gives the position of the last backslash. For "C:\App\x.exe" it returns 7, and
        ' Left takes 6 characters, giving "C:\App" with no trailing backslash.
        lngWk = InStrRev(szStartup, "\")
        If lngWk > 0 Then
            GetDocAppCorpPath = Left(szStartup, lngWk - 1)
        Else
            GetDocAppCorpPath = ""
        End If
    End Function

    ' 機能：実行パスを返す
    ' 引数：なし
    ' 戻り値：実行パス
    Function GetAppPath() As String
        Dim szStartup As String, lngWk As Integer

        szStartup = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Gives the same result as GetDocAppCorpPath, computed the same way.
        lngWk = InStrRev(szStartup, "\")
        If lngWk > 0 Then
            GetAppPath = Left(szStartup, lngWk - 1)
        Else
            GetAppPath = ""
        End If
    End Function

    ' 機能：テンポラリーフォルダーを取得する
    ' 引数：なし
    ' 戻り値：テンポラリーフォルダー
    Function GetTmpFolder() As String
        Dim szTmp As String = ""

        szTmp = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szTmp)
        szTmp = szTmp & "AlmeVel"
        AppendBackslash(szTmp)
        szTmp = szTmp & GetFolderNameFromProductType(szgProductType)
        AppendBackslash(szTmp)
        szTmp = szTmp & "temp"
        ' The result always ends in a backslash, e.g. product type "FenvovexS" gives
        ' ...\AlmeVel\FenvovexSuper\temp\.
        AppendBackslash(szTmp)
        GetTmpFolder = szTmp
    End Function

    ' 機能：Private領域のフォルダーを取得する（ver 1.0.0.3 以降)
    ' 引数：なし
    ' 戻り値：Private領域のフォルダー
    Function GetPrivateAppDataCorpFolder() As String
        ' Unlike GetTmpFolder, the returned path has no trailing backslash, so callers must add
        ' one before appending a name.
        Dim szTmp As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szTmp)
        szTmp = szTmp & "AlmeVel"
        GetPrivateAppDataCorpFolder = szTmp
    End Function
End Module
