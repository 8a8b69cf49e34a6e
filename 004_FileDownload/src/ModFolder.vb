Imports System.Reflection
Imports System.Security
Imports System.IO

Module ModFolder
    ''' <summary>
    ''' Maps a product type code to its folder name under the AlmeVel data folder, e.g. "FenvovexS"
    ''' gives "FenvovexSuper". Any code not listed returns an empty string.
    ''' </summary>
    Public Function GetFolderNameFromProductType(ByVal szProductType As String) As String
        Dim szFolderName = ""

        Select Case szProductType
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

            Case "Mitumori"
                szFolderName = "Mitumori"

            Case "MitumoriS"
                szFolderName = "MitumoriSuper"
        End Select

        Return (szFolderName)
    End Function

    ''' <summary>
    ''' Changes the caller's variable in place through ByRef. "C:\a" becomes "C:\a\", "C:\a\" is
    ''' left as is, and an empty string becomes "\".
    ''' </summary>
    Public Sub AppendBackslash(ByRef szName As String)

        If StrComp(Right(szName, 1), "\") <> 0 Then
            szName = szName & "\"
        End If
    End Sub

    ''' <summary>
    ''' Cuts the executing assembly's location at its last backslash. For "C:\App\x.exe", InStrRev
    ''' returns 7 and Left keeps 6 characters, giving "C:\App" with no trailing backslash. A
    ''' location without any backslash yields "".
    ''' </summary>
    Public Function GetDocAppCorpPath() As String

        Dim strPath As String = Assembly.GetExecutingAssembly().Location
        Dim n As Integer

        n = InStrRev(strPath, "\")

        If n > 0 Then

            GetDocAppCorpPath = Left$(strPath, n - 1)
        Else
            GetDocAppCorpPath = ""
        End If
    End Function

    '
    '　仮想CドライブProgram FilesのK3"フォルダーのパスを取得
    '
    Public Function GetAppPath() As String

        ' Same computation as GetDocAppCorpPath: the assembly's folder without a trailing
        ' backslash, or "" when there is no backslash.
        Dim strPath As String = Assembly.GetExecutingAssembly().Location
        Dim n As Integer

        n = InStrRev(strPath, "\")

        If n > 0 Then

            GetAppPath = Left$(strPath, n - 1)
        Else
            GetAppPath = ""
        End If
    End Function


    ''' <summary>
    ''' Builds "&lt;ApplicationData&gt;\AlmeVel\&lt;product folder&gt;\temp\" with a trailing
    ''' backslash. ModVariable.szgProductType must be set before this is called. The folder is only
    ''' named here, not created.
    ''' </summary>
    Public Function GetTmpFolder() As String
        Dim strPath As String = ""

        strPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(strPath)
        strPath &= "AlmeVel"
        AppendBackslash(strPath)
        strPath &= GetFolderNameFromProductType(ModVariable.szgProductType)
        AppendBackslash(strPath)
        strPath &= "temp"
        AppendBackslash(strPath)

        Return (strPath)
    End Function


    ''' <summary>
    ''' Unlike GetTmpFolder, the result has no trailing backslash, so callers append one before
    ''' adding a name.
    ''' </summary>
    Public Function GetPrivateAppDataCorpFolder() As String
        Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        AppendBackslash(strPath)
        strPath &= "AlmeVel"
        Return (strPath)
    End Function


    ''' <summary>
    ''' Empties the folder but keeps the folder itself. Top-level files are deleted first, then each
    ''' subfolder is removed through DeleteDirectory. Any exception, such as a missing folder or a
    ''' locked file, stops the loop and returns False, and whatever was already deleted stays
    ''' deleted.
    ''' </summary>
    Public Function DeleteFileInFolder(ByVal szFolderName As String) As Boolean

        Try
            Dim strs As String() = Directory.GetFiles(szFolderName)
            Dim i As Integer
            For i = 0 To strs.Length - 1
                System.IO.File.Delete(strs(i))
            Next i

            Dim dirstrs As String() = Directory.GetDirectories(szFolderName, "*", System.IO.SearchOption.TopDirectoryOnly)
            Dim j As Integer
            For j = 0 To dirstrs.Length - 1
                DeleteDirectory(dirstrs(j))
            Next j

            Return (True)

        Catch ex As Exception
            Return (False)
        End Try
    End Function

    '読み取り専用を外してから消去
    Public Sub DeleteDirectory(ByVal dir As String)
        Dim di As New DirectoryInfo(dir)
        ' Attributes are cleared over the whole tree first, because the recursive Delete would
        ' throw on read-only entries.
        RemoveReadonlyAttribute(di)
        di.Delete(True)
    End Sub

    '指定したフォルダの読み取り専用を解除
    Public Sub RemoveReadonlyAttribute(ByVal dirInfo As DirectoryInfo)
        '読み取り専用属性があれば、読み取り専用を解除
        If (dirInfo.Attributes And FileAttributes.ReadOnly) = _
                FileAttributes.ReadOnly Then
            ' Assigning Normal replaces every attribute, so flags such as Hidden are cleared as
            ' well as ReadOnly.
            dirInfo.Attributes = FileAttributes.Normal
        End If
        'フォルダ内のすべてのファイルの読み取り専用属性を解除
        For Each fi As FileInfo In dirInfo.GetFiles()
            If (fi.Attributes And FileAttributes.ReadOnly) = _
                    FileAttributes.ReadOnly Then
                ' As for the folder, every attribute of the file is reset, not only ReadOnly.
                fi.Attributes = FileAttributes.Normal
            End If
        Next
        'サブフォルダの処理
        For Each di As DirectoryInfo In dirInfo.GetDirectories()
            '再帰する
            RemoveReadonlyAttribute(di)
        Next
    End Sub

End Module
