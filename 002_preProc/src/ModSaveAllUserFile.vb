''' <summary>
''' Writes three values to section [Env] of AllUser.ini, which sits in the folder from GetTmpFolder.
''' "All User" is the text form of bgAllUser. "SID" comes from getSID and is empty when no profile
''' matches. "DotNet46Install" records chekcInstallDotNet46, with its Boolean converted implicitly
''' to "True" or "False". FileExist treats any non-empty Dir result as a match.
''' </summary>
Module ModSaveAllUserFile
    '==================
    ' すべてのユーザー設定を保存
    '==================
    Public Sub SaveAllUserFile()
        Dim szFname As String
        Dim szAllUser As String

        ' iniファイル名
        szFname = GetAllUserFname()

        ' オール
        szAllUser = "False"
        If bgAllUser = True Then
            szAllUser = "True"
        End If
        Call WritePrivateProfileString("Env", "All User", szAllUser, szFname)

        ' SID
        Call WritePrivateProfileString("Env", "SID", getSID(), szFname)

        '2020.10.16 DotNet4.6インストールの状況を在処
        If chekcInstallDotNet46() Then
            Call WritePrivateProfileString("Env", "DotNet46Install", True, szFname)
        Else
            Call WritePrivateProfileString("Env", "DotNet46Install", False, szFname)
        End If
    End Sub

    '==================
    ' All Userのiniファイル名の取得
    '==================
    Private Function GetAllUserFname() As String
        Dim wFname As String

        wFname = GetTmpFolder()
        AppendBackslash(wFname)
        wFname = wFname & "AllUser.ini"

        Return wFname
    End Function

    '==================
    ' ファイル存在チェック
    '==================
    Public Function FileExist(ByVal szFname As String) As Boolean

        If Len(Dir(szFname, FileAttribute.Normal)) > 0 Then
            FileExist = True
        Else
            FileExist = False
        End If
    End Function

End Module
