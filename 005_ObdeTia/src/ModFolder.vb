' Builds the file-system paths the program uses: a picker for the source workbook, the folder of
' the running assembly, and per-user or shared application-data folders under AlmeVel. The temp
' and work folders are composed from ApplicationData, AlmeVel, a product folder that
' GetFolderNameFromProductType picks from ModMain.szgProductType, and a leaf name, with
' AppendBackslash joining the pieces. Paths from GetTmpFolder and GetWorkFolder end with a
' backslash, while the AlmeVel and assembly folders come back without one, so callers add their
' own separator to those.
Imports System.Reflection
Module ModFolder

    Function getSrcFname() As String
        ' Shows a file dialog preset to ModMain.szgSrcFullPath and returns the chosen full path,
        ' or an empty string on cancel; szgSrcFullPath itself is not changed here.
        Dim dlg As New OpenFileDialog()

        '初期表示するファイル名を指定する
        dlg.FileName = System.IO.Path.GetFileName(ModMain.szgSrcFullPath)

        '初期表示するディレクトリを指定する
        dlg.InitialDirectory = System.IO.Path.GetDirectoryName(ModMain.szgSrcFullPath)

        '[ファイルの種類]に表示するフィルタを指定する
        dlg.Filter = "xlsxファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"

        '[ファイルの種類]ではじめに選択されるインデックスを指定する
        dlg.FilterIndex = 0

        'ダイアログのタイトルを指定する
        dlg.Title = "元になるエクセルファイルを指定してください"

        'ダイアログボックスを閉じる前に現在のディレクトリを復元するかどうか指定する
        dlg.RestoreDirectory = True

        'ファイルが存在しない場合は警告を表示するかどうか指定する
        dlg.CheckPathExists = True

        'ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            getSrcFname = dlg.FileName
        Else
            getSrcFname = ""
        End If
    End Function

    ''' <summary>
    ''' 製品からフォルダー名に変換する
    ''' </summary>
    ''' <param name="szProductType">製品</param>
    ''' <returns>フォルダー名</returns>
    ''' <remarks>
    ''' 2012.07.25　作成
    ''' </remarks>
    Public Function GetFolderNameFromProductType(ByVal szProductType As String) As String
        ' An unknown product type returns "". Paths built from the result then skip the product
        ' level, so the temp folder becomes ...\AlmeVel\temp\.
        Dim szFolder As String = ""

        ' Most codes map to a folder of the same name; FenvovexS, FenvovexSP, FenvovexPM and
        ' MitumoriS map to the longer names FenvovexSuper, FenvovexSuperPluse, FenvovexPremium and
        ' MitumoriSuper.
        Select Case szProductType
            Case "Fenvovex"
                szFolder = "Fenvovex"
            Case "FenvovexFree"
                szFolder = "FenvovexFree"
            Case "FenvovexS"
                szFolder = "FenvovexSuper"
            Case "FenvovexSP"
                szFolder = "FenvovexSuperPluse"
            Case "FenvovexPM"
                szFolder = "FenvovexPremium"
            Case "Nyusatu"
                szFolder = "Nyusatu"
            Case "Kousin"
                szFolder = "Kousin"
            Case "Mitumori"
                szFolder = "Mitumori"
            Case "MitumoriS"
                szFolder = "MitumoriSuper"
            Case "KksBunseki"
                szFolder = "KksBunseki"
        End Select

        GetFolderNameFromProductType = szFolder
    End Function

    ''' <summary>
    ''' フォルダーの最後に \ をつける
    ''' </summary>
    ''' <param name="szName">文字列</param>
    ''' <remarks>
    ''' 2012.08.16　作成
    ''' </remarks>
    Public Sub AppendBackslash(ByRef szName As String)
        ' The caller's string is changed in place through ByRef; a path already ending in a
        ' backslash is left alone, so repeated calls add only one, and C:\Data becomes C:\Data\.
        If StrComp(Right(szName, 1), "\") <> 0 Then
            szName = szName & "\"
        End If
    End Sub

    ''' <summary>
    ''' Fenvovex.dll のあるフォルダー ・Documents and Settings\All Users\Application Data\AlmeVel\Fenvovex　をもとめる
    ''' </summary>
    ''' <returns>実行ファイルのある場所</returns>
    ''' <remarks>
    ''' 2012.06.12　作成
    ''' </remarks>
    Function GetDocAppCorpPath() As String
        Dim szTmp As String
        Dim szFullPath As String
        Dim iPos As Integer

        ' Fenvovex.exe のある場所をもとめる
        szTmp = System.Reflection.Assembly.GetExecutingAssembly.Location

        ' Fenvovex.exe を消してフォルダーを取り出す
        iPos = InStrRev(szTmp, "\")
        If (iPos > 0) Then
            szTmp = Left(szTmp, iPos - 1)
        Else
            szTmp = ""
            GetDocAppCorpPath = szTmp
            Exit Function
        End If
        GetDocAppCorpPath = szTmp
        Exit Function
    End Function

    ''' <summary>
    ''' 設定ファイルのフォルダーを取得する ・Documents and Settings\All Users\Application Data\AlmeVel\Fenvovex　をもとめる
    ''' </summary>
    ''' <returns>実行ファイルのある場所</returns>
    ''' <remarks>
    ''' FenvovexFree.dll のあるフォルダー（ Fenvovex と同じ場所を指定すること ）
    ''' 2013.03.25　作成
    ''' </remarks>
    Function GetAppPath() As String
        Dim szTmp As String
        Dim szFullPath As String
        Dim iPos As Integer

        ' Fenvovex.exe のある場所をもとめる
        szTmp = System.Reflection.Assembly.GetExecutingAssembly.Location

        ' Fenvovex.exe を消してフォルダーを取り出す
        iPos = InStrRev(szTmp, "\")
        If (iPos > 0) Then
            szTmp = Left(szTmp, iPos - 1)
        Else
            szTmp = ""
            GetAppPath = szTmp
            Exit Function
        End If
        GetAppPath = szTmp
        Exit Function
    End Function

    ''' <summary>
    ''' 共通データがあるフォルダーを取得する（MYKCLライブラリ内ですでに定義されているがコンパイルが遅いので同じものをここで定義する）
    ''' </summary>
    ''' <returns>c:\program files\keisinfree　をもとめる</returns>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Public Function GetAppDataCorpFolder() As String
        Dim szFolder As String
        Dim szAllUserPath As String

        ' bgAllUser True picks the machine-wide CommonApplicationData folder, False the current
        ' user's roaming ApplicationData; the result is that folder plus AlmeVel, without a
        ' trailing backslash.
        If (ModMain.bgAllUser = False) Then
            szAllUserPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Else
            szAllUserPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End If
        AppendBackslash(szAllUserPath)
        szAllUserPath = szAllUserPath & "AlmeVel"
        szFolder = szAllUserPath

        GetAppDataCorpFolder = szFolder
    End Function

    ''' <summary>
    ''' 一時ファイルがあるフォルダーを取得する
    ''' </summary>
    ''' <returns>一時ファイルがあるフォルダーをもとめる</returns>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Public Function GetTmpFolder() As String
        Dim szFolder As String = ""
        Dim CorpGlobalFolder As String = ""

        ' Always starts from the current user's ApplicationData; unlike GetAppDataCorpFolder it
        ' ignores bgAllUser.
        CorpGlobalFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(CorpGlobalFolder)
        CorpGlobalFolder = CorpGlobalFolder & "AlmeVel"

        AppendBackslash(CorpGlobalFolder)
        ' Example: product type FenvovexS yields <ApplicationData>\AlmeVel\FenvovexSuper\temp\.
        CorpGlobalFolder = CorpGlobalFolder & GetFolderNameFromProductType(ModMain.szgProductType)
        AppendBackslash(CorpGlobalFolder)
        CorpGlobalFolder = CorpGlobalFolder & "temp"
        AppendBackslash(CorpGlobalFolder)

        ' For KksBunseki the path built above is discarded and a fixed folder on drive C is
        ' returned, still ending in a backslash.
        Select Case szgProductType
            Case "KksBunseki"
                CorpGlobalFolder = "C:\KksBunseki\Data\Tmp\"
        End Select

        GetTmpFolder = CorpGlobalFolder
    End Function

    ''' <summary>
    ''' 作業用ファイルがあるフォルダーを取得する
    ''' </summary>
    ''' <returns>一時ファイルがあるフォルダーをもとめる</returns>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Public Function GetWorkFolder() As String
        Dim CorpGlobalFolder As String = ""

        ' Built like GetTmpFolder but ending in work and with no fixed-path case, so every product
        ' type, known or not, gets a folder under ApplicationData.
        CorpGlobalFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(CorpGlobalFolder)
        CorpGlobalFolder = CorpGlobalFolder & "AlmeVel"

        AppendBackslash(CorpGlobalFolder)
        CorpGlobalFolder = CorpGlobalFolder & GetFolderNameFromProductType(ModMain.szgProductType)
        AppendBackslash(CorpGlobalFolder)
        CorpGlobalFolder = CorpGlobalFolder & "work"
        AppendBackslash(CorpGlobalFolder)

        GetWorkFolder = CorpGlobalFolder
    End Function

    ''' <summary>
    ''' 設定ファイルのフォルダーを取得する（MYKCLライブラリ内ですでに定義されているがコンパイルが遅いので同じものをここで定義する）
    ''' </summary>
    ''' <returns>C:\Documents and Settings\非表示\Application Data\AlmeVel　などがもとめられる</returns>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Public Function GetPrivateAppDataCorpFolder() As String
        Dim szPrivateFolder As String
        Dim szPrivateAppDataFolder As String

        ' Current user's ApplicationData plus AlmeVel without a trailing backslash; equal to
        ' GetAppDataCorpFolder whenever ModMain.bgAllUser is False.
        szPrivateAppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szPrivateAppDataFolder)
        szPrivateAppDataFolder = szPrivateAppDataFolder & "AlmeVel"
        szPrivateFolder = szPrivateAppDataFolder

        GetPrivateAppDataCorpFolder = szPrivateFolder
    End Function

End Module
